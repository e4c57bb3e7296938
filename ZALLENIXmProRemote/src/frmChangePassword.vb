''' <summary>
''' Checks the current password and a new one typed twice, and accepts only when both checks pass.
''' On success the dialog result becomes OK; on failure a translated message is shown and the form
''' stays open. The load handler uses the translator without a Nothing check, so the constructor
''' must receive a real instance.
''' </summary>
Public Class frmChangePassword

    Private ZallenixTranslate_m As ZallenixTranslate

#Region " Sub New "

    Public Sub New(ByRef ZallenixTranslate As ZallenixTranslate)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ZallenixTranslate_m = ZallenixTranslate
    End Sub

#End Region

#Region " Form Events "

    Private Sub frmChangePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sprache übersetzen
        ZallenixTranslate_m.TranslateForm(Me)
    End Sub

#End Region

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Passwort entschlüsseln - - - - - - - - - - - - - - - - - - - - - - - -
        Dim CptPassword As New CptPassword
        ' The typed old password must exactly match the stored setting after it is decoded with
        ' the key held by frmMain.
        If Me.txtOldPw.Text = CptPassword.DecodeString(My.Settings.UserPasswort, frmMain.PasswortCode) Then
            ' Neues Passwort prüfen - - - - - - - - - - - - - - - - - - - - - - -
            If Me.txtNewPw.Text = Me.txtNewPwRe.Text Then
                ' Passwort bestätigen - - - - - - - - - - - - - - - - - - - - - - -
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox(ZallenixTranslate_m.TranslateText("PasswordConfirm", ""), MsgBoxStyle.Information)
            End If
        Else
            MsgBox(ZallenixTranslate_m.TranslateText("PasswordAccessDenied", ""), MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Cancel empties all three boxes before closing, so no typed password remains in the controls
    ''' and the dialog result is left unset.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Me.txtOldPw.Text = String.Empty
        Me.txtNewPw.Text = String.Empty
        Me.txtNewPwRe.Text = String.Empty

        Me.Close()
    End Sub
End Class
