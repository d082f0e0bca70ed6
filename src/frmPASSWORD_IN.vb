Namespace frmPASSWORD_IN

    ''' <summary>
    ''' Modal password entry. OK leaves the number entered in mintPassWord; Cancel or closing
    ''' leaves -1, which is never a stored password. One instance is shown again at each check.
    ''' </summary>
    Public Class mfrmPASSWORD_IN
        Inherits Form

        Public mintPassWord As Integer

        Private txtPassWord As New TextBox With {.Name = "txtPassWord", .PasswordChar = "*"c, .MaxLength = 9}
        Private WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK}
        Private btnCancel As New Button With {.Name = "btnCancel", .Text = "キャンセル", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "パスワード入力"
            Font = New Font("MS UI Gothic", 12.0!)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(320, 100)
            Controls.Add(New Label With {.Text = "パスワード", .Bounds = New Rectangle(12, 16, 96, 24)})
            txtPassWord.SetBounds(112, 12, 196, 24)
            btnOK.SetBounds(96, 56, 100, 32)
            btnCancel.SetBounds(208, 56, 100, 32)
            Controls.AddRange(New Control() {txtPassWord, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        ''' <summary>Each showing starts with an empty box holding the focus.</summary>
        Private Sub mfrmPASSWORD_IN_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Not Visible Then Exit Sub
            mintPassWord = -1
            txtPassWord.Text = ""
            ActiveControl = txtPassWord
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            mintPassWord = Val(txtPassWord.Text)
        End Sub

    End Class

End Namespace
