' A new folder under the temporary path for each test's own files.
Module TempDir
    Function NewDir() As String
        Dim cDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dllCommoncj_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(cDir)
        Return cDir
    End Function
End Module
