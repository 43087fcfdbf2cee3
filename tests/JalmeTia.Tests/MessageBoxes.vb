' Test helper: closes the message boxes that the add-in shows while an action runs, so that no test
' waits on one, and keeps their texts.
Friend Module MessageBoxes

    ''' <summary>
    ''' Runs the action on this thread; each message box it shows (a MessageBoxForm under Mono) is
    ''' closed at once, and its caption and text are returned in order as "caption: text".
    ''' </summary>
    Function Answering(ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub(sender, e)
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                           Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           seen.Add(f.Text & ": " & If(field Is Nothing, "", CStr(field.GetValue(f))))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

End Module
