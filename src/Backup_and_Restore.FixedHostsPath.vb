''' <summary>
''' Backs up and restores the Windows hosts file from a form. Button2 puts a chosen file's path into
''' txtloc, and Button3 restores from whatever path that text box holds. Button1 copies the live
''' hosts file to a location picked in the save dialog. A restore first takes ownership of the hosts
''' file and grants the current user full control through hidden cmd processes, then copies the
''' chosen file over it. Failures are shown in message boxes instead of being thrown.
''' </summary>
Public Class Backup_and_Restore

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Clearing the name stops the dialog from preselecting the previous file; a cancelled
        ' dialog leaves txtloc empty, so a later restore reports an invalid path.
        OpenFileDialog.FileName = Nothing
        OpenFileDialog.ShowDialog()
        txtloc.Text = OpenFileDialog.FileName
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim path As String = Nothing
        SaveFileDialog.FileName = Nothing
        SaveFileDialog.ShowDialog()
        path = SaveFileDialog.FileName

        ' VB compares Nothing as an empty string, so a cancelled save dialog skips the backup.
        If path <> Nothing Then
            If IO.File.Exists("\Windows\System32\drivers\etc\hosts") Then
                Try
                    ' Copy overwrites a chosen file that the save dialog has asked to replace.
                    IO.File.Copy("\Windows\System32\drivers\etc\hosts", path, True)
                    MsgBox("Hosts file has been successfully backup.", MsgBoxStyle.Information, "Backup successful")
                Catch ex As Exception
                    MsgBox("Fail to copy the Hosts file. The file might be in use by another application.", MsgBoxStyle.Critical, "Backup Error")
                End Try
            Else
                MsgBox("Hosts file does not exist! Please create a host file first.", MsgBoxStyle.Exclamation, "Host file missing")
            End If
        End If
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim locpath As String = txtloc.Text
        ' The source is checked before any permission change, so a bad path leaves the hosts file
        ' untouched.
        If IO.File.Exists(locpath) Then
            ' Takeown of the hosts file'

            Dim psi As New System.Diagnostics.ProcessStartInfo()
            psi.FileName = "cmd.exe"
            psi.WindowStyle = ProcessWindowStyle.Hidden
            psi.Arguments = "/c takeown -f ""%systemroot%\System32\drivers\etc\hosts"""
            ' Waiting lets ownership be set before the grant below runs.
            System.Diagnostics.Process.Start(psi).WaitForExit()


            psi.Arguments = "/c echo y| cacls ""%systemroot%\System32\drivers\etc\hosts"" /E /G """ & Environment.UserDomainName & "\" & Environment.UserName & """:F"
            ' Waiting again keeps the copy from starting before the grant is in place.
            System.Diagnostics.Process.Start(psi).WaitForExit()
            

            If IO.File.Exists("\Windows\System32\drivers\etc\hosts") Then
                Dim conf As Integer
                conf = MsgBox("Host file already exists. Replace the existing file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "File already exists")
                If conf = vbYes Then
                    Try
                        ' Copy overwrites in one step, so a failed copy leaves the old file in place.
                        IO.File.Copy(locpath, "\Windows\System32\drivers\etc\hosts", True)
                        MsgBox("Host file was successfully restored.", MsgBoxStyle.Information, "Restore completed")
                    Catch ex As Exception
                        MsgBox("Fail to restore the host file. Please make sure that the file is not in use by another application and that you have sufficient privileges.", MsgBoxStyle.Critical, "Cannot restore Hosts file")
                    End Try
                End If
            Else
                Try
                    ' Without the overwrite flag, this copy throws if a hosts file appears in the
                    ' meantime.
                    IO.File.Copy(locpath, "\Windows\System32\drivers\etc\hosts")
                    MsgBox("Host file was successfully restored.", MsgBoxStyle.Information, "Restore completed")
                Catch ex As Exception
                    MsgBox("Fail to restore the host file. Please make sure that the file is not in use by another application and that you have sufficient privileges.", MsgBoxStyle.Critical, "Cannot restore Hosts file")
                End Try
            End If

        Else
            MsgBox("The path you supplied is invalid.", MsgBoxStyle.Exclamation, "Invalid path")
        End If
    End Sub

    Private Sub GroupBox2_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
