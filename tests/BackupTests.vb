''' <summary>
''' Clicks the window's two buttons against a new data folder holding a copy of the Backup.xml found
''' beside the tests, then checks the label, the rewritten definition, the log of Reflect's
''' arguments, intR and, through a second new window, the saved settings.
''' </summary>
Public Class BackupTests

    <Fact>
    Sub FileButtonChoosesFromTheDefinitionFolder()
        Dim folder As String = Init("DLG")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Backup.xml"), IO.Path.Combine(folder, "Backup.xml"))
        Dim w As FrmICB = Window(fresh:=True)
        w.Show()
        ' Load found the stand-in's definition folder, stubs/.
        Assert.True(IO.File.Exists(IO.Path.Combine(strBDF, "Backup.xml")))
        ' A bare file name, which the dialog finds only in the folder it opened in.
        strBDF = folder
        ' The timer in CloseOthers answers the dialog: it types the bare name into the empty file
        ' name box and presses Open, so the name is found only because the dialog opened in
        ' strBDF.
        CloseOthers(Sub() w.Button1.PerformClick(),
                    Sub(dialog)
                        dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "").Text = "Backup.xml"
                        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                    End Sub)
        Assert.Equal(IO.Path.Combine(folder, "Backup.xml"), w.Label1.Text)
    End Sub

    <Fact>
    Sub BackupRunsReflectAndIsRemembered()
        Dim folder As String = Init("RUN")
        Dim definition As String = IO.Path.Combine(folder, "Backup.xml")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Backup.xml"), definition)
        Dim log As String = IO.Path.Combine(folder, "reflect.log")
        Dim w As FrmICB = Window(fresh:=True)
        w.Show()
        w.Label1.Text = definition
        ' Index 1 is Differential, which is passed as -diff.
        w.ComboBox1.SelectedIndex = 1
        w.TextBox1.Text = "Say ""hi"""
        w.CheckBox1.Checked = True
        w.CheckBox2.Checked = True
        w.Button2.PerformClick()
        ' The doubled quotes vanish from the -cl argument, and this run logs power=N even though
        ' the definition afterwards holds Y.
        Assert.Equal({$"-e -diff -cl:Say hi {definition} -g power=N"}, IO.File.ReadAllLines(log))
        Assert.Contains("<power>Y</power>", IO.File.ReadAllText(definition))
        Assert.Equal(0, intR)
        Assert.True(w.Visible)

        ' With CheckBox2 unchecked the power step stays as it is.
        w.CheckBox2.Checked = False
        w.Button2.PerformClick()
        ' This run reports the Y that the first run left in the file.
        Assert.EndsWith(" power=Y", IO.File.ReadAllLines(log).Last())

        ' The next start shows what the backup saved.
        Assert.Equal(New Object() {"Differential", "Say ""hi""", True, False, definition}, Shown())
    End Sub

End Class
