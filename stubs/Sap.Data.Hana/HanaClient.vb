' Stand-in for SAP's HANA client (Sap.Data.Hana): each member hands on to its Npgsql twin,
' so that hanadb runs against the PostgreSQL server that stubs/hana-server starts.

Public Class HanaConnection
    Friend ReadOnly Postgres As NpgsqlConnection

    ' Reads Server=host:port;UserID=user;Password=pw, as hanadb's open builds it.
    Public Sub New(ByVal connectionString As String)
        Dim settings As New NpgsqlConnectionStringBuilder(connectionString)
        Dim hostAndPort = settings.Host.Split(":"c)
        settings.Host = hostAndPort(0)
        settings.Port = CInt(hostAndPort(1))
        Postgres = New NpgsqlConnection(settings.ConnectionString)
    End Sub

    Public Sub Open()
        ' Failures surface as Npgsql exceptions carrying PostgreSQL codes and messages, such as
        ' 28P01, not as the HANA client's HanaException with HANA error codes.
        Postgres.Open()
    End Sub

    Public Sub Close()
        Postgres.Close()
    End Sub
End Class

Public Class HanaCommand
    ReadOnly Postgres As NpgsqlCommand

    Public Sub New(ByVal commandText As String, ByVal connection As HanaConnection)
        Postgres = New NpgsqlCommand(commandText, connection.Postgres)
    End Sub

    Public Function ExecuteReader() As HanaDataReader
        Return New HanaDataReader(Postgres.ExecuteReader())
    End Function
End Class

Public Class HanaDataReader
    ReadOnly Postgres As NpgsqlDataReader

    Friend Sub New(ByVal reader As NpgsqlDataReader)
        Postgres = reader
    End Sub

    Public Function Read() As Boolean
        Return Postgres.Read()
    End Function

    Public ReadOnly Property FieldCount As Integer
        Get
            Return Postgres.FieldCount
        End Get
    End Property

    Public Function GetName(ByVal i As Integer) As String
        Return Postgres.GetName(i)
    End Function

    Default Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return Postgres(i)
        End Get
    End Property

    Public Sub Close()
        Postgres.Close()
    End Sub
End Class
