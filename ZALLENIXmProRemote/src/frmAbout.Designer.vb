<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.LabelProductName = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelVersion = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelCopyright = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelCompanyName = New Infragistics.Win.Misc.UltraLabel()
        Me.AssemblyDescription = New Infragistics.Win.Misc.UltraLabel()
        Me.OKButton = New Infragistics.Win.Misc.UltraButton()
        Me.labelAssemblyConfiguration = New Infragistics.Win.Misc.UltraLabel()
        Me.SuspendLayout()
        '
        'LabelProductName
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.ForeColor = System.Drawing.Color.White
        Me.LabelProductName.Appearance = Appearance1
        Me.LabelProductName.Location = New System.Drawing.Point(12, 166)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(474, 21)
        Me.LabelProductName.TabIndex = 4
        Me.LabelProductName.Text = "LabelProductName"
        '
        'LabelVersion
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.ForeColor = System.Drawing.Color.White
        Me.LabelVersion.Appearance = Appearance2
        Me.LabelVersion.Location = New System.Drawing.Point(12, 190)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(474, 21)
        Me.LabelVersion.TabIndex = 5
        Me.LabelVersion.Text = "LabelVersion"
        '
        'LabelCopyright
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.ForeColor = System.Drawing.Color.White
        Me.LabelCopyright.Appearance = Appearance3
        Me.LabelCopyright.Location = New System.Drawing.Point(12, 247)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(392, 21)
        Me.LabelCopyright.TabIndex = 6
        Me.LabelCopyright.Text = "LabelCopyright"
        '
        'LabelCompanyName
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.ForeColor = System.Drawing.Color.White
        Me.LabelCompanyName.Appearance = Appearance4
        Me.LabelCompanyName.Location = New System.Drawing.Point(12, 273)
        Me.LabelCompanyName.Name = "LabelCompanyName"
        Me.LabelCompanyName.Size = New System.Drawing.Size(392, 21)
        Me.LabelCompanyName.TabIndex = 7
        Me.LabelCompanyName.Text = "LabelCompanyName"
        '
        'AssemblyDescription
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.FontData.BoldAsString = "True"
        Appearance5.FontData.SizeInPoints = 12.0!
        Appearance5.ForeColor = System.Drawing.Color.White
        Appearance5.TextVAlignAsString = "Bottom"
        Me.AssemblyDescription.Appearance = Appearance5
        Me.AssemblyDescription.Location = New System.Drawing.Point(12, 105)
        Me.AssemblyDescription.Name = "AssemblyDescription"
        Me.AssemblyDescription.Size = New System.Drawing.Size(474, 51)
        Me.AssemblyDescription.TabIndex = 8
        Me.AssemblyDescription.Text = "AssemblyDescription"
        '
        'OKButton
        '
        Me.OKButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVista
        Me.OKButton.Location = New System.Drawing.Point(381, 268)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(105, 21)
        Me.OKButton.TabIndex = 9
        Me.OKButton.Text = "&Ok"
        '
        'labelAssemblyConfiguration
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.ForeColor = System.Drawing.Color.White
        Me.labelAssemblyConfiguration.Appearance = Appearance6
        Me.labelAssemblyConfiguration.Location = New System.Drawing.Point(12, 212)
        Me.labelAssemblyConfiguration.Name = "labelAssemblyConfiguration"
        Me.labelAssemblyConfiguration.Size = New System.Drawing.Size(474, 30)
        Me.labelAssemblyConfiguration.TabIndex = 10
        Me.labelAssemblyConfiguration.Text = "labelAssemblyConfiguration"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(498, 303)
        Me.Controls.Add(Me.labelAssemblyConfiguration)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.AssemblyDescription)
        Me.Controls.Add(Me.LabelCompanyName)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelProductName)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents LabelProductName As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents LabelVersion As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents LabelCopyright As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents LabelCompanyName As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents AssemblyDescription As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents OKButton As Infragistics.Win.Misc.UltraButton
	Friend WithEvents labelAssemblyConfiguration As Infragistics.Win.Misc.UltraLabel

End Class
