<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBackupPlan
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DateTimeIncrement1 As Infragistics.Shared.DateTimeIncrement = New Infragistics.Shared.DateTimeIncrement()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.gbOrdnerbenennung = New Infragistics.Win.Misc.UltraGroupBox()
        Me.lblBackupFolderStyleService = New Infragistics.Win.Misc.UltraLabel()
        Me.cbControllerNameService = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.lblBeispiel = New Infragistics.Win.Misc.UltraLabel()
        Me.cbIpAddressService = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbDateService = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.cbTimeService = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.dtBackupStartValue = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.nudPeriode = New System.Windows.Forms.NumericUpDown()
        Me.lblStartdatum = New Infragistics.Win.Misc.UltraLabel()
        Me.txtBackupZielpfad = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblPeriode = New Infragistics.Win.Misc.UltraLabel()
        Me.lblPfad = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel12 = New Infragistics.Win.Misc.UltraLabel()
        Me.btnBackupZielpfadauswahl = New Infragistics.Win.Misc.UltraButton()
        Me.btnPlanName = New Infragistics.Win.Misc.UltraButton()
        Me.lblLastState = New Infragistics.Win.Misc.UltraLabel()
        Me.btnTest = New Infragistics.Win.Misc.UltraButton()
        CType(Me.gbOrdnerbenennung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOrdnerbenennung.SuspendLayout()
        CType(Me.cbControllerNameService, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbIpAddressService, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDateService, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTimeService, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtBackupStartValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPeriode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBackupZielpfad, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbOrdnerbenennung
        '
        Me.gbOrdnerbenennung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOrdnerbenennung.Controls.Add(Me.lblBackupFolderStyleService)
        Me.gbOrdnerbenennung.Controls.Add(Me.cbControllerNameService)
        Me.gbOrdnerbenennung.Controls.Add(Me.lblBeispiel)
        Me.gbOrdnerbenennung.Controls.Add(Me.cbIpAddressService)
        Me.gbOrdnerbenennung.Controls.Add(Me.cbDateService)
        Me.gbOrdnerbenennung.Controls.Add(Me.cbTimeService)
        Me.gbOrdnerbenennung.Location = New System.Drawing.Point(2, 198)
        Me.gbOrdnerbenennung.Name = "gbOrdnerbenennung"
        Me.gbOrdnerbenennung.Size = New System.Drawing.Size(428, 109)
        Me.gbOrdnerbenennung.TabIndex = 96
        Me.gbOrdnerbenennung.Text = "Ordnerbenennung"
        '
        'lblBackupFolderStyleService
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.lblBackupFolderStyleService.Appearance = Appearance1
        Me.lblBackupFolderStyleService.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBackupFolderStyleService.Location = New System.Drawing.Point(85, 85)
        Me.lblBackupFolderStyleService.Name = "lblBackupFolderStyleService"
        Me.lblBackupFolderStyleService.Size = New System.Drawing.Size(337, 20)
        Me.lblBackupFolderStyleService.TabIndex = 84
        '
        'cbControllerNameService
        '
        Me.cbControllerNameService.BackColor = System.Drawing.Color.Transparent
        Me.cbControllerNameService.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbControllerNameService.ButtonStyle = CType(17, Infragistics.Win.UIElementButtonStyle)
        Me.cbControllerNameService.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbControllerNameService.Location = New System.Drawing.Point(6, 33)
        Me.cbControllerNameService.Name = "cbControllerNameService"
        Me.cbControllerNameService.Size = New System.Drawing.Size(172, 18)
        Me.cbControllerNameService.TabIndex = 78
        Me.cbControllerNameService.Text = "Controller_Benennung"
        '
        'lblBeispiel
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.lblBeispiel.Appearance = Appearance2
        Me.lblBeispiel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBeispiel.Location = New System.Drawing.Point(6, 85)
        Me.lblBeispiel.Name = "lblBeispiel"
        Me.lblBeispiel.Size = New System.Drawing.Size(89, 20)
        Me.lblBeispiel.TabIndex = 83
        Me.lblBeispiel.Text = "Beispiel_DP"
        '
        'cbIpAddressService
        '
        Me.cbIpAddressService.BackColor = System.Drawing.Color.Transparent
        Me.cbIpAddressService.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbIpAddressService.ButtonStyle = CType(17, Infragistics.Win.UIElementButtonStyle)
        Me.cbIpAddressService.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbIpAddressService.Location = New System.Drawing.Point(6, 57)
        Me.cbIpAddressService.Name = "cbIpAddressService"
        Me.cbIpAddressService.Size = New System.Drawing.Size(172, 18)
        Me.cbIpAddressService.TabIndex = 79
        Me.cbIpAddressService.Text = "IP_Adresse"
        '
        'cbDateService
        '
        Me.cbDateService.BackColor = System.Drawing.Color.Transparent
        Me.cbDateService.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbDateService.ButtonStyle = CType(17, Infragistics.Win.UIElementButtonStyle)
        Me.cbDateService.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbDateService.Location = New System.Drawing.Point(184, 33)
        Me.cbDateService.Name = "cbDateService"
        Me.cbDateService.Size = New System.Drawing.Size(172, 18)
        Me.cbDateService.TabIndex = 80
        Me.cbDateService.Text = "Datum"
        '
        'cbTimeService
        '
        Me.cbTimeService.BackColor = System.Drawing.Color.Transparent
        Me.cbTimeService.BackColorInternal = System.Drawing.Color.Transparent
        Me.cbTimeService.ButtonStyle = CType(17, Infragistics.Win.UIElementButtonStyle)
        Me.cbTimeService.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cbTimeService.Location = New System.Drawing.Point(184, 57)
        Me.cbTimeService.Name = "cbTimeService"
        Me.cbTimeService.Size = New System.Drawing.Size(172, 18)
        Me.cbTimeService.TabIndex = 81
        Me.cbTimeService.Text = "Uhrzeit"
        '
        'dtBackupStartValue
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dtBackupStartValue.ButtonAppearance = Appearance3
        Me.dtBackupStartValue.DateTime = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtBackupStartValue.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter
        Me.dtBackupStartValue.DropDownCalendarAlignment = Infragistics.Win.DropDownListAlignment.Left
        Me.dtBackupStartValue.Location = New System.Drawing.Point(117, 57)
        Me.dtBackupStartValue.MaskInput = "{time}"
        Me.dtBackupStartValue.Name = "dtBackupStartValue"
        Me.dtBackupStartValue.Nullable = False
        Me.dtBackupStartValue.Size = New System.Drawing.Size(190, 21)
        Me.dtBackupStartValue.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always
        DateTimeIncrement1.Minutes = 10
        Me.dtBackupStartValue.SpinIncrement = DateTimeIncrement1
        Me.dtBackupStartValue.SpinWrap = True
        Me.dtBackupStartValue.TabIndex = 95
        Me.dtBackupStartValue.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'nudPeriode
        '
        Me.nudPeriode.Location = New System.Drawing.Point(117, 21)
        Me.nudPeriode.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudPeriode.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPeriode.Name = "nudPeriode"
        Me.nudPeriode.Size = New System.Drawing.Size(46, 20)
        Me.nudPeriode.TabIndex = 92
        Me.nudPeriode.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblStartdatum
        '
        Me.lblStartdatum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStartdatum.Location = New System.Drawing.Point(2, 61)
        Me.lblStartdatum.Name = "lblStartdatum"
        Me.lblStartdatum.Size = New System.Drawing.Size(108, 17)
        Me.lblStartdatum.TabIndex = 90
        Me.lblStartdatum.Text = "Startzeit_DP"
        '
        'txtBackupZielpfad
        '
        Me.txtBackupZielpfad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBackupZielpfad.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005
        Me.txtBackupZielpfad.Location = New System.Drawing.Point(117, 98)
        Me.txtBackupZielpfad.Name = "txtBackupZielpfad"
        Me.txtBackupZielpfad.Size = New System.Drawing.Size(275, 21)
        Me.txtBackupZielpfad.TabIndex = 94
        '
        'lblPeriode
        '
        Me.lblPeriode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPeriode.Location = New System.Drawing.Point(2, 22)
        Me.lblPeriode.Name = "lblPeriode"
        Me.lblPeriode.Size = New System.Drawing.Size(108, 18)
        Me.lblPeriode.TabIndex = 89
        Me.lblPeriode.Text = "BackupIntervall_DP"
        '
        'lblPfad
        '
        Me.lblPfad.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPfad.Location = New System.Drawing.Point(2, 102)
        Me.lblPfad.Name = "lblPfad"
        Me.lblPfad.Size = New System.Drawing.Size(108, 13)
        Me.lblPfad.TabIndex = 91
        Me.lblPfad.Text = "Pfad_DP"
        '
        'UltraLabel12
        '
        Me.UltraLabel12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UltraLabel12.Location = New System.Drawing.Point(174, 22)
        Me.UltraLabel12.Name = "UltraLabel12"
        Me.UltraLabel12.Size = New System.Drawing.Size(63, 18)
        Me.UltraLabel12.TabIndex = 93
        Me.UltraLabel12.Text = "Tage"
        '
        'btnBackupZielpfadauswahl
        '
        Me.btnBackupZielpfadauswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance4.Image = My.Resources.Resources.Explorer
        Me.btnBackupZielpfadauswahl.Appearance = Appearance4
        Me.btnBackupZielpfadauswahl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBackupZielpfadauswahl.Location = New System.Drawing.Point(399, 96)
        Me.btnBackupZielpfadauswahl.Name = "btnBackupZielpfadauswahl"
        Me.btnBackupZielpfadauswahl.Size = New System.Drawing.Size(31, 26)
        Me.btnBackupZielpfadauswahl.TabIndex = 97
        '
        'btnPlanName
        '
        Me.btnPlanName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPlanName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPlanName.Location = New System.Drawing.Point(234, 18)
        Me.btnPlanName.Name = "btnPlanName"
        Me.btnPlanName.Size = New System.Drawing.Size(196, 33)
        Me.btnPlanName.TabIndex = 98
        Me.btnPlanName.Text = "RenamePlan"
        '
        'lblLastState
        '
        Me.lblLastState.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLastState.Location = New System.Drawing.Point(2, 118)
        Me.lblLastState.Name = "lblLastState"
        Me.lblLastState.Size = New System.Drawing.Size(428, 42)
        Me.lblLastState.TabIndex = 99
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance5.Image = My.Resources.Resources.imageres_174_256x256_32
        Me.btnTest.Appearance = Appearance5
        Me.btnTest.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTest.Location = New System.Drawing.Point(234, 157)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(196, 35)
        Me.btnTest.TabIndex = 101
        Me.btnTest.Text = "StartTestBackup"
        '
        'ucBackupPlan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnBackupZielpfadauswahl)
        Me.Controls.Add(Me.txtBackupZielpfad)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.lblLastState)
        Me.Controls.Add(Me.btnPlanName)
        Me.Controls.Add(Me.gbOrdnerbenennung)
        Me.Controls.Add(Me.nudPeriode)
        Me.Controls.Add(Me.lblStartdatum)
        Me.Controls.Add(Me.lblPeriode)
        Me.Controls.Add(Me.lblPfad)
        Me.Controls.Add(Me.UltraLabel12)
        Me.Controls.Add(Me.dtBackupStartValue)
        Me.Name = "ucBackupPlan"
        Me.Size = New System.Drawing.Size(438, 338)
        CType(Me.gbOrdnerbenennung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOrdnerbenennung.ResumeLayout(False)
        CType(Me.cbControllerNameService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbIpAddressService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDateService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTimeService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtBackupStartValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPeriode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBackupZielpfad, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbOrdnerbenennung As Infragistics.Win.Misc.UltraGroupBox
    Private WithEvents lblBackupFolderStyleService As Infragistics.Win.Misc.UltraLabel
    Private WithEvents cbControllerNameService As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents lblBeispiel As Infragistics.Win.Misc.UltraLabel
    Private WithEvents cbIpAddressService As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbDateService As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Private WithEvents cbTimeService As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents dtBackupStartValue As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents nudPeriode As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartdatum As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblPeriode As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblPfad As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel12 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents btnBackupZielpfadauswahl As Infragistics.Win.Misc.UltraButton
    Public WithEvents txtBackupZielpfad As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnPlanName As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblLastState As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents btnTest As Infragistics.Win.Misc.UltraButton

End Class
