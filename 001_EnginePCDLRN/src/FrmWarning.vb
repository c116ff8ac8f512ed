''' <summary>
''' Small modeless message form: shows the text it is given and closes with its OK button.
''' </summary>
Public Class FrmWarning
    Inherits System.Windows.Forms.Form

    Friend WithEvents Lbl_Msg As New Label With {.AutoSize = True, .Location = New Point(12, 12), .MaximumSize = New Size(480, 0)}
    Friend WithEvents Btn_OK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal Msg As String)
        Lbl_Msg.Text = Msg
        Text = "Warning"
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Padding = New Padding(12)
        StartPosition = FormStartPosition.CenterScreen
        TopMost = True
        Controls.Add(Lbl_Msg)
        Controls.Add(Btn_OK)
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Close()
    End Sub

End Class
