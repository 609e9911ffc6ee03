' Stand-in for the maker's library cls共通: the password dialog mFrmPassWord; OK puts the typed
' number in mintPassWord.
Namespace cls共通

    Public Class mFrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Private mtxtPassWord As New TextBox With {.Bounds = New Rectangle(110, 12, 120, 20), .PasswordChar = "*"c}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(244, 80)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Dim btnOK As New Button With {.Text = "OK", .Bounds = New Rectangle(154, 44, 76, 26)}
            AddHandler btnOK.Click, Sub()
                                        mintPassWord = CInt(Val(mtxtPassWord.Text))
                                        DialogResult = DialogResult.OK
                                    End Sub
            AcceptButton = btnOK
            Controls.AddRange(New Control() {New Label With {.Text = "パスワード:", .Bounds = New Rectangle(12, 14, 96, 20)}, mtxtPassWord, btnOK})
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            mintPassWord = 0
            mtxtPassWord.Text = ""
            ActiveControl = mtxtPassWord
        End Sub
    End Class

End Namespace
