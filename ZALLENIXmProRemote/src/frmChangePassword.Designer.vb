<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePassword
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangePassword))
        Me.lblNewPwRe = New Infragistics.Win.Misc.UltraLabel()
        Me.txtNewPwRe = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnAbbrechen = New Infragistics.Win.Misc.UltraButton()
        Me.btnOk = New Infragistics.Win.Misc.UltraButton()
        Me.lblNewPw = New Infragistics.Win.Misc.UltraLabel()
        Me.txtNewPw = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblOldPw = New Infragistics.Win.Misc.UltraLabel()
        Me.txtOldPw = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        CType(Me.txtNewPwRe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNewPw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOldPw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNewPwRe
        '
        resources.ApplyResources(Me.lblNewPwRe, "lblNewPwRe")
        Me.lblNewPwRe.Name = "lblNewPwRe"
        '
        'txtNewPwRe
        '
        resources.ApplyResources(Me.txtNewPwRe, "txtNewPwRe")
        Me.txtNewPwRe.MaxLength = 32
        Me.txtNewPwRe.Name = "txtNewPwRe"
        Me.txtNewPwRe.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnAbbrechen, "btnAbbrechen")
        Me.btnAbbrechen.Name = "btnAbbrechen"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'lblNewPw
        '
        resources.ApplyResources(Me.lblNewPw, "lblNewPw")
        Me.lblNewPw.Name = "lblNewPw"
        '
        'txtNewPw
        '
        resources.ApplyResources(Me.txtNewPw, "txtNewPw")
        Me.txtNewPw.MaxLength = 32
        Me.txtNewPw.Name = "txtNewPw"
        Me.txtNewPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'lblOldPw
        '
        resources.ApplyResources(Me.lblOldPw, "lblOldPw")
        Me.lblOldPw.Name = "lblOldPw"
        '
        'txtOldPw
        '
        resources.ApplyResources(Me.txtOldPw, "txtOldPw")
        Me.txtOldPw.MaxLength = 32
        Me.txtOldPw.Name = "txtOldPw"
        Me.txtOldPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'frmChangePassword
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnAbbrechen
        Me.Controls.Add(Me.txtNewPwRe)
        Me.Controls.Add(Me.txtNewPw)
        Me.Controls.Add(Me.txtOldPw)
        Me.Controls.Add(Me.lblOldPw)
        Me.Controls.Add(Me.lblNewPw)
        Me.Controls.Add(Me.lblNewPwRe)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangePassword"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        CType(Me.txtNewPwRe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNewPw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOldPw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNewPwRe As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtNewPwRe As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnAbbrechen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblNewPw As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtNewPw As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblOldPw As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtOldPw As Infragistics.Win.UltraWinEditors.UltraTextEditor
End Class
