' Holds one OLE DB connection to a password-protected Jet database and sends all SQL through it.
' Each statement is logged at debug level, and on failure the statement and the error are logged
' before the error is thrown again. BeginTrans opens an outer transaction and Begin opens a nested
' one, both kept in fields. SelectSql, SelectSqlScalar and ExecuteSql join the nested transaction
' while it is open, otherwise the outer one. Calls nest in this order: BeginTrans, Begin,
' CommitSubTrans or RollbackSubTrans, then CommitTrans or RollbackTrans.
Imports System.Data.OleDb

Namespace General
Public Class OleDbCon
    Private m_DbCon As New OleDbConnection
    ''' <summary>
    ''' Outer transaction, Nothing outside BeginTrans and CommitTrans or RollbackTrans; commands
    ''' issued while it is Nothing and no nested one is set run without a transaction.
    ''' </summary>
    Private m_Transaction As OleDbTransaction
    ''' <summary>
    ''' While set, this takes precedence over m_Transaction for every command; CommitSubTrans and
    ''' RollbackSubTrans reset it to Nothing.
    ''' </summary>
    Private m_subTransaction As OleDbTransaction = Nothing

    ''' <summary>
    ''' Opens the connection at once, so a wrong path or password throws from the constructor.
    ''' </summary>
    Public Sub New(ByVal dataSource As String, _
                   ByVal password As String, _
                   ByVal retryInterval As Integer, _
                   ByVal retryTimes As Integer)
        Dim connString As String

        '//////////////////////////////////////////////////////////////////////////////////////
        'create connection
        connString = "Provider=Microsoft.Jet.OLEDB.4.0"
        connString &= ";Data Source=" & dataSource
        connString &= ";Jet OLEDB:Database Password=" & password

        Connect(connString)
    End Sub

    Public ReadOnly Property DbConnection() As System.Data.Common.DbConnection
        Get
            Return m_DbCon
        End Get
    End Property

    Public Sub Connect(ByVal conStr As String)
        ' Any state other than Closed returns early, so a second call keeps the first connection
        ' string rather than switching databases.
        If m_DbCon.State <> ConnectionState.Closed Then
            Exit Sub
        End If
        m_DbCon.ConnectionString = conStr
        m_DbCon.Open()
    End Sub

    Public Sub Disconnect()
        m_DbCon.Close()
    End Sub

    ''' <summary>
    ''' The command builder attached to the returned adapter lets the caller push edits back by
    ''' calling Update with the same table. datTable must already exist, because Fill adds rows to
    ''' it rather than creating it.
    ''' </summary>
    Public Function SelectSqlToDataTable(ByVal sqlStr As String, _
                                         ByRef datTable As DataTable) As OleDbDataAdapter
        Dim datAdapter As OleDbDataAdapter
        Dim cmdb As OleDbCommandBuilder
        Dim e As Exception

        Try
            datAdapter = New OleDbDataAdapter
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, sqlStr)
            datAdapter.SelectCommand = New OleDbCommand(sqlStr, m_DbCon)
            cmdb = New OleDbCommandBuilder(datAdapter)
            datAdapter.Fill(datTable)
        Catch ex As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
        Return datAdapter
    End Function

    Public Function SelectSql(ByVal sqlStr As String) As OleDbDataReader
        Dim sqlcmd As OleDbCommand
        Dim e As Exception

        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, sqlStr)
            sqlcmd = New OleDbCommand(sqlStr, m_DbCon)
            ' The nested transaction wins over the outer one; with neither open, Transaction stays
            ' Nothing.
            If m_subTransaction Is Nothing Then
                sqlcmd.Transaction = m_Transaction
            Else
                sqlcmd.Transaction = m_subTransaction
            End If
            ' The reader stays open on the shared connection until the caller closes it.
            Return sqlcmd.ExecuteReader
        Catch ex As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Function

    Public Function SelectSqlScalar(ByVal sqlStr As String) As Object
        Dim sqlcmd As OleDbCommand
        Dim e As Exception

        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, sqlStr)
            sqlcmd = New OleDbCommand(sqlStr, m_DbCon)
            If m_subTransaction Is Nothing Then
                sqlcmd.Transaction = m_Transaction
            Else
                sqlcmd.Transaction = m_subTransaction
            End If
            Return sqlcmd.ExecuteScalar
        Catch ex As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Function

    Public Function ExecuteSql(ByVal sqlStr As String) As Integer
        Dim sqlcmd As OleDbCommand
        Dim e As Exception

        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, sqlStr)
            sqlcmd = New OleDbCommand(sqlStr, m_DbCon)
            If m_subTransaction Is Nothing Then
                sqlcmd.Transaction = m_Transaction
            Else
                sqlcmd.Transaction = m_subTransaction
            End If
            Return sqlcmd.ExecuteNonQuery()
        Catch ex As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, sqlStr)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Function

    Public Sub BeginTrans()
        g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Begin Transaction")
        m_Transaction = m_DbCon.BeginTransaction(IsolationLevel.ReadCommitted)
    End Sub

    Public Sub Begin()
        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Begin")
            ' Without an outer transaction, Begin returns quietly and commands keep running
            ' outside any transaction.
            If m_Transaction Is Nothing Then
                Exit Sub
            End If
            ' The nested transaction's work becomes permanent only if the outer transaction is
            ' also committed.
            m_subTransaction = m_Transaction.Begin()
        Catch ex As Exception
            Dim e As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Sub

    Public Sub CommitSubTrans()
        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Commit Sub Transaction")
            m_subTransaction.Commit()
            ' Clearing the field sends later commands back to the outer transaction; without a
            ' prior Begin, the Commit call throws, and the error is logged and thrown again.
            m_subTransaction = Nothing
        Catch ex As Exception
            Dim e As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Sub

    Public Sub RollbackSubTrans()
        Try
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Rollback Sub Transaction")
            m_subTransaction.Rollback()
            m_subTransaction = Nothing
        Catch ex As Exception
            Dim e As Exception
            e = ex
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Throw (e)
        End Try
    End Sub

    Public Sub CommitTrans()
        g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Commit Transaction")
        m_Transaction.Commit()
        ' Later commands run without a transaction until BeginTrans is called again.
        m_Transaction = Nothing
    End Sub

    Public Sub RollbackTrans()
        g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Rollback Transaction")
        m_Transaction.Rollback()
        m_Transaction = Nothing
    End Sub

    Public Function Val2SqlStr(ByVal dbValue As Object) As String
        Dim typeFn As String
        typeFn = dbValue.GetType.FullName
        ' DBNull becomes the SQL keyword NULL.
        If dbValue Is DBNull.Value Then
            Return "NULL"
        End If
        Select Case typeFn
            Case "System.String"
                ' Doubling each single quote keeps it inside the literal: it's becomes 'it''s'.
                Return "'" & EscapeQuote(dbValue) & "'"
            Case "System.DateTime"
                ' An unset DateTime becomes NULL. Any other date is formatted with the sortable
                ' "s" pattern, the T is replaced by a space, and the result is wrapped in # to
                ' make a Jet date literal: #yyyy-MM-dd HH:mm:ss#.
                If dbValue = New System.DateTime Then
                    Return "NULL"
                Else
                    Return "#" & Format(dbValue, "s").Replace("T", " ") & "#"
                End If
            ' Integers and every other type go back unquoted, through implicit conversion to their
            ' string form.
            Case "System.Int16", "System.Int32", "System.Int64"
                Return dbValue
            Case Else
                Return dbValue
        End Select
    End Function

    Private Function EscapeQuote(ByRef value As String) As String
        EscapeQuote = value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs the statement with no transaction attached and no logging, and returns the affected-row
    ''' count.
    ''' </summary>
    Public Function DDL(ByVal defStr As String) As Integer
        Dim sqlcmd As OleDbCommand
        sqlcmd = New OleDbCommand(defStr, m_DbCon)
        Return sqlcmd.ExecuteNonQuery
    End Function

    ''' <summary>
    ''' Scans the schema rows for all columns in the database, where item 2 holds the table name and
    ''' item 3 the column name. The result has three values: 1 when the table has the column, -1
    ''' (True converted to Integer) when the table exists without it, and 0 when no such table
    ''' exists.
    ''' </summary>
    Public Function chkTable(ByVal column As String, ByVal table As String) As Integer
        Dim dr As DataRow
        Dim datTable As DataTable

        chkTable = False
        datTable = m_DbCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, _
                                                New Object() {Nothing, Nothing, Nothing, Nothing})

        For Each dr In datTable.Rows
            If dr.Item(2) = table Then
                chkTable = True
                If dr.Item(3) = column Then
                    Return 1
                End If
            End If
        Next

        Return chkTable
    End Function
End Class
End Namespace
