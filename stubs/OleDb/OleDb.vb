' Stand-in for the OLE DB providers (System.Data.OleDb): Mono has no OLE DB. It holds only the
' members the import window calls and hands the statements on: for the Jet/ACE provider, the .mdb
' named by Data Source is opened as a SQLite database; for SQL Server (Initial Catalog given), the
' server, database and login go to MariaDB, and the statements go as they are written.
Imports System.Data.Common
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
    End Enum

    Public Class OleDbConnection
        Implements IDisposable

        Friend Inner As DbConnection
        Private ReadOnly mSQLite As Boolean

        Public Sub New(connectionString As String)
            Dim wkBuilder As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
            mSQLite = Not wkBuilder.ContainsKey("Initial Catalog")
            If mSQLite Then
                ' The Jet user ID and database password in the connection string are dropped here,
                ' so the SQLite file opens without them, whereas the Jet provider checks the
                ' database password.
                Inner = New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & CStr(wkBuilder("Data Source")) & ";Mode=ReadWrite")
            Else
                Inner = New MySqlConnector.MySqlConnection(New MySqlConnector.MySqlConnectionStringBuilder With {
                    .Server = CStr(wkBuilder("Data Source")), .Database = CStr(wkBuilder("Initial Catalog")),
                    .UserID = CStr(wkBuilder("User ID")), .Password = CStr(wkBuilder("Password"))}.ConnectionString)
            End If
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        ''' <summary>
        ''' The statement as SQLite takes it: each positional ? outside quotes becomes @p0, @p1, …,
        ''' and Access's UPDATE … INNER JOIN … SET becomes UPDATE … SET … FROM.
        ''' </summary>
        Friend Function Translate(strSQL As String) As String
            ' Real OleDb hands the text to the provider unchanged; here only the MariaDB path
            ' does, while for SQLite "WHERE a = ? AND b = '?'" becomes "WHERE a = @p0 AND b =
            ' '?'".
            If Not mSQLite Then Return strSQL
            Dim wkIndex As Integer = -1
            strSQL = Regex.Replace(strSQL, "'[^']*'|\?", Function(m)
                                                            If m.Value <> "?" Then Return m.Value
                                                            wkIndex += 1
                                                            Return "@p" & wkIndex
                                                        End Function)
            Dim wkJoin = Regex.Match(strSQL, "^\s*UPDATE\s+(\S+)\s+AS\s+(\S+)\s+INNER\s+JOIN\s+(\S+\s+AS\s+\S+)\s+ON\s+(.+?)\s+SET\s+(.+?)(?:\s+WHERE\s+(.+))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not wkJoin.Success Then Return strSQL
            Dim wkAlias = Regex.Escape(wkJoin.Groups(2).Value)
            Dim wkSet = Regex.Replace(wkJoin.Groups(5).Value, "(^|,)\s*(\[?" & wkAlias & "\]?)\.", "$1 ")
            Dim wkWhere = wkJoin.Groups(4).Value & If(wkJoin.Groups(6).Success, " AND (" & wkJoin.Groups(6).Value & ")", "")
            Return "UPDATE " & wkJoin.Groups(1).Value & " AS " & wkJoin.Groups(2).Value & " SET " & wkSet & " FROM " & wkJoin.Groups(3).Value & " WHERE " & wkWhere
        End Function

        ''' <summary>For SQLite, DateTime values go in the program's own yyyy/MM/dd[ HH:mm:ss] text.</summary>
        Friend Function ToValue(objValue As Object) As Object
            If mSQLite AndAlso TypeOf objValue Is DateTime Then
                Dim wkDate As DateTime = CType(objValue, DateTime)
                Return wkDate.ToString(If(wkDate.TimeOfDay = TimeSpan.Zero, "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"))
            End If
            Return If(objValue, DBNull.Value)
        End Function
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        Public Sub Clear()
            Items.Clear()
        End Sub

        ''' <summary>
        ''' The name and the OleDbType are ignored, so the parameter carries no type; real OleDb
        ''' also binds by position but keeps the given type.
        ''' </summary>
        Public Function Add(name As String, type As OleDbType) As OleDbParameter
            Items.Add(New OleDbParameter)
            Return Items.Last()
        End Function

        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Items.Add(New OleDbParameter With {.Value = value})
            Return Items.Last()
        End Function
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        ''' <summary>The statement for the connection's database, its parameters bound by position.</summary>
        Private Function Prepare() As DbCommand
            Dim wkCmd = Connection.Inner.CreateCommand()
            wkCmd.CommandText = Connection.Translate(CommandText)
            For wkA = 0 To Parameters.Items.Count - 1
                Dim wkParam = wkCmd.CreateParameter()
                wkParam.ParameterName = "@p" & wkA
                wkParam.Value = Connection.ToValue(Parameters.Items(wkA).Value)
                wkCmd.Parameters.Add(wkParam)
            Next
            Return wkCmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using wkCmd = Prepare()
                Return wkCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepare().ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly mReader As DbDataReader

        Friend Sub New(reader As DbDataReader)
            mReader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mReader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        Public Sub Close()
            mReader.Close()
        End Sub
    End Class
End Namespace
