' Stand-in for ADODB (COM, not to be had here): the Connection and forward-only Recordset members
' that the project calls, handing the work on to System.Data.Odbc.
Imports System.Data.Odbc

Public Class Connection

    Friend Cn As OdbcConnection

    Public Sub Open(ByVal ConnectionString As String)
        Cn = New OdbcConnection(ConnectionString)
        Cn.Open()
    End Sub

    Public Sub Close()
        Cn.Close()
    End Sub

End Class

Public Class Recordset

    Private Dati As OdbcDataReader

    Public EOF As Boolean

    ''' <summary>Sends the SQL to the driver as given; only forward-only reading is offered.</summary>
    Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, ByVal CursorType As Integer, ByVal LockType As Integer)
        Dati = New OdbcCommand(Source, ActiveConnection.Cn).ExecuteReader()
        MoveNext()
    End Sub

    Public Sub MoveNext()
        EOF = Not Dati.Read()
    End Sub

    Public ReadOnly Property Fields(ByVal Name As String) As Field
        Get
            Return New Field With {.Value = Dati(Name)}
        End Get
    End Property

    Public Sub Close()
        Dati.Close()
    End Sub

End Class

Public Class Field
    Public Value As Object
End Class
