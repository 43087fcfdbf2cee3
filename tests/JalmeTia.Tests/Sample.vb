' Test helper: opens the sample model of example/ in a fresh stand-in application, and gives each
' test that saves drawing settings a settings folder of its own.
Friend Module Sample

    Function Open(ByRef app As SldWorks) As DrawingDoc
        app = New SldWorks()
        Return app.OpenModelFile(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Block.model.xml"))
    End Function

    ' A layout file (LayoutSettings.xml) given here is in place before the folder is used.
    Sub FreshSettings(Optional ByVal layout As String = Nothing)
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "JalmeTia.Tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "JalmeTia"))
        If layout IsNot Nothing Then IO.File.WriteAllText(IO.Path.Combine(folder, "JalmeTia", "LayoutSettings.xml"), layout)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
    End Sub

End Module
