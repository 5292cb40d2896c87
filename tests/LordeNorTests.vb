' The start of the program and its main window.
Public Class LordeNorTests
    Implements IDisposable

    ''' <summary>
    ''' Subclass that reaches the protected OnCreateMainForm, so the main form can be built without
    ''' starting the application.
    ''' </summary>
    Private Class Start
        Inherits Global.SelsaNo.My.MyApplication

        Function CreateMainWindow() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Close()
        Next
    End Sub

    <Fact>
    Public Sub StartMakesLordeNorTheMainWindow()
        Assert.IsType(Of Global.SelsaNo.LordeNor)(New Start().CreateMainWindow())
    End Sub

    <Fact>
    Public Sub ButtonOpensBackupAndRestore()
        Dim main As Global.SelsaNo.LordeNor = Global.SelsaNo.My.MyProject.Forms.LordeNor
        main.Show()
        ' Button1 shows Backup and Restore modally; Answer records its title and closes it,
        ' letting the click return.
        Assert.Equal({"Backup and Restore Hosts File"}, Answer(AddressOf main.Button1.PerformClick))
    End Sub
End Class
