' The start: does the CAD system's part and no more. It makes the stand-in application, opens the
' model file named on the command line, opens the Auto Dimensioning dialog as the CAD system would,
' runs the message loop until the dialog closes, then prints each view's dimensions.
Module Program

    ' An ordinary access code, as another caller of the add-in would pass; the trial check decides.
    Private Const AccessCode As String = "965"

    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: mono JalmeTia.Example.exe <model file>")
            Return 2
        End If

        Dim app As New SldWorks()
        Dim drawing As ModelDoc2 = app.OpenModelFile(args(0))
        Dim dialog As JalmeTia.FAutoDimension = JalmeTia.FAutoDimension.GetInstance(app, drawing, AccessCode)
        If dialog Is Nothing Then
            Console.Error.WriteLine("The Auto Dimensioning dialog is already open.")
            Return 1
        End If

        Dim closed As Boolean = False
        AddHandler dialog.FormClosed, Sub(sender, e)
                                          closed = True
                                          Application.ExitThread()
                                      End Sub
        dialog.ShowForm()
        If Not closed Then Application.Run()

        Console.WriteLine(CType(drawing, DrawingDoc).DimensionReport())
        Return 0
    End Function

End Module
