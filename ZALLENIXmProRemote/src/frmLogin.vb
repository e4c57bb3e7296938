''' <summary>
''' Password prompt before the settings and the software update. OK and Cancel close it with their
''' DialogResult; callers show it again on the same instance after a wrong password, with txtInfo
''' telling why.
''' </summary>
Public Class frmLogin

    Private ZallenixTranslate_m As ZallenixTranslate

    Public Sub New(ByRef ZallenixTranslate As ZallenixTranslate)
        InitializeComponent()
        ZallenixTranslate_m = ZallenixTranslate
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ZallenixTranslate_m.TranslateForm(Me)
    End Sub

    Private Sub frmLogin_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        PasswordTextBox.SelectAll()
        PasswordTextBox.Focus()
    End Sub

End Class
