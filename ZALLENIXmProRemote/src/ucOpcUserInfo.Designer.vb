<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucOpcUserInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucOpcUserInfo))
        Me.cbProzess = New System.Windows.Forms.CheckBox()
        Me.cbSystem = New System.Windows.Forms.CheckBox()
        Me.cbStatistik = New System.Windows.Forms.CheckBox()
        Me.cbVerwaltung = New System.Windows.Forms.CheckBox()
        Me.cbSystemtest = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cbProzess
        '
        Me.cbProzess.AccessibleDescription = Nothing
        Me.cbProzess.AccessibleName = Nothing
        resources.ApplyResources(Me.cbProzess, "cbProzess")
        Me.cbProzess.AutoCheck = False
        Me.cbProzess.BackgroundImage = Nothing
        Me.cbProzess.Font = Nothing
        Me.cbProzess.Name = "cbProzess"
        Me.cbProzess.UseVisualStyleBackColor = True
        '
        'cbSystem
        '
        Me.cbSystem.AccessibleDescription = Nothing
        Me.cbSystem.AccessibleName = Nothing
        resources.ApplyResources(Me.cbSystem, "cbSystem")
        Me.cbSystem.AutoCheck = False
        Me.cbSystem.BackgroundImage = Nothing
        Me.cbSystem.Font = Nothing
        Me.cbSystem.Name = "cbSystem"
        Me.cbSystem.UseVisualStyleBackColor = True
        '
        'cbStatistik
        '
        Me.cbStatistik.AccessibleDescription = Nothing
        Me.cbStatistik.AccessibleName = Nothing
        resources.ApplyResources(Me.cbStatistik, "cbStatistik")
        Me.cbStatistik.AutoCheck = False
        Me.cbStatistik.BackgroundImage = Nothing
        Me.cbStatistik.Font = Nothing
        Me.cbStatistik.Name = "cbStatistik"
        Me.cbStatistik.UseVisualStyleBackColor = True
        '
        'cbVerwaltung
        '
        Me.cbVerwaltung.AccessibleDescription = Nothing
        Me.cbVerwaltung.AccessibleName = Nothing
        resources.ApplyResources(Me.cbVerwaltung, "cbVerwaltung")
        Me.cbVerwaltung.AutoCheck = False
        Me.cbVerwaltung.BackgroundImage = Nothing
        Me.cbVerwaltung.Font = Nothing
        Me.cbVerwaltung.Name = "cbVerwaltung"
        Me.cbVerwaltung.UseVisualStyleBackColor = True
        '
        'cbSystemtest
        '
        Me.cbSystemtest.AccessibleDescription = Nothing
        Me.cbSystemtest.AccessibleName = Nothing
        resources.ApplyResources(Me.cbSystemtest, "cbSystemtest")
        Me.cbSystemtest.AutoCheck = False
        Me.cbSystemtest.BackgroundImage = Nothing
        Me.cbSystemtest.Font = Nothing
        Me.cbSystemtest.Name = "cbSystemtest"
        Me.cbSystemtest.UseVisualStyleBackColor = True
        '
        'ucOpcUserInfo
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.cbSystemtest)
        Me.Controls.Add(Me.cbVerwaltung)
        Me.Controls.Add(Me.cbStatistik)
        Me.Controls.Add(Me.cbSystem)
        Me.Controls.Add(Me.cbProzess)
        Me.Font = Nothing
        Me.Name = "ucOpcUserInfo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbProzess As System.Windows.Forms.CheckBox
    Friend WithEvents cbSystem As System.Windows.Forms.CheckBox
    Friend WithEvents cbStatistik As System.Windows.Forms.CheckBox
    Friend WithEvents cbVerwaltung As System.Windows.Forms.CheckBox
    Friend WithEvents cbSystemtest As System.Windows.Forms.CheckBox

End Class
