''' <summary>
''' Runs an external backup program on a chosen definition file from a form, and keeps the form's
''' options between runs. Main sets up the Program settings database under the prefix "MRQB" before
''' showing FrmICB, so LoadReg and SaveReg can use GetSetting and SetSetting. Reflect reads the
''' public fields strX, strC and strBIN rather than the controls, so LoadReg must fill them first
''' and SaveReg must copy new choices in before a run.
''' </summary>
Module Module1

    Public strBIN As String
    Public strBDF As String
    Public intD As Integer
    Public intE As Integer
    Public intT As Integer
    Public intW As Integer
    Public strC As String
    Public strX As String
    Public intR As Integer
    Public Sub Main()
        Program.InitProgram("MRQB", False, False, True)
        Application.Run(FrmICB)
    End Sub
    ''' <summary>
    ''' Checks three things in order and shows one message for the first that fails: the executable
    ''' path from LoadReg, a selected definition file, and that file existing on disk.
    ''' </summary>
    Public Function IsValid() As Boolean
        If strBIN = "" Then
            MsgBox("Macrium Reflect not found.", vbCritical, "Macrium Reflect Quick Backup")
            IsValid = False
        ElseIf FrmICB.Label1.Text = "" Then
            MsgBox("Please select a Definition File", MsgBoxStyle.Exclamation, "Macrium Reflect Quick Backup")
            IsValid = False
        ElseIf Not IO.File.Exists(FrmICB.Label1.Text) Then
            MsgBox("Definition File not found.", vbCritical, "Macrium Reflect Quick Backup")
            IsValid = False
        Else
            IsValid = True
        End If
    End Function
    Public Sub SaveReg()
        ' CInt of a Boolean gives -1 for checked and 0 for unchecked, and LoadReg turns these
        ' stored strings back into check states.
        intD = CInt(FrmICB.CheckBox2.Checked)
        intT = FrmICB.ComboBox1.SelectedIndex
        intW = CInt(FrmICB.CheckBox1.Checked)
        strC = FrmICB.TextBox1.Text
        strX = FrmICB.Label1.Text
        Program.SetSetting("c", strC)
        Program.SetSetting("d", intD.ToString)
        Program.SetSetting("t", intT.ToString)
        Program.SetSetting("w", intW.ToString)
        Program.SetSetting("x", strX)
    End Sub

    Public Sub LoadReg()
        Dim strKey As String = "SOFTWARE\Macrium\Common\Shared\Files"
        Using reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree, System.Security.AccessControl.RegistryRights.ExecuteKey)
            ' If the local-machine key is missing, strBIN stays empty and IsValid rejects the run.
            If reg IsNot Nothing Then strBIN = reg.GetValue("reflectbin.exe", "").ToString
        End Using
        ' A missing user key leaves reg as Nothing, and the exception that follows is swallowed,
        ' so strBDF keeps its earlier value.
        Try
            strKey = "Software\Macrium\reflect\BDF"
            Using reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree, System.Security.AccessControl.RegistryRights.ExecuteKey)
                strBDF = reg.GetValue("Directory", "").ToString
            End Using
        Catch
        End Try
        ' The defaults -1, 2 and -1 mean both boxes start checked and the third backup type (-inc
        ' in Reflect) is preselected. The strings are converted to Integer implicitly, and any
        ' non-zero value later becomes a checked box.
        intD = Program.GetSetting("d", "-1")
        intT = Program.GetSetting("t", "2")
        intW = Program.GetSetting("w", "-1")
        strC = Program.GetSetting("c", "Manual Backup")
        strX = Program.GetSetting("x", "")
        FrmICB.CheckBox1.Checked = intW
        FrmICB.CheckBox2.Checked = intD
        FrmICB.ComboBox1.SelectedIndex = intT
        FrmICB.Label1.Text = strX
        FrmICB.TextBox1.Text = strC
    End Sub
    Public Sub Reflect()
        Dim objD As New System.Xml.XmlDocument
        Dim objK As System.Xml.XmlNode
        Dim objP As Process
        Dim strE As String
        Dim strP As String = ""
        FrmICB.Hide()
        ' The power element's child values are set to "N" for the run and restored afterwards.
        ' Only the last child's old value is kept in strP, and every child is restored to it.
        If FrmICB.CheckBox2.Checked Then
            objD.Load(strX)
            objK = objD.SelectSingleNode("/backup_definition/properties/power")
            For Each child As System.Xml.XmlNode In objK.ChildNodes
                strP = child.Value
                child.Value = "N"
            Next
            objD.Save(strX)
        End If
        strE = "-e "
        Select Case FrmICB.ComboBox1.SelectedIndex
            Case 0
                strE &= "-full "
            Case 1
                strE &= "-diff "
            Case 2
                strE &= "-inc "
        End Select
        ' Quotes are stripped from the comment so it cannot close the quoted -cl argument. With
        ' strC "Manual Backup", index 2 and strX C:\d.xml, the arguments are -e -inc -cl:"Manual
        ' Backup" "C:\d.xml" -g.
        strE &= String.Format("-cl:""{0}"" ""{1}"" -g", Replace(strC, """", ""), strX)
        objP = Process.Start(New ProcessStartInfo With {.WindowStyle = ProcessWindowStyle.Minimized, .FileName = strBIN, .Arguments = strE, .UseShellExecute = True})
        ' The restore below waits for exit, since the backup program reads the modified definition
        ' while it runs.
        objP.WaitForExit()
        If FrmICB.CheckBox2.Checked Then
            objD.Load(strX)
            objK = objD.SelectSingleNode("/backup_definition/properties/power")
            For Each child As System.Xml.XmlNode In objK.ChildNodes
                child.Value = strP
            Next
            objD.Save(strX)
        End If
        intR = objP.ExitCode
        Select Case intR
            Case 0
            Case 1
            Case 2
        End Select
    End Sub
End Module
