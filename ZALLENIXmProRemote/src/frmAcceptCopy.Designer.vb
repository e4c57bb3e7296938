<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAcceptCopy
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
        Me.btnBelassen = New Infragistics.Win.Misc.UltraButton()
        Me.btnZuweisen = New Infragistics.Win.Misc.UltraButton()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.lblInfoText = New Infragistics.Win.Misc.UltraLabel()
        Me.cbUseForAllAssignment = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        CType(Me.cbUseForAllAssignment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnBelassen
        '
        Me.btnBelassen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance1.Image = My.Resources.Resources.DeleteInTable1
        Me.btnBelassen.Appearance = Appearance1
        Me.btnBelassen.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnBelassen.Location = New System.Drawing.Point(85, 162)
        Me.btnBelassen.Name = "btnBelassen"
        Me.btnBelassen.Size = New System.Drawing.Size(178, 31)
        Me.btnBelassen.TabIndex = 0
        Me.btnBelassen.Text = "BackupPlanNichtZuweisen"
        '
        'btnZuweisen
        '
        Me.btnZuweisen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance2.Image = My.Resources.Resources.Import_text
        Me.btnZuweisen.Appearance = Appearance2
        Me.btnZuweisen.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnZuweisen.Location = New System.Drawing.Point(85, 116)
        Me.btnZuweisen.Name = "btnZuweisen"
        Me.btnZuweisen.Size = New System.Drawing.Size(178, 31)
        Me.btnZuweisen.TabIndex = 1
        Me.btnZuweisen.Text = "BackupPlanZuweisen"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(85, 250)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(178, 31)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Abbrechen"
        '
        'lblInfoText
        '
        Me.lblInfoText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance3.TextHAlignAsString = "Center"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblInfoText.Appearance = Appearance3
        Me.lblInfoText.Location = New System.Drawing.Point(12, 12)
        Me.lblInfoText.Name = "lblInfoText"
        Me.lblInfoText.Size = New System.Drawing.Size(324, 98)
        Me.lblInfoText.TabIndex = 3
        '
        'cbUseForAllAssignment
        '
        Me.cbUseForAllAssignment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cbUseForAllAssignment.Location = New System.Drawing.Point(12, 210)
        Me.cbUseForAllAssignment.Name = "cbUseForAllAssignment"
        Me.cbUseForAllAssignment.Size = New System.Drawing.Size(324, 31)
        Me.cbUseForAllAssignment.TabIndex = 4
        Me.cbUseForAllAssignment.Text = "UseForAllAssignment"
        '
        'frmAcceptCopy
        '
        Me.AcceptButton = Me.btnZuweisen
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(348, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbUseForAllAssignment)
        Me.Controls.Add(Me.lblInfoText)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnZuweisen)
        Me.Controls.Add(Me.btnBelassen)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAcceptCopy"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Information"
        CType(Me.cbUseForAllAssignment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnBelassen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnZuweisen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblInfoText As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cbUseForAllAssignment As Infragistics.Win.UltraWinEditors.UltraCheckEditor
End Class
