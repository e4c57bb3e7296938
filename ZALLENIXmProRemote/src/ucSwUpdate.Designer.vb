<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSwUpdate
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSwUpdate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnStop = New Infragistics.Win.Misc.UltraButton()
        Me.progBarUpdate = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Update: "
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(176, 6)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.ReadOnly = True
        Me.txtHost.Size = New System.Drawing.Size(132, 20)
        Me.txtHost.TabIndex = 2
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(55, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(115, 20)
        Me.txtName.TabIndex = 2
        '
        'btnStop
        '
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        Me.btnStop.Appearance = Appearance1
        Me.btnStop.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005Button
        Me.btnStop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnStop.Location = New System.Drawing.Point(510, 0)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(128, 33)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Update Stoppen"
        '
        'progBarUpdate
        '
        Me.progBarUpdate.Location = New System.Drawing.Point(314, 6)
        Me.progBarUpdate.Name = "progBarUpdate"
        Me.progBarUpdate.Size = New System.Drawing.Size(190, 23)
        Me.progBarUpdate.Step = 1
        Me.progBarUpdate.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Marquee
        Me.progBarUpdate.TabIndex = 4
        '
        'ucSwUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.progBarUpdate)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.txtHost)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ucSwUpdate"
        Me.Size = New System.Drawing.Size(646, 33)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnStop As Infragistics.Win.Misc.UltraButton
    Friend WithEvents progBarUpdate As Infragistics.Win.UltraWinProgressBar.UltraProgressBar

End Class
