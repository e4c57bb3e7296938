' Asks the user to choose between three options and records which button was pressed in a private
' field instead of the form's own DialogResult. The caller shows the form and then reads
' getDialogResult.
Imports ZALLENIX.ZallenixLib
Public Class frmAcceptCopy
    Dim ZallenixTranslate_m As ZallenixTranslate
    Dim m_log As ZALLENIX.ZallenixLib.LogBuch
    Dim DialogResult_m As DialogResult = Windows.Forms.DialogResult.Abort

    Public Sub New(ByRef Logbuch As LogBuch, ByRef ZallenixTranslate As ZallenixTranslate)
        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.ZallenixTranslate_m = ZallenixTranslate
        InitializeComponent()
        Me.m_log = Logbuch
        ' Translation runs after InitializeComponent, so the form's controls already exist when
        ' their text is replaced.
        ZallenixTranslate.TranslateForm(Me)
    End Sub

    Private Sub frmAcceptCopy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reset on every load, so a reused instance closed without a button press reports Abort.
        Me.DialogResult_m = Windows.Forms.DialogResult.Abort
    End Sub


    Private Sub btnZuweisen_Click(sender As Object, e As EventArgs) Handles btnZuweisen.Click
        Me.DialogResult_m = Windows.Forms.DialogResult.Yes
    End Sub


    Private Sub btnBelassen_Click(sender As Object, e As EventArgs) Handles btnBelassen.Click
        Me.DialogResult_m = Windows.Forms.DialogResult.No
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult_m = Windows.Forms.DialogResult.Cancel
    End Sub

    Public ReadOnly Property getDialogResult As DialogResult
        Get
            Return Me.DialogResult_m
        End Get
    End Property
End Class
