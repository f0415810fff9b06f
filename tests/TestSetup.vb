' The tests share Program's state and the default window, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSetup

    ' Points localappdata at a new temporary folder, as the program's user would have one.
    Function NewLocalAppData() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("localappdata", folder)
        Return folder
    End Function

    ' The helpers on a new database in a new data folder.
    Function Init(prefix As String, Optional archive As Boolean = False, Optional registryKey As Boolean = False) As String
        Dim folder As String = NewLocalAppData()
        Program.InitProgram(prefix, archive, registryKey, True)
        Return folder
    End Function

    ' The program's default instance of the window, made anew when fresh is set.
    Function Window(Optional fresh As Boolean = False) As FrmICB
        If fresh Then Global.Macrium_Reflect_Quick_Backup.My.MyProject.Forms.FrmICB = Nothing
        Return Global.Macrium_Reflect_Quick_Backup.My.MyProject.Forms.FrmICB
    End Function

    ' What a new window shows after its Load: type, comment, the two boxes and the definition.
    Function Shown() As Object()
        Dim w As FrmICB = Window(fresh:=True)
        w.Show()
        Return {w.ComboBox1.Text, w.TextBox1.Text, w.CheckBox1.Checked, w.CheckBox2.Checked, w.Label1.Text}
    End Function

    ' Runs action while a timer answers every other window that opens, such as a message box,
    ' with answer, and closes it if it is still open; returns how many it met.
    Function CloseOthers(action As Action, Optional answer As Action(Of Form) = Nothing) As Integer
        Dim closed As Integer = 0
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If Not TypeOf f Is FrmICB Then
                                               closed += 1
                                               Try
                                                   If answer IsNot Nothing Then answer(f)
                                               Finally
                                                   If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                               End Try
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

End Module
