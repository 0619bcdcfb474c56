' Part of the stand-in for the host's data source: maps the T-SQL forms that the plug-in's SQL uses to PostgreSQL
' (the rest - isnull, len, getdate, text "+", dbo.* - is in src/Database/schema.sql).
Imports System.Text
Imports System.Text.RegularExpressions

Namespace TORTERIO.XMLStructure
    Public Module SqlDialect
        Private ReadOnly s_Literal As New Regex("'(?:[^']|'')*'")
        Private ReadOnly s_TableVariable As New Regex("(?i)\bdeclare\s+@(\w+)\s+table\s*\(((?:[^()]|\([^()]*\))*)\)")
        Private ReadOnly s_ForXmlPath As New Regex("(?is)\(\s*select\s+((?:(?!\bselect\b).)+?)\s+from\s+((?:(?!\bselect\b).)+?)\s+for\s+xml\s+path\s*\(\s*''\s*\)\s*\)")
        Private ReadOnly s_Convert As New Regex("(?i)\bconvert\s*\(")

        Public Function Translate(ByVal sql As String) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            ' SET ARITHABORT only matters to SQL Server.
            sql = Regex.Replace(sql, "(?im)^\s*set\s+arithabort\s+\w+\s*;?", "")
            ' (select x + ';' from ... for xml path('')) joins the values into one string.
            sql = s_ForXmlPath.Replace(sql, "(select string_agg(($1)::text, '') from $2)")
            sql = TranslateConvert(sql)
            sql = TranslateTableVariables(sql)
            sql = OutsideLiterals(sql, AddressOf TranslateWords)
            Return TranslateUnionOrderBy(sql)
        End Function

        ''' <summary>Rewrites the parts of the text that are not string literals.</summary>
        Private Function OutsideLiterals(ByVal sql As String, ByVal map As Func(Of String, String)) As String
            Dim result As New StringBuilder()
            Dim pos As Integer = 0
            For Each m As Match In s_Literal.Matches(sql)
                result.Append(map(sql.Substring(pos, m.Index - pos))).Append(m.Value)
                pos = m.Index + m.Length
            Next
            Return result.Append(map(sql.Substring(pos))).ToString()
        End Function

        Private Function TranslateWords(ByVal part As String) As String
            ' [name] -> name (PostgreSQL folds it to lower case like the columns).
            part = Regex.Replace(part, "\[([A-Za-z_][A-Za-z0-9_]*)\]", "$1")
            ' SQL Server compares case-insensitively.
            part = Regex.Replace(part, "(?i)\blike\b", "ILIKE")
            part = Regex.Replace(part, "(?i)\bchar\s*\(\s*(\d+)\s*\)", "chr($1)")
            ' "itemidref=12and" - a number runs into the next keyword.
            part = Regex.Replace(part, "(?i)(?<![\w.])(\d+)(and|or)\b", "$1 $2")
            ' "=@name" would read as the operator "=@"
            part = Regex.Replace(part, "([=<>])@(\w)", "$1 @$2")
            ' column.value('xpath', 'type') on an xml column -> dbo.xml_value(column, 'xpath', 'type')
            part = Regex.Replace(part, "(?i)\b([A-Za-z_][\w.]*)\.value\s*\(\s*$", "dbo.xml_value($1, ")
            Return part
        End Function

        ''' <summary>convert(type, expr) -> cast(expr as type); an empty string converts to a NULL date.</summary>
        Private Function TranslateConvert(ByVal sql As String) As String
            Dim m As Match = s_Convert.Match(sql)
            While m.Success
                Dim comma As Integer = sql.IndexOf(","c, m.Index + m.Length)
                Dim close As Integer = MatchingParen(sql, m.Index + m.Length - 1)
                If comma < 0 OrElse close < 0 OrElse comma > close Then Exit While
                Dim type As String = Regex.Replace(sql.Substring(m.Index + m.Length, comma - m.Index - m.Length).Trim(), "(?i)^nvarchar", "varchar")
                Dim expr As String = sql.Substring(comma + 1, close - comma - 1).Trim()
                If type.Equals("date", StringComparison.OrdinalIgnoreCase) Then expr = "nullif(" & expr & ", '')"
                Dim replacement As String = "cast(" & expr & " as " & type & ")"
                sql = sql.Substring(0, m.Index) & replacement & sql.Substring(close + 1)
                m = s_Convert.Match(sql, m.Index + 5)
            End While
            Return sql
        End Function

        ''' <summary>
        ''' After a UNION, "order by def.liegid" names the column of the first select list by its position.
        ''' </summary>
        Private Function TranslateUnionOrderBy(ByVal sql As String) As String
            Dim top As String = Regex.Replace(sql, "'(?:[^']|'')*'|\((?:[^()]|\((?:[^()]|\([^()]*\))*\))*\)", Function(x) New String(" "c, x.Length))
            Dim union As Match = Regex.Match(top, "(?i)\bunion\b")
            Dim orderBy As Match = Regex.Match(top, "(?i)\border\s+by\b(?!.*\border\s+by\b)", RegexOptions.Singleline)
            Dim sel As Match = Regex.Match(top, "(?i)\bselect\s+(?:distinct\s+)?")
            Dim from As Match = Regex.Match(top, "(?i)\bfrom\b")
            If Not union.Success OrElse Not orderBy.Success OrElse Not sel.Success OrElse Not from.Success OrElse orderBy.Index < union.Index Then Return sql
            Dim items As New List(Of String)
            Dim start As Integer = sel.Index + sel.Length
            For i As Integer = start To from.Index
                If i = from.Index OrElse top(i) = ","c Then
                    items.Add(Regex.Replace(sql.Substring(start, i - start).Trim(), "(?i)\s+as\s+\w+$", "").Trim())
                    start = i + 1
                End If
            Next
            Dim tail As String = Regex.Replace(sql.Substring(orderBy.Index), "(?i)\b\w+\.\w+\b",
                Function(x)
                    Dim n As Integer = items.FindIndex(Function(e) e.Equals(x.Value, StringComparison.OrdinalIgnoreCase))
                    Return If(n < 0, x.Value, CStr(n + 1))
                End Function)
            Return sql.Substring(0, orderBy.Index) & tail
        End Function

        Private Function MatchingParen(ByVal sql As String, ByVal open As Integer) As Integer
            Dim depth As Integer = 0
            Dim inLiteral As Boolean = False
            For i As Integer = open To sql.Length - 1
                Dim c As Char = sql(i)
                If c = "'"c Then
                    inLiteral = Not inLiteral
                ElseIf Not inLiteral Then
                    If c = "("c Then depth += 1
                    If c = ")"c Then
                        depth -= 1
                        If depth = 0 Then Return i
                    End If
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' A batch "declare @t table(...) insert into @t ... select ... @t" becomes a temporary table,
        ''' with the statements of the batch separated by semicolons.
        ''' </summary>
        Private Function TranslateTableVariables(ByVal sql As String) As String
            If Not s_TableVariable.IsMatch(sql) Then Return sql
            For Each tv As Match In s_TableVariable.Matches(sql)
                Dim name As String = tv.Groups(1).Value
                Dim columns As String = Regex.Replace(tv.Groups(2).Value, "(?i)\bnvarchar\b", "varchar")
                sql = sql.Replace(tv.Value, "drop table if exists pg_temp." & name & "; create temp table " & name & " (" & columns & ")")
                sql = Regex.Replace(sql, "@" & name & "\b", name)
            Next
            Return Regex.Replace(sql, "(?im)(\S)\s*\r?\n(\s*(?:insert|select|update|delete)\b)", "$1;" & vbCrLf & "$2")
        End Function
    End Module
End Namespace
