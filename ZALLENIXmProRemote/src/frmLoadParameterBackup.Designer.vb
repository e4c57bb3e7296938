<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoadParameterBackup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoadParameterBackup))
        Me.btnClose = New Infragistics.Win.Misc.UltraButton()
        Me.dgParameterBackupState = New System.Windows.Forms.DataGridView()
        Me.Abort = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.HostName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HostIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestFolder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Message = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        CType(Me.dgParameterBackupState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Enabled = False
        Me.btnClose.Location = New System.Drawing.Point(791, 351)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Beenden"
        '
        'dgParameterBackupState
        '
        Me.dgParameterBackupState.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.dgParameterBackupState.AllowUserToAddRows = False
        Me.dgParameterBackupState.AllowUserToDeleteRows = False
        Me.dgParameterBackupState.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgParameterBackupState.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgParameterBackupState.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Abort, Me.HostName, Me.HostIP, Me.DestFolder, Me.Message})
        Me.dgParameterBackupState.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgParameterBackupState.GridColor = System.Drawing.Color.White
        Me.dgParameterBackupState.Location = New System.Drawing.Point(12, 12)
        Me.dgParameterBackupState.Name = "dgParameterBackupState"
        Me.dgParameterBackupState.ReadOnly = True
        Me.dgParameterBackupState.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgParameterBackupState.RowHeadersVisible = False
        Me.dgParameterBackupState.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgParameterBackupState.RowTemplate.ReadOnly = True
        Me.dgParameterBackupState.ShowCellErrors = False
        Me.dgParameterBackupState.ShowCellToolTips = False
        Me.dgParameterBackupState.ShowEditingIcon = False
        Me.dgParameterBackupState.ShowRowErrors = False
        Me.dgParameterBackupState.Size = New System.Drawing.Size(854, 325)
        Me.dgParameterBackupState.TabIndex = 2
        '
        'Abort
        '
        Me.Abort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Abort.FillWeight = 50.0!
        Me.Abort.HeaderText = "Abbruch"
        Me.Abort.Name = "Abort"
        Me.Abort.ReadOnly = True
        Me.Abort.Text = "Abbruch"
        '
        'HostName
        '
        Me.HostName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.HostName.HeaderText = "Controller"
        Me.HostName.MinimumWidth = 100
        Me.HostName.Name = "HostName"
        Me.HostName.ReadOnly = True
        Me.HostName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'HostIP
        '
        Me.HostIP.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.HostIP.HeaderText = "IP_Adresse"
        Me.HostIP.MinimumWidth = 100
        Me.HostIP.Name = "HostIP"
        Me.HostIP.ReadOnly = True
        Me.HostIP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DestFolder
        '
        Me.DestFolder.HeaderText = "DestFolder"
        Me.DestFolder.MinimumWidth = 250
        Me.DestFolder.Name = "DestFolder"
        Me.DestFolder.ReadOnly = True
        Me.DestFolder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestFolder.Width = 250
        '
        'Message
        '
        Me.Message.HeaderText = "Message"
        Me.Message.MinimumWidth = 300
        Me.Message.Name = "Message"
        Me.Message.ReadOnly = True
        Me.Message.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Message.Width = 300
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(699, 351)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Abbrechen"
        '
        'frmLoadParameterBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(878, 386)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.dgParameterBackupState)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoadParameterBackup"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.dgParameterBackupState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents dgParameterBackupState As DataGridView
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Abort As DataGridViewButtonColumn
    Friend WithEvents HostName As DataGridViewTextBoxColumn
    Friend WithEvents HostIP As DataGridViewTextBoxColumn
    Friend WithEvents DestFolder As DataGridViewTextBoxColumn
    Friend WithEvents Message As DataGridViewTextBoxColumn
End Class
