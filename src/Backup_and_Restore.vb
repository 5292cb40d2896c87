' Backs up and restores the hosts file at HFLocation. BackupHost builds backup text in memory,
' inserting a marker comment into the leading comment block unless the file already has it.
' Button1 writes that text to the chosen save path and leaves the live file unchanged. Button3
' accepts only an extensionless backup containing the marker. It takes ownership of the system
' hosts file, grants the current user full control, then copies the backup over it.
Public Class Backup_and_Restore

    Function BackupHost(ByVal HostLocation As String) As String
        Dim HostCtr As Integer

        Dim TriggeredHost As String = Nothing
        Dim HostLine As String
        Dim EditTrigger As Boolean = False
        Dim EditedHostFile As String = Nothing
        ' This first pass only looks for the marker; if any line contains it, the file is returned
        ' whole and unchanged.
        Try
            Dim Read As New IO.StreamReader(HostLocation)
            Do Until Read.EndOfStream
                HostLine = Read.ReadLine()
                If InStr(HostLine, "#This HOSTS file has been edited with LordeNor - Host File Waker") <> 0 Then
                    EditTrigger = True
                End If
            Loop
            Read.Dispose()
            Read.Close()
        Catch ex As Exception
            Return "Fail"
        End Try
        If EditTrigger = False Then
            Try

                ' Counts the consecutive '#' lines at the top into HostCtr, stopping at the first
                ' line that does not start with '#'.
                Dim CommentReader As New IO.StreamReader(HostLocation)
                Do Until CommentReader.EndOfStream
                    Dim CommentLine As String = CommentReader.ReadLine()
                    If Not CommentLine.StartsWith("#") Then
                        Exit Do
                    End If
                    HostCtr += 1
                Loop
                CommentReader.Dispose()
                CommentReader.Close()
                Dim ModifiedHostFile As String = Nothing
                Dim Ctr As Integer = 1
                Dim Reader1 As New IO.StreamReader(HostLocation)


                Do Until Ctr > HostCtr - 2 Or Reader1.EndOfStream
                    Dim ReadLine As String = Reader1.ReadLine
                    If ModifiedHostFile <> Nothing Then
                        ModifiedHostFile += vbNewLine + ReadLine
                    Else
                        ModifiedHostFile = ReadLine
                    End If
                    Ctr += 1
                Loop


                Reader1.Dispose()
                Reader1.Close()
                ModifiedHostFile += vbNewLine + "#This HOSTS file has been edited with LordeNor - Host File Waker"
                Ctr = 1
                EditedHostFile = ModifiedHostFile

                Dim Reader As New IO.StreamReader(HostLocation)

                Do Until Reader.EndOfStream
                    Dim ReadLine As String = Reader.ReadLine
                    If Ctr > HostCtr - 2 Then
                        EditedHostFile += vbNewLine + ReadLine
                    End If
                    Ctr += 1
                Loop
                Reader.Dispose()
                Reader.Close()
            Catch ex As Exception
                ' Button1 treats the text "Fail" as a missing file, so read errors here return it
                ' instead of raising.
                Return "Fail"
            End Try
            Return EditedHostFile
        Else
            Try
                'Read all the triggered host entries
                Dim TriggeredReader As New IO.StreamReader(HostLocation)
                TriggeredHost = TriggeredReader.ReadToEnd()
                TriggeredReader.Dispose()
                TriggeredReader.Close()
            Catch ex As Exception
                MsgBox("Access to the HOSTS file was prohibited. This might being caused by your Anti-Virus or another application might be using the HOSTS file.", MsgBoxStyle.Critical, "Access Prohibited")
                Return "Fail"
            End Try
            Return TriggeredHost
        End If

    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cleared first so cancelling the dialog empties txtloc instead of keeping an earlier
        ' choice.
        OpenFileDialog.FileName = Nothing
        OpenFileDialog.ShowDialog()
        txtloc.Text = OpenFileDialog.FileName

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim savedLoc As String = Nothing
        SaveFileDialog.FileName = Nothing
        SaveFileDialog.ShowDialog()
        savedLoc = SaveFileDialog.FileName
        ' Proceeds only when the dialog holds a file name; the hosts file is read only after a
        ' destination is chosen.
        If savedLoc <> Nothing Then
            Dim BackupText As String = BackupHost(LordeNor.HFLocation)
            ' A real backup whose text is exactly "Fail" would be taken as an error, since the
            ' string doubles as the failure signal.
            If BackupText <> "Fail" Then
                Try
                    Dim Writer1 As New IO.StreamWriter(savedLoc)
                    Writer1.Write(BackupText)
                    Writer1.Close()
                    MsgBox("Hosts file has been successfully backup.", MsgBoxStyle.Information, "Successful")
                Catch ex As Exception
                    MsgBox("Fail to copy the Hosts file. The file might be in use by another application.", MsgBoxStyle.Critical, "Backup Error")
                End Try
            Else
                MsgBox("Hosts file does not exist! Please create a HOSTS file first.", MsgBoxStyle.Exclamation, "Host File Missing")
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If txtloc.Text <> Nothing Then
            Dim Txtlocation As String = txtloc.Text
            ' Backups are saved without an extension, like the hosts file, so a path with one is
            ' rejected.
            If IO.Path.HasExtension(Txtlocation) Then
                MsgBox("The HOSTS file you specified is invalid", MsgBoxStyle.Critical, "Invalid HOSTS")
                Exit Sub
            Else
                If IO.File.Exists(Txtlocation) Then
                    Dim Restore As New IO.StreamReader(Txtlocation)
                    Dim ReadFile As String = Restore.ReadToEnd()
                    ' Only files carrying the marker that BackupHost inserts can be restored; the
                    ' message gives the exact line to add by hand.
                    If InStr(ReadFile, "#This HOSTS file has been edited with LordeNor - Host File Waker") = 0 Then
                        Restore.Close()
                        MsgBox("Invalid HOSTS File. This HOSTS file was not created by SHFW." + vbNewLine + vbNewLine + "Add this line to your HOSTS file manually to enable restore:" + vbNewLine + "#This HOSTS file has been edited with LordeNor - Host File Waker", MsgBoxStyle.Critical, "Invalid HOSTS")
                        Exit Sub

                    End If
                    Restore.Dispose()
                    Restore.Close()
                    Dim p As New ProcessStartInfo
                    p.FileName = "cmd.exe"
                    p.WindowStyle = ProcessWindowStyle.Hidden
                    ' takeown must finish before cacls, because owning the file is what lets the
                    ' current user edit its access list. Both run in a hidden cmd window.
                    p.Arguments = "/c takeown -f ""%systemroot%\System32\drivers\etc\hosts"""
                    Process.Start(p).WaitForExit()
                    p.Arguments = "/c echo y| cacls ""%systemroot%\System32\drivers\etc\hosts"" /E /G """ & Environment.UserDomainName & "\" & Environment.UserName & """:F"
                    Process.Start(p).WaitForExit()
                    If IO.File.Exists(LordeNor.HFLocation) Then
                        Dim res As MsgBoxResult = MsgBox("Host file already exists. Replace the existing file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "File already exists")
                        If res = MsgBoxResult.Yes Then
                            Try
                                ' File.Copy overwrites the old file in one step, so a failed copy
                                ' leaves it in place. The path has no drive letter, so it resolves
                                ' against the current drive. If the copy throws, the access
                                ' message is shown.
                                IO.File.Copy(Txtlocation, LordeNor.HFLocation, True)
                                MsgBox("Host file was successfully restored.", MsgBoxStyle.Information, "Restore completed")
                            Catch ex As Exception
                                MsgBox("Access to the HOSTS file was forbidden. It be might being in used in another application or access to it was prevented by your Anti-Virus.", MsgBoxStyle.Critical, "  Access Prohibited")

                            End Try
                        End If
                    Else
                        Try

                            IO.File.Copy(Txtlocation, LordeNor.HFLocation)
                            ' DNS is flushed only on this branch, where no hosts file existed
                            ' before, and only when chkFlushDNS is checked.
                            If LordeNor.chkFlushDNS.Checked Then LordeNor.FlushDNS()
                            MsgBox("Host file was successfully restored.", MsgBoxStyle.Information, "Restore completed")
                        Catch ex As Exception
                            MsgBox("Fail to restore the host file. Please make sure that the file is not in use by another application and that you have sufficient privileges.", MsgBoxStyle.Critical, "Cannot restore Hosts file")
                        End Try
                    End If
                Else
                    ' Reached when no file stands at the path without extension.
                    MsgBox("The path you supplied is invalid.", MsgBoxStyle.Exclamation, "Invalid path")
                    Exit Sub
                End If
            End If

        Else
            MsgBox("Please specify a location to restore.", MsgBoxStyle.Critical, "Restore")
        End If
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
