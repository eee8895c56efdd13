' Stand-in for the Jet 4.0 OLE DB connection classes (System.Data.OleDb.OleDbConnection,
' OleDbTransaction, OleDbSchemaGuid), compiled into the program off Windows, where Mono has no
' Jet engine. Only the members the program calls. The .mdb file is an SQLite database opened
' through Mono.Data.Sqlite; the Jet password is ignored.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits Common.DbConnection

        Private m_ConnectionString As String = ""
        Private m_Sqlite As SqliteConnection
        Private m_Transaction As OleDbTransaction
        Private m_Savepoints As Integer

        Public Overrides Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                If m_Sqlite Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property

        ''' <summary>
        ''' Opens the file named by Data Source. A missing file fails, as with Jet.
        ''' </summary>
        Public Overrides Sub Open()
            Dim con As New SqliteConnection("Data Source=" & JetSql.DataSource(m_ConnectionString) & ";FailIfMissing=True")
            con.Open()
            m_Sqlite = con
            ' Jet waits for locks held by other connections; so does this.
            Run("PRAGMA busy_timeout = 10000")
        End Sub

        ''' <summary>
        ''' A pending transaction is rolled back (SQLite does so on close). Closing a closed
        ''' connection does nothing.
        ''' </summary>
        Public Overrides Sub Close()
            If m_Sqlite Is Nothing Then Exit Sub
            If m_Transaction IsNot Nothing Then m_Transaction.Abandon()
            m_Sqlite.Close()
            m_Sqlite = Nothing
        End Sub

        Public Shadows Function BeginTransaction(ByVal isolationLevel As IsolationLevel) As OleDbTransaction
            Run("BEGIN")
            m_Transaction = New OleDbTransaction(Me, Nothing, Nothing, isolationLevel)
            Return m_Transaction
        End Function

        Friend Function BeginNested(ByVal parent As OleDbTransaction) As OleDbTransaction
            m_Savepoints += 1
            Run("SAVEPOINT jet" & m_Savepoints)
            Return New OleDbTransaction(Me, "jet" & m_Savepoints, parent, parent.IsolationLevel)
        End Function

        ''' <summary>
        ''' One row per column of every table and saved query: TABLE_NAME in column 2 and
        ''' COLUMN_NAME in column 3. Only the Columns schema is provided.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            If schema <> OleDbSchemaGuid.Columns Then Throw New NotSupportedException()
            Dim table As New DataTable("Columns")
            table.Columns.Add("TABLE_CATALOG")
            table.Columns.Add("TABLE_SCHEMA")
            table.Columns.Add("TABLE_NAME")
            table.Columns.Add("COLUMN_NAME")
            Dim reader As OleDbDataReader = Query("SELECT M.name, P.name FROM sqlite_master AS M, pragma_table_info(M.name) AS P" & _
                " WHERE M.type IN ('table', 'view') AND M.name NOT LIKE 'sqlite\_%' ESCAPE '\'")
            While reader.Read()
                table.Rows.Add(DBNull.Value, DBNull.Value, reader.GetValue(0), reader.GetValue(1))
            End While
            Return table
        End Function

        ''' <summary>
        ''' Runs SQLite SQL as it is. Gives the number of rows changed.
        ''' </summary>
        Friend Function Run(ByVal sql As String) As Integer
            If m_Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Using cmd As New SqliteCommand(sql, m_Sqlite)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Function Query(ByVal sql As String) As OleDbDataReader
            If m_Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Using cmd As New SqliteCommand(sql, m_Sqlite)
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    Return New OleDbDataReader(reader)
                End Using
            End Using
        End Function

        Public Overrides ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return JetSql.DataSource(m_ConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As Common.DbTransaction
            Return BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As Common.DbCommand
            Throw New NotSupportedException()
        End Function
    End Class

    ''' <summary>
    ''' The outer transaction is BEGIN/COMMIT/ROLLBACK; a nested one (Begin) is a savepoint.
    ''' A finished transaction cannot be used again.
    ''' </summary>
    Public Class OleDbTransaction
        Inherits Common.DbTransaction

        Private m_Connection As OleDbConnection
        Private m_Savepoint As String
        Private m_Parent As OleDbTransaction
        Private m_IsolationLevel As IsolationLevel
        Private m_Done As Boolean

        Friend Sub New(ByVal connection As OleDbConnection, ByVal savepoint As String, _
                       ByVal parent As OleDbTransaction, ByVal isolationLevel As IsolationLevel)
            m_Connection = connection
            m_Savepoint = savepoint
            m_Parent = parent
            m_IsolationLevel = isolationLevel
        End Sub

        ''' <summary>
        ''' True once committed or rolled back, also when the enclosing transaction has ended.
        ''' </summary>
        Friend ReadOnly Property IsDone() As Boolean
            Get
                Return m_Done OrElse (m_Parent IsNot Nothing AndAlso m_Parent.IsDone)
            End Get
        End Property

        Public Function Begin() As OleDbTransaction
            CheckOpen()
            Return m_Connection.BeginNested(Me)
        End Function

        Public Overrides Sub Commit()
            CheckOpen()
            If m_Savepoint Is Nothing Then
                m_Connection.Run("COMMIT")
            Else
                m_Connection.Run("RELEASE " & m_Savepoint)
            End If
            m_Done = True
        End Sub

        Public Overrides Sub Rollback()
            CheckOpen()
            If m_Savepoint Is Nothing Then
                m_Connection.Run("ROLLBACK")
            Else
                m_Connection.Run("ROLLBACK TO " & m_Savepoint)
                m_Connection.Run("RELEASE " & m_Savepoint)
            End If
            m_Done = True
        End Sub

        Friend Sub Abandon()
            m_Done = True
        End Sub

        Private Sub CheckOpen()
            If IsDone Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
        End Sub

        Protected Overrides ReadOnly Property DbConnection() As Common.DbConnection
            Get
                If IsDone Then Return Nothing
                Return m_Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
            Get
                Return m_IsolationLevel
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Jet compares text (=, IN, joins, GROUP BY) without regard to case or trailing spaces. The
    ''' text columns are declared COLLATE NOCASE, so this takes SQLite's NOCASE over on every
    ''' connection (Mono.Data.Sqlite binds the loaded assemblies' SqliteFunction classes). LIKE
    ''' does not use it and, as in Jet, sees the trailing spaces.
    ''' </summary>
    <SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
    Friend Class JetTextCollation
        Inherits SqliteFunction

        Public Overrides Function Compare(ByVal param1 As String, ByVal param2 As String) As Integer
            Return String.CompareOrdinal(param1.TrimEnd(" "c).ToLowerInvariant(), param2.TrimEnd(" "c).ToLowerInvariant())
        End Function
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As Guid = Guid.NewGuid()
    End Class

End Namespace
