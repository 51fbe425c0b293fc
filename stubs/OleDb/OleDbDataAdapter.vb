' Stand-in for System.Data.OleDb and the Jet engine, which Mono does not have. It keeps only the
' members the program calls and hands each query to SQLite (Mono.Data.Sqlite) on the file named
' by "Data Source", with ? parameters by position. Of Jet's dialect it translates only what the
' program's SQL uses: & joining strings, a number run into a keyword ("shifr=1and nomer=2"), and
' LIKE ignoring case for any alphabet. A database file that is missing is made from the SQL
' script of the same name with the extension .sql.

Namespace Global.System.Data.OleDb
    Public Enum OleDbType
        SmallInt = 2
        [Integer] = 3
    End Enum

    Public Class OleDbParameter
        Public ParameterName As String
        Public OleDbType As OleDbType
        Public Size As Integer
        Public SourceColumn As String
        Public Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits ObjectModel.Collection(Of OleDbParameter)

        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer, ByVal sourceColumn As String) As OleDbParameter
            Dim p As New OleDbParameter
            p.ParameterName = name
            p.OleDbType = type
            p.Size = size
            p.SourceColumn = sourceColumn
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Public CommandText As String
        Public ReadOnly Parameters As New OleDbParameterCollection
    End Class

    Public Class OleDbDataAdapter
        Public SelectCommand As New OleDbCommand
        Private ReadOnly file As String

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetLike))
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            SelectCommand.CommandText = selectCommandText
            file = Regex.Match(selectConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            file = file.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using cn As SqliteConnection = Open(), da As SqliteDataAdapter = Adapter(cn)
                Dim rows As DataTable = dataTable.Clone()
                da.Fill(rows)
                ' Rows go in one by one, so that the views and grids bound to the table see each
                ' one added, as they do with Jet's provider.
                For Each c As DataColumn In rows.Columns
                    If Not dataTable.Columns.Contains(c.ColumnName) Then dataTable.Columns.Add(c.ColumnName, c.DataType)
                Next
                For Each r As DataRow In rows.Rows
                    Dim nr As DataRow = dataTable.NewRow()
                    For Each c As DataColumn In rows.Columns
                        nr(c.ColumnName) = r(c)
                    Next
                    dataTable.Rows.Add(nr)
                    nr.AcceptChanges()
                Next
                Return rows.Rows.Count
            End Using
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            If Not dataSet.Tables.Contains(srcTable) Then dataSet.Tables.Add(srcTable)
            Return Fill(dataSet.Tables(srcTable))
        End Function

        Private Function Open() As SqliteConnection
            Dim create As Boolean = Not IO.File.Exists(file)
            Dim cn As New SqliteConnection("Data Source=" & file)
            cn.Open()
            If create Then
                Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.ChangeExtension(file, ".sql")), cn)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return cn
        End Function

        Private Function Adapter(ByVal cn As SqliteConnection) As SqliteDataAdapter
            Dim cmd As New SqliteCommand(Translate(SelectCommand.CommandText), cn)
            For Each p As OleDbParameter In SelectCommand.Parameters
                Dim sp As New SqliteParameter
                sp.Value = p.Value
                cmd.Parameters.Add(sp)
            Next
            Return New SqliteDataAdapter(cmd)
        End Function

        ''' <summary>Rewrites Jet's & and a number run into a keyword, outside string literals.</summary>
        Public Shared Function Translate(ByVal sql As String) As String
            Dim parts As String() = sql.Split("'"c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i).Replace("&", "||"), "(?<![\w.])(\d+)(?=[A-Za-z_])", "$1 ")
            Next
            Return String.Join("'", parts)
        End Function
    End Class

    ''' <summary>LIKE as Jet reads it: % and _ as wildcards, case ignored in every alphabet.</summary>
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetLike
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return Nothing
            Dim pattern As String = "^" & Regex.Escape(CStr(args(0))).Replace("%", ".*").Replace("_", ".") & "$"
            Return If(Regex.IsMatch(CStr(args(1)), pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline), 1, 0)
        End Function
    End Class
End Namespace
