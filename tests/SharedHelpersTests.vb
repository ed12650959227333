Imports WindowsControlLibrary

''' <summary>
''' The command cache's memory file (the shared memory-file helpers), whose synchronized table must be written as a plain copy.
''' </summary>
Public Class SharedHelpersTests

    <Fact>
    Public Sub QueuedCommandsSurviveSaveAndReadIntoANewCache()
        ' A fresh name on each run keeps this test from reading a memory file left behind by an
        ' earlier run; the Finally block deletes every file whose name ends in this name plus
        ' ".data".
        Dim name As String = "cmdmem" & Guid.NewGuid().ToString("N")
        Try
            Dim cache As New ClassByteCmdCache(False, name)
            cache.AddCmd("T1", 1, New Byte() {1, 2})
            cache.AddCmd("T1", 2, New Byte() {3})
            cache.AddCmd("T2", 1, New Byte() {4})
            ' SaveMemFile writes the queued commands out, so that a second cache built with the
            ' same name can load them through ReadMemFile.
            cache.SaveMemFile()

            Dim restored As New ClassByteCmdCache(False, name)
            restored.ReadMemFile()
            ' All three commands come back, across both keys. GetCmd("T1") gives the bytes added
            ' first for T1, the ones with 1 as the second argument.
            Assert.Equal(3, restored.GetCmdCount())
            Assert.Equal(New Byte() {1, 2}, restored.GetCmd("T1"))
        Finally
            Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
            ' The memory file is looked for both in the base directory and in its parent. TrimEnd
            ' drops the trailing separator first, because otherwise GetDirectoryName of "...\bin\"
            ' would give "...\bin" again instead of the parent.
            For Each d In {baseDir, IO.Path.GetDirectoryName(baseDir.TrimEnd("/"c, "\"c))}
                For Each f In IO.Directory.GetFiles(d, "*" & name & ".data")
                    IO.File.Delete(f)
                Next
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ModulePacket_BcdYearsWordsAndEscapes()
        ' Each BCD byte carries two decimal digits, so &H20 &H05 &H12 &H31 &H10 &H20 &H30 read as
        ' 20 05 12 31 10 20 30, which is the full year, month, day, hour, minute and second.
        Assert.Equal(#12/31/2005 10:20:30 AM#, ModulePacket.ConvertBcdHexToDateFullYear(New Byte() {&H20, &H5, &H12, &H31, &H10, &H20, &H30}))
        Assert.Equal(#12/31/2005 10:20:30 AM#, ModulePacket.ConvertBcdHexToDateFullYear("20051231102030"))
        Assert.Equal(#3/1/2007#, ModulePacket.ConvertBcdHexToDateYYYYMMDD(New Byte() {&H20, &H7, &H3, &H1}))
        Assert.Equal(#3/1/2009 8:05:00 AM#, ModulePacket.GetDateFromBCDStrYYYYMMDDHHmm(New Byte() {&H20, &H9, &H3, &H1, &H8, &H5}, 6, 0))
        ' The first byte is the most significant one, so {&H80,0,0,1} gives &H80000001. The set
        ' top bit shows that the unsigned result does not turn negative.
        Assert.Equal(&H80000001UL, ModulePacket.GetDWordFromByteUlong(New Byte() {&H80, 0, 0, 1}, 0))
        Assert.Equal(&H8000000000000001UL, ModulePacket.GetLongFromByte(New Byte() {&H80, 0, 0, 0, 0, 0, 0, 1}, 0))
        ' Turning the double into bytes and back must return the same value.
        Assert.Equal(1.5, ModulePacket.GetDoubleFromArray(ModulePacket.ConvertDoubleToArray(1.5), 0))
        ' Two escape pairs side by side both collapse.
        Dim b As Byte() = {1, &H7D, &H5E, &H7D, &H5E, 2}
        ' Each &H7D &H5E pair becomes one &H7E, so the six bytes shrink to four. Because b is then
        ' compared with a shorter array, UnEscap must replace the caller's array.
        ModulePacket.UnEscap(b, New Byte() {&H7D, &H5E}, &H7E, 0)
        Assert.Equal(New Byte() {1, &H7E, &H7E, 2}, b)
    End Sub
End Class
