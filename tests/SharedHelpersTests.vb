Imports System.Data
Imports WindowsControlLibrary

''' <summary>
''' Rules of the shared helpers that only the SQL Server data managers reach (no server can be
''' had here, so those jobs are not run): month tables, SQL in-lists and DBNull defaults; and the
''' command cache's memory file, whose synchronized table must be written as a plain copy.
''' </summary>
Public Class SharedHelpersTests

    <Fact>
    Public Sub RangeSplitsIntoAbuttingMonthSlicesEachWithItsMonthTable()
        Dim slices As New List(Of DateInMonth)
        ModulePublicFunction.GetMonthStr(New Date(2026, 1, 20, 10, 0, 0), New Date(2026, 3, 5), slices)

        Assert.Equal(3, slices.Count)
        Assert.Equal(New Date(2026, 1, 20, 10, 0, 0), slices(0).StartDate)
        Assert.Equal(New Date(2026, 2, 1), slices(0).EndDate)
        Assert.Equal(slices(0).EndDate, slices(1).StartDate)
        Assert.Equal(New Date(2026, 3, 1), slices(2).StartDate)
        Assert.Equal(New Date(2026, 3, 5), slices(2).EndDate)
        Assert.Equal({"alert01", "alert02", "alert03"},
                     slices.Select(Function(s) ModulePublicFunction.GetTableName(s.StartDate, ModulePublicFunction.EnumTableName.alert)).ToArray())

        Dim hours As New List(Of DateInMonth)
        ModulePublicFunction.SplitDateByHour(New Date(2026, 1, 1, 8, 30, 0), New Date(2026, 1, 1, 10, 0, 0), hours)
        Assert.Equal({New Date(2026, 1, 1, 8, 30, 0), New Date(2026, 1, 1, 9, 0, 0)}, hours.Select(Function(h) h.StartDate).ToArray())
    End Sub

    <Fact>
    Public Sub CommaListBecomesQuotedSqlInListAndEmptyStaysEmpty()
        Assert.Equal("'京A1','京B2','O''Neil'", ModulePublicFunction.GetSQLStatementsSplitWithComma("京A1, 京B2,,O'Neil"))
        Assert.Equal("", ModulePublicFunction.GetSQLStatementsSplitWithComma(""))
    End Sub

    <Fact>
    Public Sub DbNullColumnsReadAsTheirDefaults()
        Dim t As New DataTable
        For Each c In {"s", "i", "d", "b"}
            t.Columns.Add(c)
        Next
        Dim row = t.NewRow()
        For Each c As DataColumn In t.Columns
            row(c) = DBNull.Value
        Next

        Assert.Null(ModuleFuctions.isStrDbNull(row, "s"))
        Assert.Equal("", ModuleFuctions.isStrDbNullReturnEmpty(row, "s"))
        Assert.Equal(0, ModuleFuctions.isIntDbNull(row, "i"))
        Assert.Equal(Date.MinValue, ModuleFuctions.isDateDbNull(row, "d"))
        Assert.False(ModuleFuctions.isBooleanDbNull(row, "b"))

        row("i") = "42"
        Assert.Equal(42, ModuleFuctions.isIntDbNull(row, "i"))
    End Sub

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
