' Stand-in for JRO.JetEngine (Jet Replication Objects), compiled into the program off Windows.
' Only CompactDatabase, which the program calls. The .mdb files are SQLite databases (see
' OleDbConnection.vb), compacted with VACUUM INTO.
Imports System.Data.OleDb

Namespace Global.JRO

    Public Class JetEngine
        ''' <summary>
        ''' Writes a compacted copy of the source database to the destination file; both are
        ''' given as Jet connection strings. Fails when the destination exists, as Jet does.
        ''' </summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim con As New OleDbConnection
            con.ConnectionString = SourceConnection
            con.Open()
            Try
                con.Run("VACUUM INTO '" & JetSql.DataSource(Destconnection).Replace("'", "''") & "'")
            Finally
                con.Close()
            End Try
        End Sub
    End Class

End Namespace
