' Test helper: opens the sample model of example/ in a fresh stand-in application, and gives each
' test that saves drawing settings a settings folder of its own.
Friend Module Sample

    Function Open(ByRef app As SldWorks) As DrawingDoc
        app = New SldWorks()
        Return app.OpenModelFile(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Block.model.xml"))
    End Function

    Sub FreshSettings()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "JalmeTia.Tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
    End Sub

End Module
