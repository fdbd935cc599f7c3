' Stand-in for System.Data.OracleClient: no Oracle server or client can be had here. Only the members
' the program calls; each call is handed on to MariaDB through MySqlConnector with sql_mode=ORACLE,
' and Oracle's (+) outer joins are rewritten as LEFT JOINs.
Namespace System.Data.OracleClient
    Public Class OracleConnection
        Friend mcnn As New MySqlConnection
        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        ''' <summary>Data Source=host[:port]/database;User Id=…;Password=…</summary>
        Public Sub Open()
            Dim csb As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' Only host[:port]/database passes here; a TNS alias, which System.Data.OracleClient
            ' accepts as Data Source, throws ArgumentException in this stub.
            Dim m As Match = Regex.Match(CStr(csb("Data Source")), "^([^:/]+)(?::(\d+))?/(\w+)$")
            If Not m.Success Then Throw New ArgumentException("Data Source")
            Dim csbMy As New MySqlConnectionStringBuilder With {
                .Server = m.Groups(1).Value, .Database = m.Groups(3).Value,
                .UserID = CStr(csb("User Id")), .Password = CStr(csb("Password"))}
            If m.Groups(2).Success Then csbMy.Port = CUInt(m.Groups(2).Value)
            mcnn.ConnectionString = csbMy.ConnectionString
            mcnn.Open()
            Using cmd As New MySqlCommand("SET sql_mode = 'ORACLE'", mcnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits Dictionary(Of String, Object)

        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            Add(strName.TrimStart(":"c), objValue)
        End Sub
    End Class

    Public Class OracleCommand
        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(fncCommand().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return fncCommand().ExecuteNonQuery()
        End Function

        ''' <summary>:NAME outside quotes becomes MySqlConnector's @NAME.</summary>
        Friend Function fncCommand() As MySqlCommand
            ' Oracle reads (+) itself, whereas here a query with (+) works only as a
            ' comma-separated FROM list followed by WHERE, the shape fncOuterJoin parses.
            Dim strPart() As String = fncOuterJoin(CommandText).Split("'"c)
            For i As Integer = 0 To strPart.Length - 1 Step 2
                strPart(i) = Regex.Replace(strPart(i), ":(\w+)", "@$1")
            Next
            Dim cmd As New MySqlCommand(String.Join("'", strPart), Connection.mcnn)
            For Each kvp As KeyValuePair(Of String, Object) In Parameters
                cmd.Parameters.AddWithValue("@" & kvp.Key, kvp.Value)
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Each table whose columns carry (+) is LEFT JOINed with those conditions as its ON clause;
        ''' the other tables are CROSS JOINed, and the other conditions stay in WHERE.
        ''' </summary>
        Friend Shared Function fncOuterJoin(ByVal strSQL As String) As String
            If Not strSQL.Contains("(+)") Then Return strSQL
            Dim m As Match = Regex.Match(strSQL, "^(.*?\bFROM\b)(.*?)\bWHERE\b(.*?)(\bORDER\s+BY\b.*)?$",
                                         RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim dicOn As New Dictionary(Of String, List(Of String))
            Dim lstWhere As New List(Of String)
            Dim strCond As String = Nothing
            For Each strPart As String In Regex.Split(m.Groups(3).Value, "\bAND\b", RegexOptions.IgnoreCase)
                strCond = If(strCond Is Nothing, strPart, strCond & " AND " & strPart)
                If strCond.Count(Function(c) c = "("c) <> strCond.Count(Function(c) c = ")"c) Then Continue For
                Dim mAlias As Match = Regex.Match(strCond, "(\w+)\.\w+\s*\(\+\)")
                If mAlias.Success Then
                    If Not dicOn.ContainsKey(mAlias.Groups(1).Value) Then dicOn(mAlias.Groups(1).Value) = New List(Of String)
                    dicOn(mAlias.Groups(1).Value).Add(strCond.Replace("(+)", ""))
                Else
                    lstWhere.Add(strCond)
                End If
                strCond = Nothing
            Next
            Dim lstInner As New List(Of String)
            Dim strOuter As String = ""
            For Each strTable As String In m.Groups(2).Value.Split(","c).Select(Function(s) s.Trim())
                Dim strAlias As String = strTable.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Last()
                If dicOn.ContainsKey(strAlias) Then
                    strOuter &= " LEFT JOIN " & strTable & " ON " & String.Join(" AND ", dicOn(strAlias))
                Else
                    lstInner.Add(strTable)
                End If
            Next
            Return m.Groups(1).Value & " " & String.Join(" CROSS JOIN ", lstInner) & strOuter &
                   " WHERE " & String.Join(" AND ", lstWhere) & " " & m.Groups(4).Value
        End Function
    End Class

    Public Class OracleDataReader
        Private ReadOnly mrdr As MySqlDataReader

        Friend Sub New(ByVal rdr As MySqlDataReader)
            mrdr = rdr
        End Sub

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Return mrdr(intIndex)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property

        Public Function Read() As Boolean
            Return mrdr.Read()
        End Function

        Public Function GetValues(ByVal objValues() As Object) As Integer
            Return mrdr.GetValues(objValues)
        End Function

        Public Sub Close()
            mrdr.Close()
        End Sub
    End Class

    Public Class OracleDataAdapter
        Public ReadOnly Property SelectCommand As OracleCommand

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            SelectCommand = New OracleCommand(strSQL, cnn)
        End Sub

        Public Function Fill(ByVal dtb As DataTable) As Integer
            Using adp As New MySqlDataAdapter(SelectCommand.fncCommand())
                Return adp.Fill(dtb)
            End Using
        End Function
    End Class
End Namespace
