' Stand-in for the Jet 4.0 OLE DB command classes (System.Data.OleDb.OleDbCommand,
' OleDbDataReader, OleDbDataAdapter, OleDbCommandBuilder), compiled into the program off
' Windows. Only the members the program calls. Jet SQL is turned into SQLite SQL (JetSql) and
' run on the connection's SQLite database; values come back with the types Jet gives.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Private m_CommandText As String
        Private m_Connection As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_CommandText = cmdText
            m_Connection = connection
        End Sub

        ''' <summary>
        ''' Statements run on the connection, inside whatever transaction is open there. A
        ''' finished transaction given here counts as none, as with Jet.
        ''' </summary>
        Public Property Transaction() As OleDbTransaction

        ''' <summary>
        ''' Gives the number of rows changed (0 for a Jet statement SQLite needs no work for).
        ''' </summary>
        Public Function ExecuteNonQuery() As Integer
            Dim sql As String = JetSql.Translate(m_CommandText)
            If sql Is Nothing Then Return 0
            Return m_Connection.Run(sql)
        End Function

        ''' <summary>
        ''' The rows are read at once, so the reader holds no lock on the file.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Return m_Connection.Query(JetSql.Translate(m_CommandText))
        End Function

        ''' <summary>
        ''' First column of the first row; Nothing when there is no row.
        ''' </summary>
        Public Function ExecuteScalar() As Object
            Dim reader As OleDbDataReader = ExecuteReader()
            If reader.Read() Then Return reader.GetValue(0)
            Return Nothing
        End Function
    End Class

    Public Class OleDbDataReader
        Private Shared ReadOnly DateText As New Regex("^\d{4}-\d\d-\d\d( \d\d:\d\d:\d\d)?$")
        Private m_Names() As String
        Private m_Types() As Type
        Private m_Rows As New List(Of Object())
        Private m_Row As Integer = -1

        ''' <summary>
        ''' Copies every row. Integers come back as Integer when they fit (Jet LONG), Yes/No
        ''' columns as Boolean, date columns as DateTime - also dates from MIN/MAX and from
        ''' saved-query columns, which carry no declared type.
        ''' </summary>
        Friend Sub New(ByVal reader As SqliteDataReader)
            Dim i As Integer
            Dim declared(reader.FieldCount - 1) As String
            ReDim m_Names(reader.FieldCount - 1)
            ReDim m_Types(reader.FieldCount - 1)
            For i = 0 To reader.FieldCount - 1
                m_Names(i) = reader.GetName(i)
                declared(i) = reader.GetDataTypeName(i).ToUpperInvariant()
                m_Types(i) = reader.GetFieldType(i)
            Next
            While reader.Read()
                Dim row(reader.FieldCount - 1) As Object
                For i = 0 To reader.FieldCount - 1
                    If reader.IsDBNull(i) Then
                        row(i) = DBNull.Value
                    Else
                        row(i) = reader.GetValue(i)
                        If TypeOf row(i) Is Long AndAlso CLng(row(i)) >= Integer.MinValue AndAlso CLng(row(i)) <= Integer.MaxValue Then
                            row(i) = CInt(row(i))
                        ElseIf TypeOf row(i) Is String AndAlso Not declared(i).Contains("CHAR") _
                               AndAlso Not declared(i).Contains("TEXT") AndAlso DateText.IsMatch(CStr(row(i))) Then
                            row(i) = DateTime.Parse(CStr(row(i)), Globalization.CultureInfo.InvariantCulture)
                        ElseIf TypeOf row(i) Is String AndAlso StoredAsReal(reader, i) Then
                            ' A number in a text column (a UNION whose first member is text): Jet
                            ' writes it as CStr does, -4 where SQLite writes -4.0.
                            row(i) = CStr(Double.Parse(CStr(row(i)), Globalization.CultureInfo.InvariantCulture))
                        End If
                        If m_Rows.Count = 0 Then m_Types(i) = row(i).GetType()
                    End If
                Next
                m_Rows.Add(row)
            End While
            For i = 0 To m_Types.Length - 1
                If m_Types(i) Is GetType(Long) Then m_Types(i) = GetType(Integer)
            Next
        End Sub

        ''' <summary>
        ''' Whether the current row's value is stored as a REAL: Mono.Data.Sqlite keeps SQLite's
        ''' storage class of it (Affinity 2) in the column type it looks up per row.
        ''' </summary>
        Private Shared Function StoredAsReal(ByVal reader As SqliteDataReader, ByVal ordinal As Integer) As Boolean
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim column As Object = GetType(SqliteDataReader).GetMethod("GetSQLiteType", flags).Invoke(reader, New Object() {ordinal})
            Return CInt(column.GetType().GetField("Affinity", flags).GetValue(column)) = 2
        End Function

        Public Function Read() As Boolean
            m_Row += 1
            Return m_Row < m_Rows.Count
        End Function

        Public Function GetValue(ByVal ordinal As Integer) As Object
            Return m_Rows(m_Row)(ordinal)
        End Function

        Public Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_Rows(m_Row)(ordinal) Is DBNull.Value
        End Function

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return m_Names.Length
            End Get
        End Property

        Public Function GetName(ByVal ordinal As Integer) As String
            Return m_Names(ordinal)
        End Function

        Public Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To m_Names.Length - 1
                If String.Compare(m_Names(i), name, StringComparison.OrdinalIgnoreCase) = 0 Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Function GetFieldType(ByVal ordinal As Integer) As Type
            Return m_Types(ordinal)
        End Function

        Public Sub Close()
            m_Row = m_Rows.Count
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand() As OleDbCommand

        ''' <summary>
        ''' Adds the missing columns and one row per result row; gives the number of rows added.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim reader As OleDbDataReader = SelectCommand.ExecuteReader()
            Dim count As Integer = 0
            Dim i As Integer
            For i = 0 To reader.FieldCount - 1
                If Not dataTable.Columns.Contains(reader.GetName(i)) Then dataTable.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
            Next
            While reader.Read()
                Dim row As DataRow = dataTable.NewRow()
                For i = 0 To reader.FieldCount - 1
                    row(reader.GetName(i)) = reader.GetValue(i)
                Next
                dataTable.Rows.Add(row)
                count += 1
            End While
            Return count
        End Function
    End Class

    ''' <summary>
    ''' The program creates one beside an adapter but never writes a table back (Update), so
    ''' it has nothing to do.
    ''' </summary>
    Public Class OleDbCommandBuilder
        Public Sub New(ByVal adapter As OleDbDataAdapter)
        End Sub
    End Class

End Namespace
