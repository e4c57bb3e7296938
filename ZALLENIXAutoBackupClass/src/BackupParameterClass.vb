Imports System.IO

''' <summary>
''' The backup plans and their controllers, kept in AutoBackupParameters.xml. The settings dialog
''' edits the plans in memory (AutoBackupSettings returns the live array) and writes the file with
''' WriteParameterXmlFile.
''' </summary>
Public Class BackupParameterClass

    ''' <summary>
    ''' Path the plans are read from and written back to; a relative path is resolved against the
    ''' current directory each time the file is checked, loaded or saved.
    ''' </summary>
    Private m_ParaFile As String
    ''' <summary>
    ''' One entry per plan, at array position i; sized by planCount and grown by
    ''' ReadParameterXmlFile when the file holds more plans.
    ''' </summary>
    Private m_Plans() As stAutoBackupData

    ''' <summary>Loads the file, or creates it with planCount empty plans; throws when that fails.</summary>
    Public Sub New(ByVal paraFile As String, ByVal planCount As Integer)
        m_ParaFile = paraFile
        ' ReDim to planCount - 1, so a planCount of 0 gives an empty array and no plans are
        ' written.
        ReDim m_Plans(planCount - 1)
        ' Defaults for every plan; a plan the file does not contain keeps these values.
        For i As Integer = 0 To planCount - 1
            m_Plans(i).Index = i
            m_Plans(i).PlanName = ""
            m_Plans(i).PlanInterval = 1
            m_Plans(i).DestinationPath = ""
        Next
        ' When the file is missing, the defaults are saved at once, so the file exists once
        ' construction has ended.
        If File.Exists(m_ParaFile) Then
            ReadParameterXmlFile()
        Else
            WriteParameterXmlFile()
        End If
    End Sub

    Public ReadOnly Property AutoBackupSettings As stAutoBackupData()
        Get
            Return m_Plans
        End Get
    End Property

    ''' <summary>
    ''' Each Set* member writes only into plan i in memory; an i outside the array throws
    ''' IndexOutOfRangeException, and nothing reaches the file until WriteParameterXmlFile.
    ''' </summary>
    Public WriteOnly Property SetPlanIdx(ByVal i As Integer) As Integer
        Set(ByVal value As Integer)
            m_Plans(i).Index = value
        End Set
    End Property

    Public WriteOnly Property SetPlanName(ByVal i As Integer) As String
        Set(ByVal value As String)
            m_Plans(i).PlanName = value
        End Set
    End Property

    Public WriteOnly Property SetPlanPeriode(ByVal i As Integer) As Integer
        Set(ByVal value As Integer)
            m_Plans(i).PlanInterval = value
        End Set
    End Property

    Public WriteOnly Property SetPlanDestPath(ByVal i As Integer) As String
        Set(ByVal value As String)
            m_Plans(i).DestinationPath = value
        End Set
    End Property

    Public WriteOnly Property SetPlanDestPathInfo(ByVal i As Integer) As Integer
        Set(ByVal value As Integer)
            m_Plans(i).Format = value
        End Set
    End Property

    Public Sub SetStartTime(ByVal i As Integer, ByVal startTime As TimeSpan)
        m_Plans(i).StartTime = startTime
    End Sub

    Public Sub AddController(ByVal planIdx As Integer, ByVal name As String, ByVal ipAddress As String)
        m_Plans(planIdx).AddControllers(New stControllerInfo With {.Name = name, .IpAddress = ipAddress})
    End Sub

    ''' <summary>planIdx -1 (controller in no plan) does nothing.</summary>
    Public Sub DeleteController(ByVal planIdx As Integer, ByVal name As String, ByVal ipAddress As String)
        If planIdx < 0 Then Exit Sub
        m_Plans(planIdx).DeleteControllers(New stControllerInfo With {.Name = name, .IpAddress = ipAddress})
    End Sub

    Public Sub WriteParameterXmlFile()
        Dim root As New XElement("AutoBackupParameters")
        For Each plan As stAutoBackupData In m_Plans
            ' Nothing strings become "" because XAttribute rejects a Nothing value; StartTime is
            ' written as an XML duration, e.g. 08:30 becomes "PT8H30M", which the CType in
            ' ReadParameterXmlFile parses back.
            Dim p As New XElement("Plan",
                                  New XAttribute("Index", plan.Index),
                                  New XAttribute("PlanName", If(plan.PlanName, "")),
                                  New XAttribute("PlanInterval", plan.PlanInterval),
                                  New XAttribute("StartTime", plan.StartTime),
                                  New XAttribute("DestinationPath", If(plan.DestinationPath, "")),
                                  New XAttribute("Format", plan.Format))
            If plan.Controllers IsNot Nothing Then
                For Each c As stControllerInfo In plan.Controllers
                    p.Add(New XElement("Controller", New XAttribute("Name", If(c.Name, "")), New XAttribute("IpAddress", If(c.IpAddress, ""))))
                Next
            End If
            root.Add(p)
        Next
        ' GetFullPath comes first because for a bare file name GetDirectoryName returns "", which
        ' CreateDirectory rejects.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(m_ParaFile)))
        root.Save(m_ParaFile)
    End Sub

    Private Sub ReadParameterXmlFile()
        Dim i As Integer = 0
        ' Plans are taken in document order: the k-th Plan element fills array entry k.
        For Each p As XElement In XElement.Load(m_ParaFile).Elements("Plan")
            ' Each plan beyond the current length grows the array by one, e.g. planCount 2 and
            ' three plans in the file give a length of 3.
            If i > m_Plans.Length - 1 Then ReDim Preserve m_Plans(i)
            ' Index comes from the file and can differ from the plan's array position.
            m_Plans(i).Index = CInt(p.Attribute("Index"))
            m_Plans(i).PlanName = CStr(p.Attribute("PlanName"))
            m_Plans(i).PlanInterval = CInt(p.Attribute("PlanInterval"))
            m_Plans(i).StartTime = CType(p.Attribute("StartTime"), TimeSpan)
            m_Plans(i).DestinationPath = CStr(p.Attribute("DestinationPath"))
            m_Plans(i).Format = CInt(p.Attribute("Format"))
            ' The plan's controllers are rebuilt only from this Plan's Controller elements.
            m_Plans(i).Controllers = Nothing
            For Each c As XElement In p.Elements("Controller")
                m_Plans(i).AddControllers(New stControllerInfo With {.Name = CStr(c.Attribute("Name")), .IpAddress = CStr(c.Attribute("IpAddress"))})
            Next
            i += 1
        Next
    End Sub

End Class
