' Stand-in for the ADODB COM library, which does not exist outside Windows. It reads the same
' tables from one SQLite file through Mono.Data.Sqlite: "Data Source=" of the OLE DB connection
' string names the file. Only the members that the print library calls are here.
Imports Mono.Data.Sqlite

Public Enum CursorTypeEnum
    adOpenKeyset = 1
End Enum

Public Enum LockTypeEnum
    adLockReadOnly = 1
End Enum

Public Class Connection
    Friend Db As SqliteConnection

    Public Sub Open(ConnectionString As String)
        Dim Stringa As New System.Data.Common.DbConnectionStringBuilder
        Stringa.ConnectionString = ConnectionString
        Dim Sqlite As New SqliteConnectionStringBuilder
        Sqlite.DataSource = CStr(Stringa("Data Source"))
        Sqlite.FailIfMissing = True
        Db = New SqliteConnection(Sqlite.ConnectionString)
        Db.Open()
    End Sub

    Public Sub Close()
        Db.Close()
    End Sub
End Class

Public Class Field
    Public ReadOnly Property Value As Object

    Friend Sub New(Valore As Object)
        Value = Valore
    End Sub
End Class

' Keyset cursor, read only: the rows of the query are read once when it is opened.
Public Class Recordset
    Private Righe As New DataTable
    Private Posizione As Integer

    Public Sub Open(Source As String, ActiveConnection As Connection, CursorType As CursorTypeEnum, LockType As LockTypeEnum)
        Using Comando As New SqliteCommand(Source, ActiveConnection.Db)
            Using Lettore = Comando.ExecuteReader()
                ' No constraints: the reader's key columns need not be unique one by one.
                Righe = New DataSet With {.EnforceConstraints = False}.Tables.Add()
                Righe.Load(Lettore)
            End Using
        End Using
        Posizione = 0
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return Posizione >= Righe.Rows.Count
        End Get
    End Property

    Public ReadOnly Property Fields(Name As String) As Field
        Get
            Return New Field(Righe.Rows(Posizione)(Name))
        End Get
    End Property

    Public Sub MoveNext()
        Posizione += 1
    End Sub

    Public Sub Close()
        Righe.Clear()
    End Sub
End Class
