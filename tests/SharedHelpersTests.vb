Imports WindowsControlLibrary

''' <summary>
''' The command cache's memory file (the shared memory-file helpers), whose synchronized table must be written as a plain copy.
''' </summary>
Public Class SharedHelpersTests

    <Fact>
    Public Sub QueuedCommandsSurviveSaveAndReadIntoANewCache()
        Dim name As String = "h3cmdmem" & Guid.NewGuid().ToString("N")
        Try
            Dim cache As New ClassByteCmdCache(False, name)
            cache.AddCmd("T1", 1, New Byte() {1, 2})
            cache.AddCmd("T1", 2, New Byte() {3})
            cache.AddCmd("T2", 1, New Byte() {4})
            cache.SaveMemFile()

            Dim restored As New ClassByteCmdCache(False, name)
            restored.ReadMemFile()
            Assert.Equal(3, restored.GetCmdCount())
            Assert.Equal(New Byte() {1, 2}, restored.GetCmd("T1"))
        Finally
            Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
            For Each d In {baseDir, IO.Path.GetDirectoryName(baseDir.TrimEnd("/"c, "\"c))}
                For Each f In IO.Directory.GetFiles(d, "*" & name & ".data")
                    IO.File.Delete(f)
                Next
            Next
        End Try
    End Sub
End Class
