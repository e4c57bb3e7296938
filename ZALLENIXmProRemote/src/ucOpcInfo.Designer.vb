<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucOpcInfo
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
        Me.lblKey = New Infragistics.Win.Misc.UltraLabel()
        Me.TxtWert = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        CType(Me.TxtWert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblKey
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.lblKey.Appearance = Appearance1
        Me.lblKey.Location = New System.Drawing.Point(0, 0)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(153, 19)
        Me.lblKey.TabIndex = 0
        Me.lblKey.Text = "Key x"
        '
        'TxtWert
        '
        Me.TxtWert.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.TxtWert.Location = New System.Drawing.Point(158, 0)
        Me.TxtWert.Name = "TxtWert"
        Me.TxtWert.ReadOnly = True
        Me.TxtWert.Size = New System.Drawing.Size(124, 21)
        Me.TxtWert.TabIndex = 1
        Me.TxtWert.Text = "Wert"
        '
        'ucOpcInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TxtWert)
        Me.Controls.Add(Me.lblKey)
        Me.Name = "ucOpcInfo"
        Me.Size = New System.Drawing.Size(282, 21)
        CType(Me.TxtWert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblKey As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents TxtWert As Infragistics.Win.UltraWinEditors.UltraTextEditor
End Class
