<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddStation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddStation))
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.btnOk = New Infragistics.Win.Misc.UltraButton()
        Me.btnAbbrechen = New Infragistics.Win.Misc.UltraButton()
        Me.txtName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblBenennung = New Infragistics.Win.Misc.UltraLabel()
        Me.txtHost = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtOfflineExe = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtDefaultFolder = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel()
        Me.NoticeMessage = New Infragistics.Win.Misc.UltraLabel()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOfflineExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDefaultFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnAbbrechen, "btnAbbrechen")
        Me.btnAbbrechen.Name = "btnAbbrechen"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.MaxLength = 64
        Me.txtName.Name = "txtName"
        '
        'lblBenennung
        '
        resources.ApplyResources(Appearance5, "Appearance5")
        Me.lblBenennung.Appearance = Appearance5
        resources.ApplyResources(Me.lblBenennung, "lblBenennung")
        Me.lblBenennung.Name = "lblBenennung"
        '
        'txtHost
        '
        resources.ApplyResources(Me.txtHost, "txtHost")
        Me.txtHost.MaxLength = 64
        Me.txtHost.Name = "txtHost"
        '
        'txtOfflineExe
        '
        resources.ApplyResources(Me.txtOfflineExe, "txtOfflineExe")
        Me.txtOfflineExe.Name = "txtOfflineExe"
        '
        'txtDefaultFolder
        '
        resources.ApplyResources(Me.txtDefaultFolder, "txtDefaultFolder")
        Me.txtDefaultFolder.Name = "txtDefaultFolder"
        '
        'UltraLabel2
        '
        resources.ApplyResources(Appearance6, "Appearance6")
        Me.UltraLabel2.Appearance = Appearance6
        resources.ApplyResources(Me.UltraLabel2, "UltraLabel2")
        Me.UltraLabel2.Name = "UltraLabel2"
        '
        'UltraLabel3
        '
        resources.ApplyResources(Appearance7, "Appearance7")
        Me.UltraLabel3.Appearance = Appearance7
        resources.ApplyResources(Me.UltraLabel3, "UltraLabel3")
        Me.UltraLabel3.Name = "UltraLabel3"
        '
        'UltraLabel4
        '
        resources.ApplyResources(Appearance8, "Appearance8")
        Me.UltraLabel4.Appearance = Appearance8
        resources.ApplyResources(Me.UltraLabel4, "UltraLabel4")
        Me.UltraLabel4.Name = "UltraLabel4"
        '
        'NoticeMessage
        '
        resources.ApplyResources(Me.NoticeMessage, "NoticeMessage")
        Me.NoticeMessage.Name = "NoticeMessage"
        '
        'frmAddStation
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnAbbrechen
        Me.Controls.Add(Me.NoticeMessage)
        Me.Controls.Add(Me.UltraLabel4)
        Me.Controls.Add(Me.UltraLabel3)
        Me.Controls.Add(Me.UltraLabel2)
        Me.Controls.Add(Me.txtDefaultFolder)
        Me.Controls.Add(Me.txtOfflineExe)
        Me.Controls.Add(Me.txtHost)
        Me.Controls.Add(Me.lblBenennung)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmAddStation"
        Me.ShowInTaskbar = False
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOfflineExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDefaultFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAbbrechen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblBenennung As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtHost As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtOfflineExe As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtDefaultFolder As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents NoticeMessage As Infragistics.Win.Misc.UltraLabel
End Class
