''' <summary>
''' Checks Program's settings, SQL and log helpers, each on a new database in a new data folder from
''' Init, and that InitProgram with both flags creates the archive folder, the registry key and the
''' database with its settings table.
''' </summary>
Public Class HelperTests

    <Fact>
    Sub SettingsAreStoredReplacedAndDefaulted()
        Init("SET")
        ' An apostrophe in the value must come back unchanged.
        Program.SetSetting("k", "it's")
        Assert.Equal("it's", Program.GetSetting("k", "none"))
        ' Setting the same key again replaces the value rather than adding a second one.
        Program.SetSetting("k", "second")
        Assert.Equal("second", Program.GetSetting("k", "none"))
        Assert.Equal("none", Program.GetSetting("never", "none"))
    End Sub

    <Fact>
    Sub SqlHelpersRunAndFind()
        Init("SQL")
        DataBase.DbSQLExecuteMulti("CREATE TABLE t (a INTEGER, b TEXT);INSERT INTO t VALUES (1, 'x');")
        Assert.True(DataBase.IsTable("t"))
        Assert.True(DataBase.IsRecord("SELECT * FROM t WHERE a = 1;"))
        ' A missing table gives False rather than an error.
        Assert.False(DataBase.IsRecord("SELECT * FROM missing;"))
        DataBase.Reorganize()
        Assert.True(DataBase.IsRecord("SELECT * FROM t;"))
    End Sub

    <Fact>
    Sub DumpTableToCSVWritesHeaderAndRows()
        Dim folder As String = Init("CSV")
        DataBase.DbSQLExecuteMulti("CREATE TABLE t (a INTEGER, b TEXT);INSERT INTO t VALUES (1, 'x');INSERT INTO t VALUES (2, NULL);")
        Dim file As String = IO.Path.Combine(folder, "t.csv")
        DataBase.DumpTableToCSV("t", "SELECT a, b FROM t ORDER BY a;", file)
        ' The header holds the column names, fields are joined with semicolons, and NULL becomes
        ' an empty field.
        Assert.Equal({"a;b", "1;x", "2;"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Sub WriteLogAppendsTimestampedLines()
        Init("LOG")
        Program.WriteLog("one")
        Program.WriteLog("two")
        Dim lines() As String = IO.File.ReadAllLines(Program.Logfile())
        Assert.Equal(2, lines.Length)
        ' Each call appends one line: the timestamp to the millisecond, a space, then the message.
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3} one$", lines(0))
        Assert.EndsWith(" two", lines(1))
    End Sub

    <Fact>
    Sub InitProgramMakesArchiveKeyAndDatabase()
        Dim key As String = "Software\Pro Deo Welnedor 1986\INI"
        ' The key is removed first, with no error if it is absent, so the test proves that Init
        ' creates it.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(key, False)
        Init("INI", True, True)
        Assert.True(IO.Directory.Exists(Program.Archive))
        Using reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key)
            Assert.NotNull(reg)
        End Using
        Assert.True(DataBase.IsDataBase(Program.Path & "\" & Program.DbPrdName))
        Assert.True(DataBase.IsTable("INI_SET"))
    End Sub

End Class
