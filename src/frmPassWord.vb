Namespace frmPassWord

    ''' <summary>
    ''' Password dialog. mintPassWord is the number typed, 0 when the box is empty.
    ''' </summary>
    Public Class mfrmPassWord
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The caller reads this after the dialog closes; FormClosing sets it.
        ''' </summary>
        Public mintPassWord As Integer

        Friend WithEvents txtPassWord As New TextBox
        Friend WithEvents btnOK As New Button

        Public Sub New()
            Me.Text = "パスワード"
            Me.ClientSize = New Size(260, 90)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            txtPassWord.SetBounds(20, 16, 220, 24)
            txtPassWord.PasswordChar = "*"c
            ' Nine characters of digits allow at most 999999999, which fits in an Integer.
            txtPassWord.MaxLength = 9
            btnOK.SetBounds(90, 52, 80, 28)
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            Me.AcceptButton = btnOK
            Me.Controls.Add(txtPassWord)
            Me.Controls.Add(btnOK)
        End Sub

        ''' <summary>
        ''' The same instance can be shown again, so each showing clears the old entry and puts
        ''' focus in the box.
        ''' </summary>
        Private Sub mfrmPassWord_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Me.Visible Then
                txtPassWord.Text = ""
                mintPassWord = 0
                Me.ActiveControl = txtPassWord
            End If
        End Sub

        Private Sub mfrmPassWord_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' This runs on every close, including the window's close box. Val reads only the
            ' leading number, so "12ab" gives 12 and an empty box gives 0.
            mintPassWord = CInt(Val(txtPassWord.Text))
        End Sub

    End Class

End Namespace
