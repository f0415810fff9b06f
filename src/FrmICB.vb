Public Class FrmICB

    Private Sub FrmICB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadReg()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Definition files are looked for in Macrium Reflect's definition folder.
        OpenFileDialog1.InitialDirectory = strBDF
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Label1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' SaveReg sets strX and strC, which Reflect reads.
        If IsValid() Then
            SaveReg()
            Reflect()
            ' Reflect hides the window: show it again, or close the program.
            If CheckBox1.Checked Then
                Show()
            Else
                Close()
            End If
        End If
    End Sub

End Class
