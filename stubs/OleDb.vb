' Stand-in for System.Data.OleDb with the Jet 4.0 provider, which exists only on Windows (Mono's
' OleDb throws "not implemented"). It declares the same classes under the same full names, so the
' program's own types win over System.Data.dll's, with just the members the program calls. The
' work is handed to SQLite through Mono.Data.Sqlite: the Data Source of the connection string is
' the SQLite file, and Provider, Jet OLEDB:* keys and passwords are ignored. The Access SQL that
' the program sends is translated in JetSql, and results come back the way Jet gives them: Jet's
' column types, "Table.Column" names for duplicate columns, case-insensitive text.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Private db As SqliteConnection

        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ' Jet opens only an existing file; SQLite would create a new empty one, so that is checked.
        Public Sub Open()
            If db IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim sFile As String = JetSql.DataSource(ConnectionString)
            If Not File.Exists(sFile) Then Throw New FileNotFoundException("Could not find file '" & sFile & "'.", sFile)
            Dim cn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = sFile}.ConnectionString)
            cn.Open()
            db = cn
        End Sub

        Public Sub Close()
            If db IsNot Nothing Then db.Dispose()
            db = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Function Live() As SqliteConnection
            If db Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Return db
        End Function

        ' Only OleDbSchemaGuid.Tables is asked for: one row per user table, restricted by the
        ' table name (index 2) and the type (index 3), which is "TABLE" for all of them here.
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim t As New DataTable("Tables")
            For Each sCol As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                t.Columns.Add(sCol, GetType(String))
            Next
            Dim r(3) As Object
            If restrictions IsNot Nothing Then Array.Copy(restrictions, r, Math.Min(4, restrictions.Length))
            Using c As New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name", Live())
                Using rd As SqliteDataReader = c.ExecuteReader()
                    Do While rd.Read()
                        Dim sName As String = rd.GetString(0)
                        If (r(2) Is Nothing OrElse String.Equals(CStr(r(2)), sName, StringComparison.OrdinalIgnoreCase)) AndAlso
                           (r(3) Is Nothing OrElse String.Equals(CStr(r(3)), "TABLE", StringComparison.OrdinalIgnoreCase)) Then
                            t.Rows.Add(DBNull.Value, DBNull.Value, sName, "TABLE")
                        End If
                    Loop
                End Using
            End Using
            Return t
        End Function
    End Class

    ' Jet binds parameters by position: the names given to AddWithValue are ignored.
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub

        Public Sub Clear()
            Values.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim c As New SqliteCommand(JetSql.Translate(CommandText), Connection.Live())
            For Each v As Object In Parameters.Values
                c.Parameters.Add(New SqliteParameter With {.Value = JetSql.ToSqlite(v)})
            Next
            Return c
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = Prepare()
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim c As SqliteCommand = Prepare()
            Return New OleDbDataReader(c, c.ExecuteReader())
        End Function

        Public Function ExecuteScalar() As Object
            Using rd As OleDbDataReader = ExecuteReader()
                Return If(rd.Read(), rd(0), Nothing)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Private ReadOnly cmd As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            cmd = selectCommand
        End Sub

        ' As in ADO.NET, a closed connection is opened for the fill and closed again; an open one
        ' stays open.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim bOpened As Boolean = cmd.Connection IsNot Nothing AndAlso cmd.Connection.State = ConnectionState.Closed
            If bOpened Then cmd.Connection.Open()
            Try
                Using rd As OleDbDataReader = cmd.ExecuteReader()
                    Return rd.FillTable(dataTable)
                End Using
            Finally
                If bOpened Then cmd.Connection.Close()
            End Try
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            If Not dataSet.Tables.Contains(srcTable) Then dataSet.Tables.Add(srcTable)
            Return Fill(dataSet.Tables(srcTable))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly cmd As SqliteCommand
        Private ReadOnly rd As SqliteDataReader
        Private ReadOnly names() As String, decls() As String, types() As Type

        Friend Sub New(ByVal c As SqliteCommand, ByVal r As SqliteDataReader)
            cmd = c
            rd = r
            Dim n As Integer = r.FieldCount
            ReDim names(n - 1), decls(n - 1), types(n - 1)
            For i As Integer = 0 To n - 1
                names(i) = r.GetName(i)
                decls(i) = If(r.GetDataTypeName(i), "")
                types(i) = JetSql.JetType(decls(i))
            Next
            ' Jet keeps the bare name unless it occurs twice, then names it "Table.Column" (e.g.
            ' [Patient.Unique ID]); anything still repeated gets a number as in ADO.NET.
            Dim bare() As String = CType(names.Clone(), String())
            Dim dups = bare.GroupBy(Function(s) s, StringComparer.OrdinalIgnoreCase).Where(Function(g) g.Count() > 1).Select(Function(g) g.Key).ToList()
            If dups.Count > 0 Then
                Dim st As DataTable = r.GetSchemaTable()
                For i As Integer = 0 To n - 1
                    Dim sTable As String = Convert.ToString(st.Rows(i)("BaseTableName"))
                    If dups.Contains(bare(i), StringComparer.OrdinalIgnoreCase) AndAlso sTable <> "" Then names(i) = sTable & "." & bare(i)
                Next
            End If
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To n - 1
                Dim sTry As String = names(i)
                Dim k As Integer = 0
                Do While seen.Contains(sTry)
                    k += 1
                    sTry = names(i) & k
                Loop
                seen.Add(sTry)
                names(i) = sTry
            Next
        End Sub

        Public Function Read() As Boolean
            Return rd.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return JetSql.ToJet(RawValue(index), types(index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim i As Integer = Array.FindIndex(names, Function(s) String.Equals(s, name, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException(name)
                Return Item(i)
            End Get
        End Property

        Private Function RawValue(ByVal i As Integer) As Object
            Try
                Return rd.GetValue(i)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Return DBNull.Value
            End Try
        End Function

        ' ColumnSize is the declared length (TEXT(255) or varchar(255) gives 255), as Jet reports it.
        Public Function GetSchemaTable() As DataTable
            Dim t As New DataTable("SchemaTable")
            t.Columns.Add("ColumnName", GetType(String))
            t.Columns.Add("ColumnOrdinal", GetType(Integer))
            t.Columns.Add("ColumnSize", GetType(Integer))
            t.Columns.Add("DataType", GetType(Type))
            For i As Integer = 0 To names.Length - 1
                t.Rows.Add(names(i), i, JetSql.JetSize(decls(i), types(i)), If(types(i), rd.GetFieldType(i)))
            Next
            Return t
        End Function

        ' Reads all rows into the table the way DataAdapter.Fill does: missing columns are added
        ' in result order, typed by the declared column type (or by the values of an expression).
        Friend Function FillTable(ByVal t As DataTable) As Integer
            Dim rows As New List(Of Object())
            Do While rd.Read()
                Dim v(names.Length - 1) As Object
                For i As Integer = 0 To names.Length - 1
                    v(i) = RawValue(i)
                Next
                rows.Add(v)
            Loop
            Dim map(names.Length - 1) As Integer
            For i As Integer = 0 To names.Length - 1
                Dim k As Integer = i
                Dim ty As Type = If(types(i), JetSql.ValueType(rows.Select(Function(r) r(k))))
                If types(i) Is Nothing Then types(i) = ty
                If Not t.Columns.Contains(names(i)) Then t.Columns.Add(names(i), ty)
                map(i) = t.Columns.IndexOf(names(i))
            Next
            t.BeginLoadData()
            For Each v As Object() In rows
                Dim vals(t.Columns.Count - 1) As Object
                For i As Integer = 0 To names.Length - 1
                    vals(map(i)) = JetSql.ToJet(v(i), types(i))
                Next
                t.LoadDataRow(vals, True)
            Next
            t.EndLoadData()
            Return rows.Count
        End Function

        Public Sub Close()
            rd.Close()
            cmd.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ' Jet's text comparison: case-insensitive for =, ORDER BY and DISTINCT on text columns, which
    ' the schemas and JetSql's CREATE/ALTER TABLE declare COLLATE NOCASE. SQLite's own NOCASE folds
    ' ASCII only; this one also folds umlauts and sorts them beside their base letters.
    <SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
    Friend Class JetNoCase
        Inherits SqliteFunction
        Public Overrides Function Compare(ByVal a As String, ByVal b As String) As Integer
            Dim n As Integer = CultureInfo.InvariantCulture.CompareInfo.Compare(a, b, CompareOptions.IgnoreCase)
            Return If(n <> 0, n, String.Compare(a, b, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ' Jet's InStr(a, b) ignores case; SQLite's instr does not. Null in, Null out.
    <SqliteFunction(Name:="INSTR", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetInStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If args(0) Is Nothing OrElse args(1) Is Nothing OrElse IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
            Return Convert.ToString(args(0), CultureInfo.InvariantCulture).IndexOf(Convert.ToString(args(1), CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase) + 1
        End Function
    End Class

    ' Connection strings, Jet types and the Access SQL dialect.
    Friend NotInheritable Class JetSql
        Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetNoCase))
            SqliteFunction.RegisterFunction(GetType(JetInStr))
        End Sub

        ' The Data Source value, "double-quoted", 'single-quoted' or bare; on Linux "\" becomes
        ' "/" and each part of the path is matched without regard to case, as on Windows.
        Friend Shared Function DataSource(ByVal connectionString As String) As String
            Dim m As Match = Regex.Match(If(connectionString, ""), "(?:^|;)\s*Data Source\s*=\s*(?:""((?:[^""]|"""")*)""|'((?:[^']|'')*)'|([^;]*))", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("The connection string has no Data Source.")
            Dim s As String = If(m.Groups(1).Success, m.Groups(1).Value.Replace("""""", """"), If(m.Groups(2).Success, m.Groups(2).Value.Replace("''", "'"), m.Groups(3).Value.Trim()))
            If Path.DirectorySeparatorChar = "/"c Then s = ResolvePath(Regex.Replace(s.Replace("\"c, "/"c), "/{2,}", "/"))
            Return s
        End Function

        Private Shared Function ResolvePath(ByVal p As String) As String
            If File.Exists(p) OrElse Directory.Exists(p) Then Return p
            Dim sDir As String = Path.GetDirectoryName(p)
            If String.IsNullOrEmpty(sDir) OrElse sDir = p Then Return p
            sDir = ResolvePath(sDir)
            Dim sName As String = Path.GetFileName(p)
            If Directory.Exists(sDir) Then
                For Each e As String In Directory.EnumerateFileSystemEntries(sDir)
                    If String.Equals(Path.GetFileName(e), sName, StringComparison.OrdinalIgnoreCase) Then Return e
                Next
            End If
            Return Path.Combine(sDir, sName)
        End Function

        ' The .NET type Jet returns for a declared column type (Long = Int32); Nothing when there
        ' is none (an expression), and then the values decide.
        Friend Shared Function JetType(ByVal decl As String) As Type
            Dim s As String = Regex.Replace(decl.ToUpperInvariant(), "\(.*$", "").Trim()
            Select Case s
                Case "" : Return Nothing
                Case "BIT", "YESNO", "BOOLEAN", "BOOL", "LOGICAL" : Return GetType(Boolean)
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP" : Return GetType(DateTime)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC" : Return GetType(Decimal)
                Case "DOUBLE", "FLOAT", "REAL", "NUMBER" : Return GetType(Double)
                Case "SINGLE" : Return GetType(Single)
                Case "LONG", "INT", "INTEGER", "COUNTER", "AUTOINCREMENT" : Return GetType(Integer)
                Case "SMALLINT", "SHORT" : Return GetType(Short)
                Case "BYTE", "TINYINT" : Return GetType(Byte)
                Case Else : Return GetType(String)
            End Select
        End Function

        Friend Shared Function JetSize(ByVal decl As String, ByVal t As Type) As Integer
            Dim m As Match = Regex.Match(decl, "\(\s*(\d+)")
            If m.Success Then Return CInt(m.Groups(1).Value)
            If t Is GetType(String) Then Return If(Regex.IsMatch(decl, "^\s*(TEXT|VARCHAR|CHAR)\s*$", RegexOptions.IgnoreCase), 255, 536870910)
            If t Is GetType(Boolean) OrElse t Is GetType(Short) Then Return 2
            If t Is GetType(Integer) OrElse t Is GetType(Single) Then Return 4
            If t Is GetType(Byte) Then Return 1
            Return 8
        End Function

        ' The type of an expression column: 64-bit integers that fit come back as Int32 (Jet's
        ' Long, e.g. COUNT(*)); mixed types give Object, all Null gives String.
        Friend Shared Function ValueType(ByVal values As IEnumerable(Of Object)) As Type
            Dim found = values.Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).Select(Function(v) v.GetType()).Distinct().ToList()
            If found.Count = 0 Then Return GetType(String)
            If found.Count > 1 Then Return GetType(Object)
            If found(0) Is GetType(Long) AndAlso values.All(Function(v) v Is Nothing OrElse IsDBNull(v) OrElse (CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue)) Then Return GetType(Integer)
            Return found(0)
        End Function

        ' A Jet Yes/No field is never Null: Null reads as False.
        Friend Shared Function ToJet(ByVal v As Object, ByVal t As Type) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return If(t Is GetType(Boolean), CObj(False), DBNull.Value)
            If t Is Nothing Then
                If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                Return v
            End If
            If v.GetType() Is t OrElse t Is GetType(Object) Then Return v
            Try
                If t Is GetType(Boolean) Then
                    If TypeOf v Is String Then
                        Dim s As String = CStr(v).Trim()
                        Dim d As Double
                        If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d <> 0
                        Return s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("yes", StringComparison.OrdinalIgnoreCase)
                    End If
                    Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
                End If
                If t Is GetType(DateTime) Then
                    If TypeOf v Is String Then Return ParseDate(CStr(v), False)
                    Return DateTime.FromOADate(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                End If
                Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Return DBNull.Value
            End Try
        End Function

        Friend Shared Function ToSqlite(ByVal v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
            Return v
        End Function

        ' Jet date literals are month first (#12/31/2020#, #12/31/2020 14:30:00#); a time alone
        ' (#14:30#) is on Jet's day zero, 30 December 1899.
        Private Shared ReadOnly DateFormats As String() = {"M/d/yyyy", "M/d/yyyy H:mm", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm tt", "M/d/yyyy h:mm:ss tt",
            "yyyy-M-d", "yyyy-M-d H:mm", "yyyy-M-d H:mm:ss", "yyyy-M-d H:mm:ss.FFFFFFF", "yyyy-M-ddTH:mm:ss", "yyyy-M-ddTH:mm:ss.FFFFFFF", "H:mm", "H:mm:ss", "h:mm tt", "h:mm:ss tt", "M/d/yy"}

        Private Shared Function ParseDate(ByVal s As String, ByVal bLiteral As Boolean) As Object
            Dim d As DateTime
            s = s.Trim()
            If Not DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault Or DateTimeStyles.AllowWhiteSpaces, d) Then
                If bLiteral Then Throw New FormatException("Syntax error in date in query expression '#" & s & "#'.")
                Return DBNull.Value
            End If
            If d.Year = 1 Then d = New DateTime(1899, 12, 30).Add(d.TimeOfDay)
            Return d
        End Function

        ' Translates Access SQL to SQLite: "text" and #date# literals, DELETE * FROM and
        ' DELETE t.* FROM t INNER JOIN ..., IsNull(x), Left$(x, n), ALTER TABLE ... ADD a, b and
        ' case-insensitive text columns in CREATE/ALTER TABLE. Instr is JetInStr; [names],
        ' ? parameters, RIGHT JOIN and nested joins are SQLite already.
        Friend Shared Function Translate(ByVal sql As String) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                    Dim close As Char = If(ch = "["c, "]"c, ch)
                    Dim j As Integer = i + 1
                    Dim body As New StringBuilder
                    Do While j < sql.Length
                        If sql(j) = close Then
                            If close <> "]"c AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = close Then
                                body.Append(close)
                                j += 2
                                Continue Do
                            End If
                            Exit Do
                        End If
                        body.Append(sql(j))
                        j += 1
                    Loop
                    If ch = "["c Then
                        sb.Append("[").Append(body).Append("]")
                    Else
                        sb.Append("'").Append(body.ToString().Replace("'", "''")).Append("'")
                    End If
                    i = j + 1
                ElseIf ch = "#"c AndAlso sql.IndexOf("#"c, i + 1) > i Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    sb.Append("'").Append(CDate(ParseDate(sql.Substring(i + 1, j - i - 1), True)).ToString(DateFormat, CultureInfo.InvariantCulture)).Append("'")
                    i = j + 1
                Else
                    sb.Append(ch)
                    i += 1
                End If
            Loop
            Dim s As String = sb.ToString().Trim()
            Dim m As Match

            ' IsNull(x) -> ((x) IS NULL); Left$(x, n) -> substr, compared as Jet compares text.
            Do
                m = Regex.Match(Mask(s), "\bIsNull\s*\(", RegexOptions.IgnoreCase)
                If Not m.Success Then Exit Do
                Dim e As Integer = CloseParen(s, m.Index + m.Length - 1)
                s = s.Substring(0, m.Index) & "((" & s.Substring(m.Index + m.Length, e - m.Index - m.Length) & ") IS NULL)" & s.Substring(e + 1)
            Loop
            Do
                m = Regex.Match(Mask(s), "\bLeft\$\s*\(", RegexOptions.IgnoreCase)
                If Not m.Success Then Exit Do
                Dim e As Integer = CloseParen(s, m.Index + m.Length - 1)
                Dim args As List(Of String) = SplitTop(s.Substring(m.Index + m.Length, e - m.Index - m.Length))
                s = s.Substring(0, m.Index) & "(substr(" & args(0) & ", 1, " & args(args.Count - 1) & ") COLLATE NOCASE)" & s.Substring(e + 1)
            Loop

            Dim sMask As String = Mask(s)
            ' DELETE * FROM t and DELETE t.* FROM t [INNER JOIN ...] [WHERE ...]
            m = Regex.Match(sMask, "^DELETE\s*\*\s*FROM\b", RegexOptions.IgnoreCase)
            If m.Success Then Return "DELETE FROM" & s.Substring(m.Length)
            m = Regex.Match(sMask, "^DELETE\s+(\[[^\]]*\]|\w+)\.\*\s+FROM\s+", RegexOptions.IgnoreCase)
            If m.Success Then
                Dim sTable As String = s.Substring(m.Groups(1).Index, m.Groups(1).Length)
                Return "DELETE FROM " & sTable & " WHERE rowid IN (SELECT " & sTable & ".rowid FROM " & s.Substring(m.Length).TrimEnd(";"c, " "c) & ")"
            End If
            ' CREATE TABLE t (a ..., b ...) and ALTER TABLE t ADD [COLUMN] a ..., b ... (one ALTER
            ' per column in SQLite).
            m = Regex.Match(sMask, "^CREATE\s+TABLE\s+(\[[^\]]*\]|\w+)\s*\(", RegexOptions.IgnoreCase)
            If m.Success Then
                Dim e As Integer = CloseParen(s, m.Index + m.Length - 1)
                Return s.Substring(0, m.Length) & String.Join(", ", SplitTop(s.Substring(m.Length, e - m.Length)).Select(AddressOf ColumnDef)) & s.Substring(e)
            End If
            m = Regex.Match(sMask, "^ALTER\s+TABLE\s+(\[[^\]]*\]|\w+)\s+ADD\s+(COLUMN\s+)?", RegexOptions.IgnoreCase)
            If m.Success Then
                Dim sHead As String = "ALTER TABLE " & s.Substring(m.Groups(1).Index, m.Groups(1).Length) & " ADD COLUMN "
                Return String.Join("; ", SplitTop(s.Substring(m.Length).TrimEnd(";"c, " "c)).Select(Function(c) sHead & ColumnDef(c)))
            End If
            Return s
        End Function

        ' A column of a text type gets Jet's case-insensitive collation; Memo becomes TEXT (in
        ' SQLite a MEMO column would turn numeric-looking text into numbers).
        Private Shared Function ColumnDef(ByVal def As String) As String
            Dim m As Match = Regex.Match(Mask(def), "^\s*(\[[^\]]*\]|\w+)\s+(\w+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return def.Trim()
            Dim sType As String = m.Groups(2).Value.ToUpperInvariant()
            If sType = "MEMO" OrElse sType = "LONGTEXT" Then def = def.Substring(0, m.Groups(2).Index) & "TEXT" & def.Substring(m.Groups(2).Index + m.Groups(2).Length)
            If Regex.IsMatch(sType, "CHAR|TEXT|MEMO|STRING") AndAlso Not Regex.IsMatch(Mask(def), "\bCOLLATE\b", RegexOptions.IgnoreCase) Then def = def.TrimEnd() & " COLLATE NOCASE"
            Return def.Trim()
        End Function

        ' The SQL with the insides of '...' and [...] blanked out, so that the patterns above see
        ' only the statement's own words, at the same positions.
        Private Shared Function Mask(ByVal s As String) As String
            Dim c As Char() = s.ToCharArray()
            Dim close As Char = Nothing
            For i As Integer = 0 To c.Length - 1
                If close <> Nothing Then
                    If c(i) = close Then
                        close = Nothing
                    Else
                        c(i) = "_"c
                    End If
                ElseIf c(i) = "'"c Then
                    close = "'"c
                ElseIf c(i) = "["c Then
                    close = "]"c
                End If
            Next
            Return New String(c)
        End Function

        Private Shared Function CloseParen(ByVal s As String, ByVal open As Integer) As Integer
            Dim sMask As String = Mask(s)
            Dim depth As Integer = 0
            For i As Integer = open To sMask.Length - 1
                If sMask(i) = "("c Then depth += 1
                If sMask(i) = ")"c Then depth -= 1
                If depth = 0 Then Return i
            Next
            Throw New FormatException("Missing ) in query expression '" & s & "'.")
        End Function

        ' Splits at the commas that are not inside brackets, quotes or parentheses.
        Private Shared Function SplitTop(ByVal s As String) As List(Of String)
            Dim sMask As String = Mask(s)
            Dim parts As New List(Of String)
            Dim depth As Integer = 0, start As Integer = 0
            For i As Integer = 0 To sMask.Length - 1
                If sMask(i) = "("c Then depth += 1
                If sMask(i) = ")"c Then depth -= 1
                If sMask(i) = ","c AndAlso depth = 0 Then
                    parts.Add(s.Substring(start, i - start).Trim())
                    start = i + 1
                End If
            Next
            parts.Add(s.Substring(start).Trim())
            Return parts
        End Function
    End Class

End Namespace
