' Backup, browse and restore through the buttons of the Backup and Restore screen, onto the hosts
' file at LordeNor.HFLocation (/Windows/System32/drivers/etc/hosts under MONO_IOMAP=all). Each test
' starts with no hosts file and removes what it made.
Public Class BackupAndRestoreTests
    Implements IDisposable

    ''' <summary>
    ''' BackupHost adds this exact line and a restore refuses a file without it, so the expected
    ''' texts below depend on it matching character for character.
    ''' </summary>
    Const Marker As String = "#This HOSTS file has been edited with LordeNor - Host File Waker"
    ''' <summary>
    ''' Read before the constructor body creates /Windows, so Dispose deletes that tree only when
    ''' this test made it.
    ''' </summary>
    Private ReadOnly HadWindows As Boolean = IO.Directory.Exists("/Windows")
    ''' <summary>
    ''' A fresh random folder per test instance holds every backup, made file and the cmd.exe
    ''' recorder; Dispose deletes it with its contents.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    Private ReadOnly SearchPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly Hosts As String = Global.SelsaNo.My.MyProject.Forms.LordeNor.HFLocation

    Public Sub New()
        ' Restore writes into this folder, so it must exist; the hosts file is then removed so
        ' each test starts without one.
        IO.Directory.CreateDirectory("/Windows/System32/drivers/etc")
        If IO.File.Exists(Hosts) Then IO.File.Delete(Hosts)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the list first, because closing a form takes it out of
        ' Application.OpenForms during the loop.
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Close()
        Next
        Environment.SetEnvironmentVariable("PATH", SearchPath)
        If IO.File.Exists(Hosts) Then IO.File.Delete(Hosts)
        ' The hosts file goes first; /Windows is removed only when HadWindows shows it was absent
        ' at the start.
        If Not HadWindows Then IO.Directory.Delete("/Windows", True)
        IO.Directory.Delete(Folder, True)
    End Sub

    Private Function Open() As Global.SelsaNo.Backup_and_Restore
        ' Shown modeless so the test can keep clicking its buttons while Answer handles the modal
        ' windows each click opens.
        Dim screen As Global.SelsaNo.Backup_and_Restore = Global.SelsaNo.My.MyProject.Forms.Backup_and_Restore
        screen.Show()
        Return screen
    End Function

    Private Function Lines(ByVal ParamArray text As String()) As String
        Return String.Join(vbNewLine, text)
    End Function

    Private Function MakeFile(ByVal name As String, ByVal text As String) As String
        Dim location As String = IO.Path.Combine(Folder, name)
        IO.File.WriteAllText(location, text)
        Return location
    End Function

    <Fact>
    Public Sub BackupWritesTheBackupTextToTheChosenFile()
        IO.File.WriteAllText(Hosts, Lines("# c1", "127.0.0.1 a"))
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        Dim backup As String = IO.Path.Combine(Folder, "hosts")
        ' The backup path is typed into the save dialog, and the message box that follows is
        ' closed with OK.
        Dim shown As List(Of String) = Answer(AddressOf screen.Button1.PerformClick, backup, "OK")
        Assert.Equal({"Hosts file has been successfully backup."}, shown)
        Dim saved As String = IO.File.ReadAllText(backup)
        ' Compared with BackupHost of the same hosts file, so the saved file must hold exactly the
        ' backup text.
        Assert.Equal(screen.BackupHost(Hosts), saved)
        ' A later backup whose save dialog is cancelled writes nothing.
        IO.File.WriteAllText(Hosts, "127.0.0.1 b")
        ' With no answers the save dialog is closed as if cancelled, and no message box may
        ' appear.
        Assert.Empty(Answer(AddressOf screen.Button1.PerformClick))
        Assert.Equal(saved, IO.File.ReadAllText(backup))
    End Sub

    <Fact>
    Public Sub BackupOfAMissingOrLockedHostsFileSaysSoAndWritesNothing()
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        Dim backup As String = IO.Path.Combine(Folder, "hosts")
        Dim shown As List(Of String) = Answer(AddressOf screen.Button1.PerformClick, backup, "OK")
        ' FileShare.None makes the hosts file exist yet unreadable, and this case must give the
        ' same message as the missing file of the first click.
        Using locked As New IO.FileStream(Hosts, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.None)
            shown.AddRange(Answer(AddressOf screen.Button1.PerformClick, backup, "OK"))
        End Using
        Assert.Equal({"Hosts file does not exist! Please create a HOSTS file first.", "Hosts file does not exist! Please create a HOSTS file first."}, shown)
        Assert.False(IO.File.Exists(backup))
    End Sub

    <Fact>
    Public Sub BackupTextHoldsTheMarkerOnceAndEveryLineOnce()
        Dim screen As New Global.SelsaNo.Backup_and_Restore
        Dim commented As String = MakeFile("commented", Lines("# c1", "# c2", "# c3", "# c4", "127.0.0.1 a"))
        ' With four leading comment lines, the marker goes in after the second one.
        Assert.Equal(Lines("# c1", "# c2", Marker, "# c3", "# c4", "127.0.0.1 a"), screen.BackupHost(commented))
        Dim entries As String = MakeFile("entries", Lines("127.0.0.1 a", "127.0.0.1 b"))
        ' Without comment lines, the text starts with an empty line and then the marker.
        Assert.Equal(Lines("", Marker, "127.0.0.1 a", "127.0.0.1 b"), screen.BackupHost(entries))
        Dim marked As String = MakeFile("marked", Lines("# c1", Marker, "127.0.0.1 a") & vbNewLine)
        ' A file that already holds the marker comes back unchanged, trailing newline included.
        Assert.Equal(IO.File.ReadAllText(marked), screen.BackupHost(marked))
    End Sub

    <Fact>
    Public Sub BrowsePutsTheChosenFileIntoTheRestorePath()
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        Dim backup As String = MakeFile("hosts", Marker)
        ' The dialog would otherwise open in the last folder used, which an earlier test removed.
        screen.OpenFileDialog.InitialDirectory = Folder
        ' Only a file name is given, for the open dialog; no message box follows a browse.
        Answer(AddressOf screen.Button2.PerformClick, backup)
        Assert.Equal(backup, screen.txtloc.Text)
    End Sub

    <Fact>
    Public Sub RestoreRefusesWhatIsNotABackupWithItsOwnMessage()
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        Dim shown As New List(Of String)
        Dim plain As String = MakeFile("plain", "127.0.0.1 a")
        ' An empty path, a hosts.txt holding the marker, a file without it and a missing path each
        ' yield the message at the same place below.
        For Each location As String In {"", MakeFile("hosts.txt", Marker), plain, IO.Path.Combine(Folder, "missing")}
            screen.txtloc.Text = location
            shown.AddRange(Answer(AddressOf screen.Button3.PerformClick, "OK"))
        Next
        Assert.Equal({"Please specify a location to restore.",
                      "The HOSTS file you specified is invalid",
                      "Invalid HOSTS File. This HOSTS file was not created by SHFW." + vbNewLine + vbNewLine + "Add this line to your HOSTS file manually to enable restore:" + vbNewLine + Marker,
                      "The path you supplied is invalid."}, shown)
        Assert.False(IO.File.Exists(Hosts))
        ' The refused file is no longer held open.
        IO.File.AppendAllText(plain, Marker)
    End Sub

    <Fact>
    Public Sub RestoreOfABackupReplacesTheExistingHostsFile()
        IO.File.WriteAllText(Hosts, Lines("# c1", "127.0.0.1 a"))
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        Dim backup As String = IO.Path.Combine(Folder, "hosts")
        Answer(AddressOf screen.Button1.PerformClick, backup, "OK")
        IO.File.WriteAllText(Hosts, "127.0.0.1 b")
        screen.txtloc.Text = backup
        ' Yes accepts the replace prompt raised by the existing hosts file; OK closes the success
        ' message.
        Dim shown As List(Of String) = Answer(AddressOf screen.Button3.PerformClick, "Yes", "OK")
        Assert.Equal({"Host file already exists. Replace the existing file?", "Host file was successfully restored."}, shown)
        Assert.Equal(IO.File.ReadAllText(backup), IO.File.ReadAllText(Hosts))
    End Sub

    <Fact>
    Public Sub RestoreOntoAMissingHostsFileFlushesDnsOnlyWhenChecked()
        ' A cmd.exe first on PATH writes down each command line, then hands it to the one after it.
        Dim log As String = IO.Path.Combine(Folder, "log")
        ' The first cmd.exe on the saved PATH, split on colons; First throws if no folder has one.
        Dim interpreter As String = SearchPath.Split(":"c).Select(Function(d) IO.Path.Combine(d, "cmd.exe")).First(AddressOf IO.File.Exists)
        ' A shell script that appends its arguments to the log and then runs the real interpreter
        ' with them.
        Dim recorder As String = MakeFile("cmd.exe", "#!/bin/sh" & vbLf & "echo ""$*"" >> '" & log & "'" & vbLf & "exec '" & interpreter & "' ""$@""" & vbLf)
        Process.Start("chmod", "+x " & recorder).WaitForExit()
        ' Folder comes first, so the cmd.exe that FlushDNS starts resolves to the recorder.
        Environment.SetEnvironmentVariable("PATH", Folder & ":" & SearchPath)
        Dim screen As Global.SelsaNo.Backup_and_Restore = Open()
        screen.txtloc.Text = MakeFile("hosts", Lines(Marker, "127.0.0.1 a"))
        For Each flush As Boolean In {False, True}
            ' Deleting the hosts file each round avoids the replace prompt, so the only message is
            ' the success one.
            If IO.File.Exists(Hosts) Then IO.File.Delete(Hosts)
            Global.SelsaNo.My.MyProject.Forms.LordeNor.chkFlushDNS.Checked = flush
            Assert.Equal({"Host file was successfully restored."}, Answer(AddressOf screen.Button3.PerformClick, "OK"))
            ' The log keeps growing, so False must come first: after a True round the flush line
            ' would still be there.
            Assert.Equal(flush, IO.File.ReadAllLines(log).Contains("/c ipconfig /flushdns"))
        Next
        Assert.Equal(IO.File.ReadAllText(screen.txtloc.Text), IO.File.ReadAllText(Hosts))
    End Sub
End Class
