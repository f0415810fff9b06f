''' <summary>
''' Checks that Main shows the window and sets up the MRQB tables, that Load fills the controls from
''' saved settings or defaults, and that IsValid refuses bad input with one message each.
''' </summary>
Public Class WindowTests

    <Fact>
    Sub MainOpensTheWindow()
        NewLocalAppData()
        Window(fresh:=True)
        Dim shown As Boolean = False
        ' While Main runs, the timer stops itself, records whether the window is visible and
        ' closes it.
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       shown = Window().Visible
                                       Window().Close()
                                   End Sub
            timer.Start()
            Module1.Main()
        End Using
        Assert.True(shown)
        Assert.True(DataBase.IsTable("MRQB_SET"))
    End Sub

    <Fact>
    Sub LoadShowsSavedSettingsOrDefaults()
        Init("SAV")
        Assert.Equal(New Object() {"Incremental", "Manual Backup", True, True, ""}, Shown())
        Program.SetSetting("c", "Nightly")
        ' Setting d to 0 selects Full, and setting t and w to 0 clears both check boxes.
        Program.SetSetting("d", "0")
        Program.SetSetting("t", "0")
        Program.SetSetting("w", "0")
        Program.SetSetting("x", "/defs/Backup.xml")
        Assert.Equal(New Object() {"Full", "Nightly", False, False, "/defs/Backup.xml"}, Shown())
    End Sub

    <Fact>
    Sub IsValidRefusesBadInput()
        Init("VAL")
        Dim w As FrmICB = Window(fresh:=True)
        Dim result As Boolean = True
        strBIN = ""
        w.Label1.Text = "/defs/Backup.xml"
        ' Each refusal opens exactly one other window, counted by CloseOthers: first for an empty
        ' strBIN, then for an empty label, then for a definition path that does not exist.
        Assert.Equal(1, CloseOthers(Sub() result = IsValid()))
        Assert.False(result)
        strBIN = "/bin/true"
        w.Label1.Text = ""
        Assert.Equal(1, CloseOthers(Sub() result = IsValid()))
        Assert.False(result)
        w.Label1.Text = IO.Path.Combine(IO.Path.GetTempPath(), "gone", "Backup.xml")
        Assert.Equal(1, CloseOthers(Sub() result = IsValid()))
        Assert.False(result)
    End Sub

End Class
