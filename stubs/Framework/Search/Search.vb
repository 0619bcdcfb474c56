' Stand-in for the host's global search (TORTERIO.Search): search providers with their parameters, the
' WHERE text built from the filled parameters, and the result list (columns and rows) that the host shows.
Imports System.Data.Common
Imports System.Globalization
Imports TORTERIO.RKVView

Namespace TORTERIO
    ''' <summary>How the host's search asks for a parameter's value.</summary>
    Public Enum SearchTypeEnum
        TextBox
        CheckBox
    End Enum
End Namespace

Namespace TORTERIO.Search
    Public Interface ISearchParameter
        ''' <summary>The comparison written into the SQL.</summary>
        Enum Operand
            equals
            notequals
            lessthan
            greaterthan
            lessorequals
            greaterorequals
        End Enum

        ''' <summary>How a text value is matched; none uses the Operand.</summary>
        Enum Dataxs
            none
            contains
            startswith
            endswith
        End Enum

        ReadOnly Property Name As String
        ReadOnly Property Caption As String
        ReadOnly Property DataType As Type
        ReadOnly Property Hint As String
        ReadOnly Property Visible As Boolean
        ReadOnly Property SQLExpression As String
        ReadOnly Property SearchType As SearchTypeEnum
        Property Value As Object
        Property IsInvertible As Boolean
        Property Inverted As Boolean
        Property SQLOperand As Operand
        Property Match As Dataxs
    End Interface

    Public Class SearchParameter
        Implements ISearchParameter

        Public Sub New(ByVal name As String, ByVal caption As String, ByVal dataType As Type, ByVal match As ISearchParameter.Dataxs, ByVal hint As String, ByVal visible As Boolean, ByVal sqlExpression As String)
            Me.New(name, caption, dataType, hint, visible, sqlExpression)
            Me.Match = match
        End Sub

        Public Sub New(ByVal name As String, ByVal caption As String, ByVal dataType As Type, ByVal hint As String, ByVal visible As Boolean, ByVal sqlExpression As String)
            Me.Name = name
            Me.Caption = caption
            Me.DataType = dataType
            Me.Hint = hint
            Me.Visible = visible
            Me.SQLExpression = sqlExpression
        End Sub

        Public Sub New(ByVal name As String, ByVal caption As String, ByVal dataType As Type, ByVal value As Object, ByVal searchType As SearchTypeEnum, ByVal sqlExpression As String)
            Me.New(name, caption, dataType, "", True, sqlExpression)
            Me.Value = value
            Me.SearchType = searchType
        End Sub

        Public ReadOnly Property Name As String Implements ISearchParameter.Name
        Public ReadOnly Property Caption As String Implements ISearchParameter.Caption
        Public ReadOnly Property DataType As Type Implements ISearchParameter.DataType
        Public ReadOnly Property Hint As String Implements ISearchParameter.Hint
        Public ReadOnly Property Visible As Boolean Implements ISearchParameter.Visible
        Public ReadOnly Property SQLExpression As String Implements ISearchParameter.SQLExpression
        Public ReadOnly Property SearchType As SearchTypeEnum = SearchTypeEnum.TextBox Implements ISearchParameter.SearchType
        Public Property Value As Object Implements ISearchParameter.Value
        Public Property IsInvertible As Boolean Implements ISearchParameter.IsInvertible
        Public Property Inverted As Boolean Implements ISearchParameter.Inverted
        Public Property SQLOperand As ISearchParameter.Operand = ISearchParameter.Operand.equals Implements ISearchParameter.SQLOperand
        Public Property Match As ISearchParameter.Dataxs = ISearchParameter.Dataxs.none Implements ISearchParameter.Match
    End Class

    ''' <summary>A column of a result: the row's column name, its caption and whether the host shows it.</summary>
    Public Class SearchResultColumn
        Public Sub New(ByVal name As String, ByVal caption As String, ByVal dataType As Type, ByVal visible As Boolean)
            Me.Name = name
            Me.Caption = caption
            Me.DataType = dataType
            Me.Visible = visible
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Caption As String
        Public ReadOnly Property DataType As Type
        Public ReadOnly Property Visible As Boolean
    End Class

    Public Interface ISearchResultEntry
        ''' <summary>The value of a column of the hit, Nothing when the hit has no such column.</summary>
        Function GetValue(ByVal column As String) As Object
    End Interface

    Public Class SearchResultEntryForDataRow
        Implements ISearchResultEntry

        Public Sub New(ByVal row As DataRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Row As DataRow

        Public Function GetValue(ByVal column As String) As Object Implements ISearchResultEntry.GetValue
            If Not Row.Table.Columns.Contains(column) OrElse IsDBNull(Row(column)) Then Return Nothing
            Return Row(column)
        End Function
    End Class

    Public Interface ISearchResultList
        ReadOnly Property Columns As List(Of SearchResultColumn)
        ReadOnly Property Entries As List(Of ISearchResultEntry)
    End Interface

    Public Class SearchResult
        Implements ISearchResultList

        Public ReadOnly Property Columns As New List(Of SearchResultColumn) Implements ISearchResultList.Columns
        Public ReadOnly Property Entries As New List(Of ISearchResultEntry) Implements ISearchResultList.Entries

        Public Sub InsertResultEntry(ByVal entry As ISearchResultEntry, ByVal index As Integer)
            Entries.Insert(Math.Min(index, Entries.Count), entry)
        End Sub
    End Class

    Public MustInherit Class SearchProviderBase
        Protected m_Id As Guid
        Protected m_Name As String
        Protected m_DisplayName As String
        Protected m_Description As String
        Protected m_PluginName As String
        Protected m_PluginIcon As Image
        Protected m_SortDateColumn As String
        Protected m_ItemIDColumn As String
        Protected m_ItemTitleColumn As String
        Protected m_Parameters As New List(Of ISearchParameter)

        Public ReadOnly Property Id As Guid
            Get
                Return m_Id
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property DisplayName As String
            Get
                Return m_DisplayName
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                Return m_Description
            End Get
        End Property
        Public ReadOnly Property PluginName As String
            Get
                Return m_PluginName
            End Get
        End Property
        Public ReadOnly Property PluginIcon As Image
            Get
                Return m_PluginIcon
            End Get
        End Property
        Public ReadOnly Property SortDateColumn As String
            Get
                Return m_SortDateColumn
            End Get
        End Property
        Public ReadOnly Property ItemIDColumn As String
            Get
                Return m_ItemIDColumn
            End Get
        End Property
        Public ReadOnly Property ItemTitleColumn As String
            Get
                Return m_ItemTitleColumn
            End Get
        End Property
        ''' <summary>The provider's parameters; the host fills their values and hands them to Search.</summary>
        Public ReadOnly Property Parameters As List(Of ISearchParameter)
            Get
                Return m_Parameters
            End Get
        End Property

        Public MustOverride Function Search(ByVal parameters As List(Of ISearchParameter)) As ISearchResultList

        Protected Sub AddResultColumn(ByVal result As SearchResult, ByVal name As String, ByVal caption As String, ByVal dataType As Type, ByVal visible As Boolean)
            result.Columns.Add(New SearchResultColumn(name, caption, dataType, visible))
        End Sub

        ''' <summary>
        ''' The conditions of the parameters that have a value, joined by "and" (empty when none has one).
        ''' "$PNR$" in a text stands for the current user's personnel number; a text "from..to" on a parameter
        ''' without a match kind is a range (either end may be left empty). With inlineValues the values are
        ''' written into the text as quoted literals, else as parameters made by createParameter (Item2).
        ''' </summary>
        Protected Function GetSQLWhere(ByVal parameters As List(Of ISearchParameter), ByVal inlineValues As Boolean, ByVal createParameter As Func(Of String, Object, DbParameter)) As Tuple(Of String, List(Of DbParameter))
            Dim dbParameters As New List(Of DbParameter)
            Dim parts As New List(Of String)
            Dim valueText As Func(Of Object, String) =
                Function(v)
                    If inlineValues Then Return Literal(v)
                    Dim p As DbParameter = createParameter("@p" & dbParameters.Count, v)
                    dbParameters.Add(p)
                    Return p.ParameterName
                End Function

            For Each p As ISearchParameter In If(parameters, New List(Of ISearchParameter))
                If p.Value Is Nothing OrElse IsDBNull(p.Value) OrElse String.IsNullOrEmpty(p.SQLExpression) Then Continue For
                Dim value As Object = p.Value
                If TypeOf value Is String Then
                    value = CStr(value).Trim().Replace("$PNR$", DRARALIOSecurityProvider.CurrentUser.PNR)
                    If CStr(value) = "" Then Continue For
                End If

                ' SQL Server's default collation compares texts without case.
                Dim expression As String = p.SQLExpression
                Dim compared As Func(Of Object, String) = valueText
                If p.DataType Is GetType(String) Then
                    expression = "lower(" & expression & ")"
                    compared = Function(v) "lower(" & valueText(v) & ")"
                End If

                Dim condition As String
                If p.SearchType = SearchTypeEnum.CheckBox OrElse TypeOf value Is Boolean Then
                    condition = p.SQLExpression & " " & OperandText(p.SQLOperand) & " " & valueText(If(CBool(value), 1, 0))
                ElseIf TypeOf value Is String AndAlso p.Match <> ISearchParameter.Dataxs.none Then
                    Dim pattern As String = CStr(value)
                    If p.Match <> ISearchParameter.Dataxs.startswith Then pattern = "%" & pattern
                    If p.Match <> ISearchParameter.Dataxs.endswith Then pattern = pattern & "%"
                    condition = p.SQLExpression & " like " & valueText(pattern)
                ElseIf TypeOf value Is String AndAlso CStr(value).Contains("..") Then
                    Dim range As String() = CStr(value).Split(New String() {".."}, 2, StringSplitOptions.None)
                    Dim bounds As New List(Of String)
                    If range(0).Trim() <> "" Then bounds.Add(expression & " >= " & compared(range(0).Trim()))
                    If range(1).Trim() <> "" Then bounds.Add(expression & " <= " & compared(range(1).Trim()))
                    If bounds.Count = 0 Then Continue For
                    condition = String.Join(" and ", bounds)
                Else
                    condition = expression & " " & OperandText(p.SQLOperand) & " " & compared(value)
                End If

                If p.IsInvertible AndAlso p.Inverted Then condition = "not (" & condition & ")"
                parts.Add("(" & condition & ")")
            Next
            Return Tuple.Create(String.Join(" and ", parts), dbParameters)
        End Function

        Private Shared Function OperandText(ByVal op As ISearchParameter.Operand) As String
            Select Case op
                Case ISearchParameter.Operand.notequals : Return "<>"
                Case ISearchParameter.Operand.lessthan : Return "<"
                Case ISearchParameter.Operand.greaterthan : Return ">"
                Case ISearchParameter.Operand.lessorequals : Return "<="
                Case ISearchParameter.Operand.greaterorequals : Return ">="
                Case Else : Return "="
            End Select
        End Function

        ''' <summary>A value as an SQL literal: numbers as they are, dates and texts quoted, quotes doubled.</summary>
        Private Shared Function Literal(ByVal value As Object) As String
            If TypeOf value Is Date Then Return "'" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            If TypeOf value Is Byte OrElse TypeOf value Is Short OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse
               TypeOf value Is Decimal OrElse TypeOf value Is Double OrElse TypeOf value Is Single Then
                Return Convert.ToString(value, CultureInfo.InvariantCulture)
            End If
            Return "'" & Convert.ToString(value, CultureInfo.InvariantCulture).Replace("'", "''") & "'"
        End Function
    End Class
End Namespace
