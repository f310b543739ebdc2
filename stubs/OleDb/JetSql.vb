' Stand-in for the Jet (and SQLOLEDB) SQL dialect on SQLite: rewrites only what the console's SQL
' and its Jet DDL scripts use and SQLite reads otherwise, and maps declared column types back to the
' .NET types the Jet provider returns.
'   #yyyy/MM/dd HH:mm:ss#  ->  'yyyy/MM/dd HH:mm:ss' (dates are stored as text in that form)
'   Now() / getdate()      ->  local time in the same form;  "text" -> 'text' (Jet)
'   a / b                  ->  a *1.0/ b (Jet divides in floating point)
'   UPDATE T SET T.[c] =   ->  UPDATE T SET [c] =
'   CREATE TABLE / ALTER TABLE ADD: Jet types -> SQLite declared types; text columns COLLATE NOCASE;
'     COUNTER -> INTEGER PRIMARY KEY AUTOINCREMENT (beside another primary key: INTEGER numbered by a trigger)
'   CREATE INDEX i ON t (...) WITH PRIMARY -> CREATE UNIQUE INDEX [t_i] ...; DROP INDEX i ON t -> DROP INDEX [t_i]
Imports System.Collections.Generic
Imports System.Globalization

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        Public Const DateFormat As String = "yyyy/MM/dd HH:mm:ss"
        Public Const MemoSize As Integer = 536870910
        Private Const NowSql As String = "(strftime('%Y/%m/%d %H:%M:%S','now','localtime'))"

        Public Function Translate(ByVal sql As String, ByVal jet As Boolean) As String
            Dim t As List(Of String) = Tokenize(sql)
            For i As Integer = 0 To t.Count - 1
                Dim tok As String = t(i)
                If tok.StartsWith("#") AndAlso tok.Length > 1 Then
                    t(i) = DateLiteral(tok.Substring(1, tok.Length - 2))
                ElseIf jet AndAlso tok.StartsWith("""") Then
                    t(i) = "'" & tok.Substring(1, tok.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
                ElseIf jet AndAlso tok = "/" Then
                    t(i) = "*1.0/"
                ElseIf IsWord(tok) AndAlso (Eq(tok, "Now") OrElse Eq(tok, "getdate")) Then
                    Dim open As Integer = NextSig(t, i)
                    Dim close As Integer = NextSig(t, open)
                    If open < t.Count AndAlso t(open) = "(" AndAlso close < t.Count AndAlso t(close) = ")" Then
                        t(i) = NowSql
                        For k As Integer = i + 1 To close
                            t(k) = ""
                        Next
                    End If
                End If
            Next
            t.RemoveAll(Function(s) s.Length = 0)

            Dim s0 As Integer = NextSig(t, -1)
            Dim s1 As Integer = NextSig(t, s0)
            Dim s2 As Integer = NextSig(t, s1)
            If s1 >= t.Count Then Return String.Concat(t)
            Dim first As String = t(s0).ToUpperInvariant()
            Dim second As String = t(s1).ToUpperInvariant()
            If first = "UPDATE" Then
                StripSetQualifiers(t, Unbracket(t(s1)))
            ElseIf first = "CREATE" AndAlso second = "TABLE" Then
                Return CreateTable(t, s2)
            ElseIf first = "ALTER" AndAlso second = "TABLE" Then
                Return AlterTable(t, s2)
            ElseIf first = "CREATE" AndAlso (second = "INDEX" OrElse second = "UNIQUE") Then
                Return CreateIndex(t, s1)
            ElseIf first = "DROP" AndAlso second = "INDEX" Then
                Return DropIndex(t, s2)
            End If
            Return String.Concat(t)
        End Function

        ''' <summary>For CREATE VIEW name AS body: the name and the body; False for other statements.</summary>
        Public Function IsCreateView(ByVal sql As String, ByRef name As String, ByRef body As String) As Boolean
            Dim t As List(Of String) = Tokenize(sql)
            Dim s0 As Integer = NextSig(t, -1), s1 As Integer = NextSig(t, s0)
            Dim s2 As Integer = NextSig(t, s1), s3 As Integer = NextSig(t, s2)
            If s3 >= t.Count OrElse Not Eq(t(s0), "CREATE") OrElse Not Eq(t(s1), "VIEW") OrElse Not Eq(t(s3), "AS") Then Return False
            name = Unbracket(t(s2))
            body = String.Concat(t.GetRange(s3 + 1, t.Count - s3 - 1)).Trim().TrimEnd(";"c)
            Return True
        End Function

        ''' <summary>For DROP VIEW name: the name; False for other statements.</summary>
        Public Function IsDropView(ByVal sql As String, ByRef name As String) As Boolean
            Dim t As List(Of String) = Tokenize(sql)
            Dim s0 As Integer = NextSig(t, -1), s1 As Integer = NextSig(t, s0), s2 As Integer = NextSig(t, s1)
            If s2 >= t.Count OrElse Not Eq(t(s0), "DROP") OrElse Not Eq(t(s1), "VIEW") Then Return False
            name = Unbracket(t(s2))
            Return True
        End Function

        ''' <summary>The .NET type and ColumnSize the Jet provider reports for an SQLite declared type; Nothing when undeclared.</summary>
        Public Function ColumnType(ByVal declared As String, ByRef size As Integer) As Type
            Dim d As String = If(declared, "").Trim().ToUpperInvariant()
            Dim n As Integer = -1
            Dim p As Integer = d.IndexOf("("c)
            If p >= 0 Then
                Dim args As String = d.Substring(p + 1).TrimEnd(")"c).Split(","c)(0).Trim()
                If Not Integer.TryParse(args, n) Then n = -1
                d = d.Substring(0, p).Trim()
            End If
            Select Case d
                Case "" : size = 0 : Return Nothing
                Case "INTEGER", "INT", "LONG", "COUNTER", "AUTOINCREMENT", "INTEGER4", "MEDIUMINT" : size = 4 : Return GetType(Int32)
                Case "SMALLINT", "SHORT", "INTEGER2" : size = 2 : Return GetType(Int16)
                Case "TINYINT", "BYTE", "INTEGER1" : size = 1 : Return GetType(Byte)
                Case "BIGINT" : size = 8 : Return GetType(Int64)
                Case "BIT", "YESNO", "LOGICAL", "BOOLEAN" : size = 2 : Return GetType(Boolean)
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP", "SMALLDATETIME" : size = 8 : Return GetType(DateTime)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC", "DEC" : size = 16 : Return GetType(Decimal)
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "IEEEDOUBLE" : size = 8 : Return GetType(Double)
                Case "SINGLE", "REAL", "FLOAT4", "IEEESINGLE" : size = 4 : Return GetType(Single)
                Case "BLOB", "BINARY", "VARBINARY", "LONGBINARY", "IMAGE", "OLEOBJECT" : size = If(n > 0, n, 1073741823) : Return GetType(Byte())
                Case "GUID", "UNIQUEIDENTIFIER" : size = 16 : Return GetType(Guid)
                Case "LONGTEXT", "MEMO", "NTEXT", "LONGCHAR", "NOTE", "CLOB" : size = MemoSize : Return GetType(String)
                Case Else : size = If(n > 0, n, 255) : Return GetType(String)
            End Select
        End Function

        ''' <summary>A stored value as the given .NET type (dates read from their text form); DBNull when it does not convert.</summary>
        Public Function ConvertValue(ByVal value As Object, ByVal target As Type) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            If target Is Nothing OrElse value.GetType() Is target Then Return value
            Try
                If target Is GetType(DateTime) Then
                    If TypeOf value Is String Then Return ParseDate(CStr(value))
                    Return Convert.ToDateTime(value, CultureInfo.InvariantCulture)
                ElseIf target Is GetType(Boolean) Then
                    If TypeOf value Is String Then Return Boolean.Parse(CStr(value))
                    Return Convert.ToDouble(value, CultureInfo.InvariantCulture) <> 0
                ElseIf target Is GetType(Guid) Then
                    Return New Guid(CStr(value))
                ElseIf target Is GetType(Byte()) Then
                    Return Text.Encoding.UTF8.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                ElseIf target Is GetType(String) AndAlso TypeOf value Is Byte() Then
                    Return Text.Encoding.UTF8.GetString(CType(value, Byte()))
                End If
                Return Convert.ChangeType(value, target, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return DBNull.Value
            End Try
        End Function

        Public Function ParseDate(ByVal text As String) As Object
            Dim formats As String() = {DateFormat, "yyyy-MM-dd HH:mm:ss", "yyyy/M/d H:m:s", "yyyy-M-d H:m:s", "yyyy-MM-ddTHH:mm:ss",
                                       "yyyy/M/d", "yyyy-M-d", "M/d/yyyy H:m:s", "M/d/yyyy"}
            Dim d As DateTime
            If DateTime.TryParseExact(text.Trim(), formats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            If DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            ' This last attempt reads the text in the current culture, whereas Jet reads date
            ' literals in US order whatever the locale.
            If DateTime.TryParse(text, d) Then Return d
            Return DBNull.Value
        End Function

        Private Function DateLiteral(ByVal text As String) As String
            Dim d As Object = ParseDate(text)
            If TypeOf d Is DateTime Then Return "'" & CDate(d).ToString(DateFormat, CultureInfo.InvariantCulture) & "'"
            ' A date literal that does not parse becomes a plain string here, where Jet rejects
            ' the statement with a syntax error in the date.
            Return "'" & text & "'"
        End Function

        ' ---- DDL ----

        Private Function CreateTable(ByVal t As List(Of String), ByVal nameAt As Integer) As String
            Dim open As Integer = t.IndexOf("(", nameAt)
            If open < 0 Then Return String.Concat(t)
            Dim close As Integer = Matching(t, open)
            Dim items As List(Of List(Of String)) = SplitItems(t, open + 1, close)
            Dim otherKey As Boolean = False
            For Each item As List(Of String) In items
                Dim joined As String = String.Concat(item).ToUpperInvariant()
                If joined.Contains("PRIMARY") AndAlso Not IsCounter(item) Then otherKey = True
            Next
            Dim parts As New List(Of String)
            Dim triggers As String = ""
            Dim table As String = Unbracket(t(nameAt))
            For Each item As List(Of String) In items
                parts.Add(ColumnDef(item, Not otherKey))
                If otherKey AndAlso IsCounter(item) Then
                    ' A counter beside another primary key is numbered by a trigger.
                    Dim col As String = Unbracket(item(NextSig(item, -1)))
                    ' The trigger takes the current maximum plus one, so deleting the highest row
                    ' lets its number be handed out again. A Jet AutoNumber keeps counting up
                    ' instead.
                    triggers &= String.Format("; CREATE TRIGGER [{0}_{1}_counter] AFTER INSERT ON [{0}] FOR EACH ROW WHEN new.[{1}] IS NULL " &
                                              "BEGIN UPDATE [{0}] SET [{1}] = (SELECT IFNULL(MAX([{1}]), 0) + 1 FROM [{0}]) WHERE _rowid_ = new._rowid_; END", table, col)
                End If
            Next
            Return String.Concat(t.GetRange(0, open + 1)) & String.Join(",", parts) & String.Concat(t.GetRange(close, t.Count - close)).TrimEnd().TrimEnd(";"c) & triggers
        End Function

        Private Function AlterTable(ByVal t As List(Of String), ByVal nameAt As Integer) As String
            Dim a As Integer = NextSig(t, nameAt)
            If a >= t.Count OrElse Not Eq(t(a), "ADD") Then Return String.Concat(t)
            Dim c As Integer = NextSig(t, a)
            If c < t.Count AndAlso Eq(t(c), "COLUMN") Then a = c
            Dim def As List(Of String) = t.GetRange(a + 1, t.Count - a - 1)
            ' A COUNTER or IDENTITY column added this way is mapped with counterIsKey False and
            ' gets no trigger, so it becomes a plain INTEGER whose values stay null. Jet instead
            ' numbers the new AutoNumber column.
            Return String.Concat(t.GetRange(0, a + 1)) & " " & ColumnDef(def, False)
        End Function

        Private Function CreateIndex(ByVal t As List(Of String), ByVal at As Integer) As String
            Dim unique As Boolean = Eq(t(at), "UNIQUE")
            If unique Then at = NextSig(t, at)
            Dim nameAt As Integer = NextSig(t, at)
            Dim onAt As Integer = NextSig(t, nameAt)
            Dim tableAt As Integer = NextSig(t, onAt)
            If tableAt >= t.Count OrElse Not Eq(t(onAt), "ON") Then Return String.Concat(t)
            Dim rest As New List(Of String)
            For i As Integer = tableAt + 1 To t.Count - 1
                ' Everything after WITH is dropped, and PRIMARY only makes the index unique. Jet
                ' instead makes the index the table's primary key, and its DISALLOW NULL option
                ' rejects rows with nulls in the indexed columns. Here that option has no effect.
                If Eq(t(i), "WITH") Then
                    For j As Integer = i + 1 To t.Count - 1
                        If Eq(t(j), "PRIMARY") Then unique = True
                    Next
                    Exit For
                End If
                rest.Add(t(i))
            Next
            Return "CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & IndexName(t(tableAt), t(nameAt)) & " ON " & t(tableAt) & String.Concat(rest)
        End Function

        Private Function DropIndex(ByVal t As List(Of String), ByVal nameAt As Integer) As String
            Dim onAt As Integer = NextSig(t, nameAt)
            Dim tableAt As Integer = NextSig(t, onAt)
            If tableAt >= t.Count OrElse Not Eq(t(onAt), "ON") Then Return String.Concat(t)
            Return "DROP INDEX " & IndexName(t(tableAt), t(nameAt))
        End Function

        ' Jet index names belong to their table, SQLite's to the whole file.
        Private Function IndexName(ByVal table As String, ByVal index As String) As String
            Return "[" & Unbracket(table) & "_" & Unbracket(index) & "]"
        End Function

        Private Function IsCounter(ByVal item As List(Of String)) As Boolean
            Dim sig As List(Of String) = item.FindAll(Function(s) s.Trim().Length > 0)
            If sig.Count < 2 Then Return False
            Dim type As String = sig(1).ToUpperInvariant()
            Return type = "COUNTER" OrElse type = "AUTOINCREMENT" OrElse sig.Exists(Function(s) Eq(s, "IDENTITY"))
        End Function

        ''' <summary>One column definition with its Jet type mapped; constraint items are kept as they are.</summary>
        Private Function ColumnDef(ByVal item As List(Of String), ByVal counterIsKey As Boolean) As String
            Dim nameAt As Integer = NextSig(item, -1)
            Dim typeAt As Integer = NextSig(item, nameAt)
            If typeAt >= item.Count Then Return String.Concat(item)
            Select Case item(nameAt).ToUpperInvariant()
                Case "CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK" : Return String.Concat(item)
            End Select
            Dim restAt As Integer = typeAt + 1
            Dim args As String = ""
            Dim a As Integer = NextSig(item, typeAt)
            If a < item.Count AndAlso item(a) = "(" Then
                Dim close As Integer = Matching(item, a)
                args = String.Concat(item.GetRange(a, close - a + 1))
                restAt = close + 1
            End If
            ' The rest of the definition, without Jet/SQL Server options SQLite lacks.
            Dim rest As New List(Of String)
            Dim i As Integer = restAt
            While i < item.Count
                ' The seed and increment of IDENTITY(seed, increment) are discarded, and a
                ' COUNTER's arguments are lost when its type becomes INTEGER. So numbering always
                ' starts at 1 and steps by 1, where Jet and SQL Server honour both values.
                If Eq(item(i), "IDENTITY") Then
                    Dim p As Integer = NextSig(item, i)
                    i = If(p < item.Count AndAlso item(p) = "(", Matching(item, p) + 1, i + 1)
                    Continue While
                ElseIf Eq(item(i), "WITH") Then
                    Dim p As Integer = NextSig(item, i)
                    If p < item.Count AndAlso (Eq(item(p), "COMPRESSION") OrElse Eq(item(p), "COMP")) Then
                        i = p + 1
                        Continue While
                    End If
                End If
                rest.Add(item(i))
                i += 1
            End While
            Dim restText As String = String.Concat(rest)
            Dim type As String
            Dim text As Boolean = False
            Select Case item(typeAt).ToUpperInvariant()
                Case "TEXT", "VARCHAR", "CHAR", "CHARACTER", "NVARCHAR", "NCHAR", "ALPHANUMERIC", "STRING"
                    ' SQLite does not enforce the declared length, so a longer value is stored
                    ' whole, where Jet refuses it as too large for the field.
                    type = "VARCHAR" & If(args.Length > 0, args, "(255)") : text = True
                Case "MEMO", "LONGTEXT", "LONGCHAR", "NOTE", "NTEXT" : type = "LONGTEXT" : text = True
                Case "LONG", "INT", "INTEGER", "INTEGER4" : type = "INTEGER"
                Case "SHORT", "SMALLINT", "INTEGER2" : type = "SMALLINT"
                Case "BYTE", "TINYINT", "INTEGER1" : type = "TINYINT"
                Case "BIT", "YESNO", "LOGICAL", "LOGICAL1", "BOOLEAN" : type = "BIT"
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP", "SMALLDATETIME" : type = "DATETIME"
                Case "CURRENCY", "MONEY" : type = "CURRENCY"
                Case "DECIMAL", "NUMERIC", "DEC" : type = "DECIMAL" & args
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "IEEEDOUBLE" : type = "DOUBLE"
                Case "SINGLE", "REAL", "FLOAT4", "IEEESINGLE" : type = "SINGLE"
                Case "BINARY", "VARBINARY", "LONGBINARY", "IMAGE", "OLEOBJECT", "GENERAL" : type = "BLOB"
                Case "GUID", "UNIQUEIDENTIFIER" : type = "GUID"
                Case Else : type = item(typeAt) & args
            End Select
            If IsCounter(item) Then
                If counterIsKey Then
                    restText = " PRIMARY KEY AUTOINCREMENT" & System.Text.RegularExpressions.Regex.Replace(restText, "(?i)\bPRIMARY\s+KEY\b", "")
                End If
                type = "INTEGER"
            End If
            If text AndAlso restText.IndexOf("COLLATE", StringComparison.OrdinalIgnoreCase) < 0 Then restText = " COLLATE NOCASE" & restText
            Return String.Concat(item.GetRange(0, typeAt)) & type & restText
        End Function

        Private Sub StripSetQualifiers(ByVal t As List(Of String), ByVal table As String)
            Dim depth As Integer = 0
            Dim inSet As Boolean = False
            Dim i As Integer = 0
            While i < t.Count
                If t(i) = "(" Then depth += 1
                If t(i) = ")" Then depth -= 1
                If depth = 0 AndAlso Eq(t(i), "SET") Then inSet = True
                If depth = 0 AndAlso Eq(t(i), "WHERE") Then Exit While
                If inSet AndAlso i + 1 < t.Count AndAlso t(i + 1) = "." AndAlso (IsWord(t(i)) OrElse t(i).StartsWith("[")) AndAlso Eq(Unbracket(t(i)), table) Then
                    t.RemoveRange(i, 2)
                    Continue While
                End If
                i += 1
            End While
        End Sub

        ' ---- tokens ----

        ''' <summary>Words, quoted strings, [names], #dates#, comments, runs of white space and single characters.</summary>
        Private Function Tokenize(ByVal sql As String) As List(Of String)
            Dim t As New List(Of String)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c Then
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "$"c)
                        j += 1
                    End While
                ElseIf Char.IsWhiteSpace(c) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                ElseIf c = "'"c OrElse c = """"c Then
                    While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then
                                j += 2
                                Continue While
                            End If
                            j += 1
                            Exit While
                        End If
                        j += 1
                    End While
                ElseIf c = "-"c AndAlso j < sql.Length AndAlso sql(j) = "-"c Then
                    Dim e As Integer = sql.IndexOf(vbLf, i)
                    j = If(e < 0, sql.Length, e)
                ElseIf c = "/"c AndAlso j < sql.Length AndAlso sql(j) = "*"c Then
                    Dim e As Integer = sql.IndexOf("*/", i + 2)
                    j = If(e < 0, sql.Length, e + 2)
                ElseIf c = "["c Then
                    Dim e As Integer = sql.IndexOf("]"c, i)
                    j = If(e < 0, sql.Length, e + 1)
                ElseIf c = "#"c Then
                    Dim e As Integer = sql.IndexOf("#"c, i + 1)
                    If e > i + 1 AndAlso System.Text.RegularExpressions.Regex.IsMatch(sql.Substring(i + 1, e - i - 1), "^[0-9/\-:. APMapm]+$") Then j = e + 1
                End If
                t.Add(sql.Substring(i, j - i))
                i = j
            End While
            Return t
        End Function

        Private Function SplitItems(ByVal t As List(Of String), ByVal from As Integer, ByVal upTo As Integer) As List(Of List(Of String))
            Dim items As New List(Of List(Of String))
            Dim current As New List(Of String)
            Dim depth As Integer = 0
            For i As Integer = from To upTo - 1
                If t(i) = "(" Then depth += 1
                If t(i) = ")" Then depth -= 1
                If t(i) = "," AndAlso depth = 0 Then
                    items.Add(current)
                    current = New List(Of String)
                Else
                    current.Add(t(i))
                End If
            Next
            items.Add(current)
            Return items
        End Function

        Private Function Matching(ByVal t As List(Of String), ByVal open As Integer) As Integer
            Dim depth As Integer = 0
            For i As Integer = open To t.Count - 1
                If t(i) = "(" Then depth += 1
                If t(i) = ")" Then
                    depth -= 1
                    If depth = 0 Then Return i
                End If
            Next
            Return t.Count - 1
        End Function

        Private Function NextSig(ByVal t As List(Of String), ByVal i As Integer) As Integer
            i += 1
            While i < t.Count AndAlso t(i).Trim().Length = 0
                i += 1
            End While
            Return i
        End Function

        Private Function IsWord(ByVal s As String) As Boolean
            Return s.Length > 0 AndAlso (Char.IsLetter(s(0)) OrElse s(0) = "_"c)
        End Function

        Private Function Eq(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function Unbracket(ByVal s As String) As String
            If s.StartsWith("[") AndAlso s.EndsWith("]") Then Return s.Substring(1, s.Length - 2)
            Return s
        End Function

    End Module

End Namespace
