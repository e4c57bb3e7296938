''' <summary>
''' Dialog whose only logic is translating its own controls on load, using the translator given to
''' the constructor; both OK and cancel simply close it without setting a dialog result.
''' </summary>
Public Class frmAddLinie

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

    ''' <summary>
    ''' A translator of Nothing is tolerated, and the form then keeps its designer texts.
    ''' </summary>
    Private Sub frmAddLinie_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sprache übersetzen
        If Not IsNothing(ZallenixTranslate_m) Then ZallenixTranslate_m.TranslateForm(Me)
    End Sub

#End Region

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Me.Close()
    End Sub
End Class
