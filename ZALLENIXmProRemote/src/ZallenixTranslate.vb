' Translates the visible texts of a WinForms screen, including Infragistics controls, toolbars and
' ribbons, by looking them up in a string resource for the current culture. The constructor stores
' the log object and base name and then calls ChangeLanguage, which sets the shared fields ci_m
' and ResMgr_m that every later lookup uses. ChangeLanguage accepts a culture only if its resource
' version key is a prefix of the given program version; otherwise it falls back to en-US.
' TranslateForm walks the control tree recursively, and TranslateGridView handles its grid
' columns. TranslateUltraWinToolbarManager sets tool and ribbon captions from their keys. All of
' them go through TranslateText, which returns the key itself when no translation exists.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinSchedule
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree

Public Class ZallenixTranslate
  ''' <summary>
  ''' The constructor replaces this initial manager through ChangeLanguage with one built on
  ''' baseName_m, so the name given here is not what lookups use once an instance is built.
  ''' </summary>
  Private ResMgr_m As New Resources.ResourceManager("ZALLENIX.mProRemote.Strings", Reflection.Assembly.GetExecutingAssembly)
  ''' <summary>
  ''' Culture for every GetString call; it is set only in ChangeLanguage.
  ''' </summary>
  Private ci_m As Globalization.CultureInfo
  Private baseName_m As String
  Private ZallenixLogbuch_m As New ZALLENIX.ZallenixLib.LogBuch

  Public ReadOnly Property GetCultureInfo() As Globalization.CultureInfo
    Get
      Return ci_m
    End Get
  End Property

  Public ReadOnly Property GetResourceManager() As Resources.ResourceManager
    Get
      Return ResMgr_m
    End Get
  End Property

  ''' <summary>
  ''' ChangeLanguage's error text is discarded here, so a fallback to en-US during construction goes
  ''' unreported.
  ''' </summary>
  Public Sub New(ByRef Logbuch As ZALLENIX.ZallenixLib.LogBuch, ByVal baseName As String, ByVal CultureInfo As String, ByVal Version As String)
    ZallenixLogbuch_m = Logbuch
    baseName_m = baseName
    Call ChangeLanguage(CultureInfo, Version)
  End Sub

  ''' <summary>
  ''' The text itself is the resource key, so an untranslated key shows up as-is, e.g. a key
  ''' "Speichern" with no entry returns "Speichern". An empty key returns an empty string without a
  ''' lookup.
  ''' </summary>
  Public Function TranslateText(ByVal TextKey As String, Optional ByVal ElementName As String = "") As String
    Dim TranslatedText As String = String.Empty
    If TextKey <> String.Empty Then
      'Translated Text
      TranslatedText = ResMgr_m.GetString(TextKey, ci_m)
      'Überprüfen ob Übersetzung in der Resourcedatei vorhanden ist
      If TranslatedText = String.Empty Then
        TranslatedText = TextKey
      End If
    End If
    TranslateText = TranslatedText
  End Function

  ''' <summary>
  ''' Each control's current Text is used as the lookup key, so the form must still hold its key
  ''' texts; after one pass, Text holds translated strings, which later lookups treat as keys.
  ''' </summary>
  Public Function TranslateForm(ByRef MainControls As Control) As Boolean
    Dim TranslateFormOk As Boolean = True

    'Translate the MainControl
    MainControls.Text = TranslateText(MainControls.Text, MainControls.Name)

    ' Containers are recursed into before the type checks below, so children of skipped control
    ' types are still translated.
    For Each tmpControl As Control In MainControls.Controls
      'Check if there are other items on the main controls
      If tmpControl.Controls.Count > 0 Then
        TranslateForm(tmpControl)
      End If
      ' Exact type comparison: subclasses such as MenuStrip or StatusStrip do not match and fall
      ' through to the generic branches.
      If tmpControl.GetType.Equals(GetType(System.Windows.Forms.ToolStrip)) Then
        ' Only top-level items are visited; items inside drop-downs are not.
        For Each item As System.Windows.Forms.ToolStripItem In CType(tmpControl, System.Windows.Forms.ToolStrip).Items
          item.Text = TranslateText(item.Text, item.Name)
        Next
      Else
        ' These editors are skipped so that the values they hold are not overwritten by a lookup.
        If tmpControl.Name = "lbEvents" Then Continue For
        If tmpControl.GetType.Equals(GetType(Infragistics.Win.UltraWinEditors.UltraTextEditor)) Then Continue For
        If tmpControl.GetType.Equals(GetType(Infragistics.Win.UltraWinEditors.UltraComboEditor)) Then Continue For
        If tmpControl.GetType.Equals(GetType(Infragistics.Win.UltraWinSchedule.UltraCalendarCombo)) Then Continue For

        'Translate Main Controls
        If tmpControl.GetType.Equals(GetType(Infragistics.Win.UltraWinTabControl.UltraTabControl)) Then
          ' The tab Key is passed only as the element name; the tab Text is the lookup key.
          Dim tc As UltraTabControl = tmpControl
          'Translate Main Controls Header Text
          If tmpControl.Text <> String.Empty Then tmpControl.Text = TranslateText(tmpControl.Text, tmpControl.Name)
          'Translate Tabs
          For Each tab As UltraTab In tc.Tabs
            tab.Text = TranslateText(tab.Text, tab.Key)
          Next
        ElseIf tmpControl.GetType.Equals(GetType(Infragistics.Win.Misc.UltraLabel)) Then
          tmpControl.Text = TranslateText(tmpControl.Text, tmpControl.Name)
        Else
          If tmpControl.GetType.Equals(GetType(System.Windows.Forms.TextBox)) Then Continue For
          If tmpControl.GetType.Equals(GetType(System.Windows.Forms.DataGridView)) Then
            Dim dg As System.Windows.Forms.DataGridView = tmpControl
            TranslateGridView(dg)
          ElseIf tmpControl.GetType.Equals(GetType(UltraTree)) Then
            ' UltraTree controls stop at this branch, so their nodes and text stay unchanged.
            Dim UltraTree As UltraTree = tmpControl
          ElseIf tmpControl.GetType.Equals(GetType(UltraStatusBar)) Then
            Dim sb As UltraStatusBar = tmpControl
            For Each Panel As UltraStatusPanel In sb.Panels
              Panel.Text = TranslateText(Panel.Text, Panel.Key)
            Next
          ElseIf tmpControl.GetType.Equals(GetType(UltraExplorerBar)) Then
            Dim eb As UltraExplorerBar = tmpControl
            'Translate Main Controls Header Text
            If tmpControl.Text <> String.Empty Then tmpControl.Text = TranslateText(tmpControl.Text, tmpControl.Name)
            For Each ebg As UltraExplorerBarGroup In eb.Groups
              ebg.Text = TranslateText(ebg.Text, ebg.Key)
            Next
          ElseIf tmpControl.GetType.Equals(GetType(Infragistics.Win.Misc.UltraButton)) Then
            Dim bt As Infragistics.Win.Misc.UltraButton = tmpControl
            bt.Text = TranslateText(bt.Text, tmpControl.Name)
          Else
            ' Any other control type gets its Text translated directly.
            tmpControl.Text = TranslateText(tmpControl.Text, tmpControl.Name)
          End If
        End If

      End If
    Next
    ' Nothing in this method sets the flag to False.
    Return TranslateFormOk
  End Function

  ''' <summary>
  ''' Unlike TranslateForm, captions are derived from each tool's Key rather than its current
  ''' caption, so keys must match resource names. Calling this again gives the same result.
  ''' </summary>
  Public Function TranslateUltraWinToolbarManager(ByRef tbmToolbarsManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) As Boolean
    Dim TranslateToolbarManagerOK As Boolean = True

    Dim Tool As Infragistics.Win.UltraWinToolbars.ToolBase
    Dim TextBoxTool As Infragistics.Win.UltraWinToolbars.TextBoxTool
    Dim ButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool
    Dim PopuMenuTool As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Dim StateButtonTool As Infragistics.Win.UltraWinToolbars.StateButtonTool
    Dim ComboBoxTool As Infragistics.Win.UltraWinToolbars.ComboBoxTool
    Dim PopupControlContainerTool As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool


    ' Only the listed tool types are captioned; any other type just writes a debug message.
    For Each Tool In tbmToolbarsManager.Tools
      If Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.TextBoxTool)) Then
        TextBoxTool = Tool
        TextBoxTool.SharedProps.Caption = TranslateText(TextBoxTool.Key, TextBoxTool.Key)

      ElseIf Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.ButtonTool)) Then
        ButtonTool = Tool
        ButtonTool.SharedProps.Caption = TranslateText(ButtonTool.Key, ButtonTool.Key)

      ElseIf Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.PopupMenuTool)) Then
        PopuMenuTool = Tool
        PopuMenuTool.SharedProps.Caption = TranslateText(PopuMenuTool.Key, PopuMenuTool.Key)

      ElseIf Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.StateButtonTool)) Then
        StateButtonTool = Tool
        StateButtonTool.SharedProps.Caption = TranslateText(StateButtonTool.Key, StateButtonTool.Key)

      ElseIf Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.ComboBoxTool)) Then
        ComboBoxTool = Tool
        ComboBoxTool.SharedProps.Caption = TranslateText(ComboBoxTool.Key, ComboBoxTool.Key)

      ElseIf Tool.GetType.Equals(GetType(Infragistics.Win.UltraWinToolbars.PopupControlContainerTool)) Then
        PopupControlContainerTool = Tool
        PopupControlContainerTool.SharedProps.Caption = TranslateText(PopupControlContainerTool.Key, PopupControlContainerTool.Key)

      Else
        Debug.Print("Fall nicht gefunden")
      End If
    Next

    ' Ribbon tabs and their groups are likewise captioned from their keys.
    For Each item As Object In tbmToolbarsManager.Ribbon.Tabs
      Dim tb As RibbonTab = item
      tb.Caption = TranslateText(tb.Key, tb.Key)
      For Each grp As RibbonGroup In tb.Groups
        grp.Caption = TranslateText(grp.Key, grp.Key)
      Next
    Next


    Return TranslateToolbarManagerOK
  End Function

  ''' <summary>
  ''' Returns an empty string on success, or the en-US text of "SprachdateiNichtVorhanden" after
  ''' falling back. An invalid culture name makes the CultureInfo constructor throw.
  ''' </summary>
  Public Function ChangeLanguage(ByVal CultureInfo As String, ByVal Version As String) As String
    Dim MyChangeLanguageError As String = String.Empty

    ci_m = New Globalization.CultureInfo(CultureInfo)
    ResMgr_m = New System.Resources.ResourceManager(baseName_m, System.Reflection.Assembly.GetExecutingAssembly)
    ' Example: program version "2.3.1" with resource version "2.3" passes, because "2.3.1" starts
    ' with "2.3".
    If StringResourceForTranslationAvailable(ResMgr_m, ci_m, Version) = False Then
      ci_m = New Globalization.CultureInfo("en-US")
      ResMgr_m = New System.Resources.ResourceManager(baseName_m, System.Reflection.Assembly.GetExecutingAssembly)
      MyChangeLanguageError = ResMgr_m.GetString("SprachdateiNichtVorhanden", ci_m)
    End If

    Return MyChangeLanguageError
  End Function

  ''' <summary>
  ''' Runs the same version check as ChangeLanguage on local objects, leaving ci_m and ResMgr_m
  ''' untouched.
  ''' </summary>
  Public Function CheckLanguage(ByVal CultureInfo As String, ByVal Version As String) As Boolean
    Dim TestCI As Globalization.CultureInfo
    Dim TestResMgr As Resources.ResourceManager
    TestCI = New Globalization.CultureInfo(CultureInfo)
    TestResMgr = New System.Resources.ResourceManager(baseName_m, System.Reflection.Assembly.GetExecutingAssembly)
    Return StringResourceForTranslationAvailable(TestResMgr, TestCI, Version)
  End Function

  Private Function StringResourceForTranslationAvailable(ByRef CheckResMgr As Resources.ResourceManager, ByRef ci As Globalization.CultureInfo, ByVal Version As String) As Boolean
    Dim MyReturn As Boolean = False
    Dim ResourceVersion As String
    ' ResourceManager falls back to neutral resources, so a culture without its own strings can
    ' still pass if the neutral resources carry a matching version. If the key is missing
    ' altogether, GetString returns Nothing and StartsWith throws.
    ResourceVersion = CheckResMgr.GetString("AAA_STRINGS_RESOURCE_VERSION", ci)
    If Version.StartsWith(ResourceVersion) Then
      MyReturn = True
    End If
    Return MyReturn
  End Function

  ''' <summary>
  ''' Button columns get both cell text and header translated, text-box columns only the header;
  ''' other column types, matched by exact type, are left alone.
  ''' </summary>
  Private Sub TranslateGridView(ByRef Control As System.Windows.Forms.DataGridView)
    For i As Integer = 0 To (Control.Columns.Count - 1)
      If Control.Columns.Item(i).GetType.Equals(GetType(DataGridViewButtonColumn)) Then
        Dim btcColumn As DataGridViewButtonColumn = Control.Columns.Item(i)
        btcColumn.Text = TranslateText(btcColumn.Text)
        btcColumn.HeaderText = TranslateText(btcColumn.HeaderText)
      ElseIf Control.Columns.Item(i).GetType.Equals(GetType(DataGridViewTextBoxColumn)) Then
        Dim tbcColumn As DataGridViewTextBoxColumn = Control.Columns.Item(i)
        tbcColumn.HeaderText = TranslateText(tbcColumn.HeaderText)
      End If
    Next i

  End Sub

End Class
