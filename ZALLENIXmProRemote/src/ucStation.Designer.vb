<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStation
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucStation))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.txtBezeichnung = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtIP = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnStop = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtBezeichnung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        resources.ApplyResources(Me.txtBezeichnung, "txtBezeichnung")
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.ReadOnly = True
        '
        'txtIP
        '
        Me.txtIP.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        resources.ApplyResources(Me.txtIP, "txtIP")
        Me.txtIP.Name = "txtIP"
        Me.txtIP.ReadOnly = True
        '
        'btnStop
        '
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        resources.ApplyResources(Appearance1.FontData, "Appearance1.FontData")
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ForceApplyResources = "FontData|"
        Me.btnStop.Appearance = Appearance1
        Me.btnStop.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005Button
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.Name = "btnStop"
        '
        'ucStation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.txtBezeichnung)
        Me.Name = "ucStation"
        CType(Me.txtBezeichnung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBezeichnung As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtIP As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnStop As Infragistics.Win.Misc.UltraButton

End Class
