' Answers the modal windows that an action opens, as a user would, and returns the text of each
' message box shown and the title of each other window. Each answer in turn is the file name typed
' into a file dialog or the button pressed in a message box; a window left without an answer is
' closed, and so is any window still open after ten seconds, so that no test hangs.
Friend Module Modal

    Function Answer(ByVal action As Action, ByVal ParamArray answers As String()) As List(Of String)
        Dim shown As New List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim seen As New List(Of Form)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub() Reply(shown, pending, seen, clock)
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return shown
    End Function

    Private Sub Reply(ByVal shown As List(Of String), ByVal pending As Queue(Of String), ByVal seen As List(Of Form), ByVal clock As Stopwatch)
        Dim window As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If window Is Nothing Then Return
        If seen.Contains(window) Then
            If clock.Elapsed.TotalSeconds > 10 Then window.Close()
            Return
        End If
        seen.Add(window)
        Dim reply As String = If(pending.Count > 0, pending.Dequeue(), Nothing)
        Select Case window.GetType().Name
            Case "MessageBoxForm"
                shown.Add(Field(window, "msgbox_text"))
                For Each button As Button In Field(window, "buttons")
                    If button IsNot Nothing AndAlso button.Text.Replace("&", "") = reply Then
                        button.PerformClick()
                        Return
                    End If
                Next
            Case "DialogForm"
                Dim dialog As Object = Field(window, "owner")
                If reply IsNot Nothing Then
                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = reply
                    CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                    Return
                End If
            Case Else
                shown.Add(window.Text)
        End Select
        window.Close()
    End Sub

    Private Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        Do
            Dim found As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            If found IsNot Nothing Then Return found.GetValue(target)
            type = type.BaseType
        Loop
    End Function
End Module
