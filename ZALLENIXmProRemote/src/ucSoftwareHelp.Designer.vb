<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSoftwareHelp
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSoftwareHelp))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DokuBar = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.labelAssemblyConfiguration = New Infragistics.Win.Misc.UltraLabel()
        Me.AssemblyDescription = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelCopyright = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelVersion = New Infragistics.Win.Misc.UltraLabel()
        Me.LabelProductName = New Infragistics.Win.Misc.UltraLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DokuBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DokuBar)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.labelAssemblyConfiguration)
        Me.SplitContainer1.Panel2.Controls.Add(Me.AssemblyDescription)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabelCopyright)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabelVersion)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabelProductName)
        Me.SplitContainer1.Size = New System.Drawing.Size(815, 625)
        Me.SplitContainer1.SplitterDistance = 384
        Me.SplitContainer1.TabIndex = 0
        '
        'DokuBar
        '
        Me.DokuBar.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Key = "Dokumentation"
        UltraExplorerBarGroup1.Text = "Dokumentation"
        Me.DokuBar.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1})
        Me.DokuBar.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.Office2010Ribbon
        Me.DokuBar.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.Office2010
        Me.DokuBar.Location = New System.Drawing.Point(0, 0)
        Me.DokuBar.Name = "DokuBar"
        Me.DokuBar.Size = New System.Drawing.Size(384, 625)
        Me.DokuBar.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.Office2010
        Me.DokuBar.TabIndex = 0
        Me.DokuBar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(436, 157)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'labelAssemblyConfiguration
        '
        Me.labelAssemblyConfiguration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.ForeColor = System.Drawing.Color.Black
        Me.labelAssemblyConfiguration.Appearance = Appearance1
        Me.labelAssemblyConfiguration.Location = New System.Drawing.Point(2, 274)
        Me.labelAssemblyConfiguration.Name = "labelAssemblyConfiguration"
        Me.labelAssemblyConfiguration.Size = New System.Drawing.Size(422, 52)
        Me.labelAssemblyConfiguration.TabIndex = 16
        '
        'AssemblyDescription
        '
        Me.AssemblyDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.FontData.SizeInPoints = 12.0!
        Appearance2.ForeColor = System.Drawing.Color.Black
        Appearance2.TextVAlignAsString = "Bottom"
        Me.AssemblyDescription.Appearance = Appearance2
        Me.AssemblyDescription.Location = New System.Drawing.Point(3, 167)
        Me.AssemblyDescription.Name = "AssemblyDescription"
        Me.AssemblyDescription.Size = New System.Drawing.Size(421, 51)
        Me.AssemblyDescription.TabIndex = 15
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.ForeColor = System.Drawing.Color.Black
        Me.LabelCopyright.Appearance = Appearance3
        Me.LabelCopyright.Location = New System.Drawing.Point(2, 332)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(419, 40)
        Me.LabelCopyright.TabIndex = 13
        '
        'LabelVersion
        '
        Me.LabelVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.ForeColor = System.Drawing.Color.Black
        Me.LabelVersion.Appearance = Appearance4
        Me.LabelVersion.Location = New System.Drawing.Point(3, 252)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(421, 21)
        Me.LabelVersion.TabIndex = 12
        '
        'LabelProductName
        '
        Me.LabelProductName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.ForeColor = System.Drawing.Color.Black
        Me.LabelProductName.Appearance = Appearance5
        Me.LabelProductName.Location = New System.Drawing.Point(3, 228)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(421, 21)
        Me.LabelProductName.TabIndex = 11
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(2, 378)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(179, 23)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Open Source Licenses..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ucSoftwareHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ucSoftwareHelp"
        Me.Size = New System.Drawing.Size(815, 625)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DokuBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents labelAssemblyConfiguration As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents AssemblyDescription As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents LabelCopyright As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents LabelVersion As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents LabelProductName As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents DokuBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
