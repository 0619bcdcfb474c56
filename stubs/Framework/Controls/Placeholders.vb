' Stand-ins for two host UI helpers: TORTERIO.XMLStructure.TORTERIOColumn (a field of a host view) and
' TORTERIO.DataGridFilterBox (a text box that filters the rows of a DataGridView through its DataView).
Namespace TORTERIO.XMLStructure
    Public Class TORTERIOColumn
        Public ReadOnly DataSource As TORTERIODataSource
        Public ReadOnly theView As String
        Public ReadOnly fieldname As String

        Public Sub New(ByVal ds As TORTERIODataSource, ByVal theView As String, ByVal fieldname As String)
            Me.DataSource = ds
            Me.theView = theView
            Me.fieldname = fieldname
        End Sub
    End Class
End Namespace

Namespace TORTERIO
    Public Class DataGridFilterBox
        Inherits TextBox

        Private WithEvents m_Timer As New Timer()
        Private WithEvents m_Grid As DataGridView
        Private m_Hint As String = ""
        Private m_ShowsHint As Boolean

        Public Sub New()
            m_Timer.Interval = 250
        End Sub

        ''' <summary>The grid whose DataView is filtered.</summary>
        Public Property Datagrid As DataGridView
            Get
                Return m_Grid
            End Get
            Set(ByVal value As DataGridView)
                m_Grid = value
            End Set
        End Property

        ''' <summary>Columns (grid column or data property names) the text is not searched in.</summary>
        Public Property ExcludeColumns As String() = New String() {}

        ''' <summary>Milliseconds between the last key and the filtering.</summary>
        Public Property FilterDelay As Integer
            Get
                Return m_Timer.Interval
            End Get
            Set(ByVal value As Integer)
                m_Timer.Interval = Math.Max(1, value)
            End Set
        End Property

        ''' <summary>Shows the number of rows found.</summary>
        Public Property FilterLabel As Label

        ''' <summary>A row filter put before the text filter, joined with OR when FilterPrefixOr, else AND.</summary>
        Public Property FilterPrefix As String
        Public Property FilterPrefixOr As Boolean

        ''' <summary>A row filter put after the text filter, joined with OR when ManualFilterOr, else AND.</summary>
        Public Property ManualFilter As String
        Public Property ManualFilterOr As Boolean

        ''' <summary>The hint shown in grey while the box is empty.</summary>
        Public Property SetFiltertext As String
            Get
                Return m_Hint
            End Get
            Set(ByVal value As String)
                m_Hint = If(value, "")
                If Text = "" OrElse m_ShowsHint Then ShowHint()
            End Set
        End Property

        ''' <summary>The text searched for ("" while the hint is shown).</summary>
        Public ReadOnly Property FilterText As String
            Get
                Return If(m_ShowsHint, "", Text.Trim())
            End Get
        End Property

        Private Sub ShowHint()
            If m_Hint = "" OrElse Focused Then Return
            m_ShowsHint = True
            Text = m_Hint
            ForeColor = SystemColors.GrayText
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If m_ShowsHint Then
                m_ShowsHint = False
                Text = ""
                ForeColor = SystemColors.WindowText
            End If
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            If Text = "" Then ShowHint()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If m_ShowsHint AndAlso Text = m_Hint Then Return
            If m_ShowsHint Then
                m_ShowsHint = False
                ForeColor = SystemColors.WindowText
            End If
            m_Timer.Stop()
            m_Timer.Start()
        End Sub

        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            m_Timer.Stop()
            ApplyFilter()
        End Sub

        Private Sub m_Grid_DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Grid.DataSourceChanged
            ApplyFilter()
        End Sub

        ''' <summary>The grid's DataView (DataTable, DataView or a BindingSource over one of them).</summary>
        Private Function GridView() As DataView
            If m_Grid Is Nothing Then Return Nothing
            Dim src As Object = m_Grid.DataSource
            If TypeOf src Is BindingSource Then src = DirectCast(src, BindingSource).List
            If TypeOf src Is DataTable Then Return DirectCast(src, DataTable).DefaultView
            Return TryCast(src, DataView)
        End Function

        ''' <summary>Filters the rows: every word of the text must appear in one of the searched columns.</summary>
        Public Sub ApplyFilter()
            Dim dv As DataView = GridView()
            If dv Is Nothing Then Return
            Dim textFilter As String = ""
            Dim words = FilterText.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then
                Dim cols As New List(Of String)
                For Each c As DataColumn In dv.Table.Columns
                    If ExcludeColumns Is Nothing OrElse Not ExcludeColumns.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                        cols.Add("Convert([" & c.ColumnName.Replace("]", "\]") & "], 'System.String') LIKE '%{0}%'")
                    End If
                Next
                Dim parts As New List(Of String)
                For Each w As String In words
                    Dim lit As String = String.Concat(w.Select(Function(ch) If("[]*%".Contains(ch), "[" & ch & "]", If(ch = "'"c, "''", CStr(ch)))))
                    parts.Add("(" & String.Join(" OR ", cols.Select(Function(c) String.Format(c, lit))) & ")")
                Next
                If cols.Count > 0 Then textFilter = String.Join(" AND ", parts)
            End If
            Dim filter As String = Join(FilterPrefix, textFilter, FilterPrefixOr)
            filter = Join(filter, ManualFilter, ManualFilterOr)
            dv.RowFilter = filter
            If FilterLabel IsNot Nothing Then
                Dim n As Integer = dv.Table.Select(dv.RowFilter).Length
                FilterLabel.Text = If(n = 0, "keine Daten gefunden!", n & " Datensätze")
            End If
        End Sub

        Private Shared Function Join(ByVal first As String, ByVal second As String, ByVal useOr As Boolean) As String
            If String.IsNullOrEmpty(first) Then Return If(second, "")
            If String.IsNullOrEmpty(second) Then Return first
            Return "(" & first & ")" & If(useOr, " OR ", " AND ") & "(" & second & ")"
        End Function
    End Class
End Namespace
