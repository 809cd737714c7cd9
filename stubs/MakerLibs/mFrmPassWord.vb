' Stand-in for the maker's password dialog (cls共通.mFrmPassWord): one shared instance shown many
' times; the box is cleared and focused in Load on every opening.
Namespace cls共通

    Public Class mFrmPassWord
        Inherits Form

        ''' <summary>The number typed; 0 when blank, not a number, or closed without OK.</summary>
        Public mintPassWord As Integer
        Public ReadOnly txtPassWord As New TextBox With {.Name = "txtPassWord", .PasswordChar = "*"c}
        Public ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "OK"}

        Public Sub New()
            Text = "パスワード入力"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(260, 90)
            Controls.Add(New Label With {.Text = "パスワード", .AutoSize = False, .Bounds = New Rectangle(12, 15, 85, 20)})
            txtPassWord.Bounds = New Rectangle(100, 12, 145, 20)
            btnOK.Bounds = New Rectangle(165, 50, 80, 26)
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
            AcceptButton = btnOK
            AddHandler btnOK.Click, AddressOf btnOK_Click
        End Sub

        Private Sub mFrmPassWord_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            mintPassWord = 0
            txtPassWord.Text = ""
            ActiveControl = txtPassWord
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            If Not Integer.TryParse(Trim(txtPassWord.Text), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, mintPassWord) Then
                mintPassWord = 0
            End If
            DialogResult = DialogResult.OK
            If Not Modal Then Close()
        End Sub

    End Class

End Namespace
