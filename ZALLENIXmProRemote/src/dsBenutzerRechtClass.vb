''' <summary>
''' Typed DataSet of the OPC user rights (Benutzerrechte.xml): table Benutzerecht holds the user
''' level (KeyNummer) and its five rights.
''' </summary>
Public Class dsBenutzerRechtClass
    Inherits DataSet

    ''' <summary>
    ''' The table is created with the DataSet and added to Tables, so reading XML into the DataSet
    ''' fills this same object by its table name.
    ''' </summary>
    Private m_Benutzerecht As New BenutzerechtDataTable

    Public Sub New()
        DataSetName = "dsBenutzerRechtClass"
        Tables.Add(m_Benutzerecht)
    End Sub

    Public ReadOnly Property Benutzerecht As BenutzerechtDataTable
        Get
            Return m_Benutzerecht
        End Get
    End Property

    Public Class BenutzerechtDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Benutzerecht")
            ' Column order is KeyNummer and then the five rights in array order;
            ' AddBenutzerechtRow passes its values by that position.
            Columns.Add("KeyNummer", GetType(Integer))
            For Each Recht As String In {"Prozessprogrammierung", "Systemprogrammierung", "Statistikprogrammierung", "Verwaltung", "Systemtest"}
                Columns.Add(Recht, GetType(Boolean))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Index is the row's position in Rows, not its KeyNummer; an index out of range throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As DataRow
            Get
                Return Rows(Index)
            End Get
        End Property

        Public Function AddBenutzerechtRow(ByVal KeyNummer As Integer, ByVal Prozessprogrammierung As Boolean, ByVal Systemprogrammierung As Boolean,
                                           ByVal Statistikprogrammierung As Boolean, ByVal Verwaltung As Boolean, ByVal Systemtest As Boolean) As DataRow
            ' Rows.Add matches the values to the columns by position and returns the new row.
            Return Rows.Add(KeyNummer, Prozessprogrammierung, Systemprogrammierung, Statistikprogrammierung, Verwaltung, Systemtest)
        End Function
    End Class

End Class
