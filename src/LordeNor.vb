' Main window. HFLocation is the hosts file that Backup_and_Restore backs up and restores; the
' same path is the one a restore copies over. Button1 opens that screen, and
' chkFlushDNS asks it to call FlushDNS after a restore.
Public Class LordeNor

    Public HFLocation As String = "\Windows\System32\drivers\etc\hosts"

    Public Sub FlushDNS()
        Dim p As New ProcessStartInfo
        p.FileName = "cmd.exe"
        p.WindowStyle = ProcessWindowStyle.Hidden
        p.Arguments = "/c ipconfig /flushdns"
        Process.Start(p).WaitForExit()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Backup_and_Restore.ShowDialog()
    End Sub
End Class
