' Stand-ins for the host's grid controls and styles (TORTERIO.TORTERIO_DataGridView and its columns, the
' grid service provider): plain WinForms grids with the host's look left out.
Namespace TORTERIO
    Public Class TORTERIO_DataGridView
        Inherits DataGridView

        ' An image cell without a value shows its column's image, as in .NET (Mono paints an error image).
        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            Dim column As DataGridViewImageColumn = TryCast(Columns(e.ColumnIndex), DataGridViewImageColumn)
            If column IsNot Nothing AndAlso column.Image IsNot Nothing AndAlso (e.Value Is Nothing OrElse IsDBNull(e.Value)) Then
                e.Value = column.Image
                e.FormattingApplied = True
            End If
            MyBase.OnCellFormatting(e)
        End Sub

        ' A check box column shows and toggles 0/1 values as ticked or not, with FMCommon's check box cell.
        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            Dim column As DataGridViewCheckBoxColumn = TryCast(e.Column, DataGridViewCheckBoxColumn)
            If column IsNot Nothing AndAlso TypeOf column.CellTemplate IsNot BLL.FMCommon.ValueCheckBoxCell Then
                column.CellTemplate = New BLL.FMCommon.ValueCheckBoxCell With {.ThreeState = column.ThreeState}
            End If
            MyBase.OnColumnAdded(e)
        End Sub

        ' When the focus leaves the grid, the current row's edit ends and reaches the bound table, as in .NET
        ' (Mono keeps the current row in edit, so values set on it stay unsaved).
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            If DataSource IsNot Nothing AndAlso BindingContext IsNot Nothing Then BindingContext(DataSource, DataMember).EndCurrentEdit()
        End Sub
    End Class

    Public Class TORTERIO_LinkColumn
        Inherits DataGridViewLinkColumn

        ' The designers set the link colours before the column is in a grid; the cell template takes them then.
        Public Shadows Property ActiveLinkColor As Color
            Get
                Return MyBase.ActiveLinkColor
            End Get
            Set(ByVal value As Color)
                If DataGridView Is Nothing Then CType(CellTemplate, DataGridViewLinkCell).ActiveLinkColor = value Else MyBase.ActiveLinkColor = value
            End Set
        End Property

        Public Shadows Property LinkColor As Color
            Get
                Return MyBase.LinkColor
            End Get
            Set(ByVal value As Color)
                If DataGridView Is Nothing Then CType(CellTemplate, DataGridViewLinkCell).LinkColor = value Else MyBase.LinkColor = value
            End Set
        End Property

        Public Shadows Property VisitedLinkColor As Color
            Get
                Return MyBase.VisitedLinkColor
            End Get
            Set(ByVal value As Color)
                If DataGridView Is Nothing Then CType(CellTemplate, DataGridViewLinkCell).VisitedLinkColor = value Else MyBase.VisitedLinkColor = value
            End Set
        End Property

        Public Shadows Property LinkBehavior As LinkBehavior
            Get
                Return MyBase.LinkBehavior
            End Get
            Set(ByVal value As LinkBehavior)
                If DataGridView Is Nothing Then CType(CellTemplate, DataGridViewLinkCell).LinkBehavior = value Else MyBase.LinkBehavior = value
            End Set
        End Property
    End Class

    Public Class TORTERIO_AlternatingRowsDefaultCellStyleDG
        Inherits DataGridViewCellStyle
        Public Sub New()
            BackColor = Color.FromArgb(240, 245, 250)
        End Sub
    End Class

    Public Class TORTERIO_ColumnHeadersDefaultCellStyleDG
        Inherits DataGridViewCellStyle
        Public Sub New()
            BackColor = SystemColors.Control
            Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold)
            Alignment = DataGridViewContentAlignment.MiddleLeft
            WrapMode = DataGridViewTriState.True
        End Sub
    End Class

    Public Class TORTERIO_RowHeadersDefaultCellStyleDG
        Inherits DataGridViewCellStyle
        Public Sub New()
            BackColor = SystemColors.Control
            Alignment = DataGridViewContentAlignment.MiddleLeft
        End Sub
    End Class
End Namespace

Namespace TORTERIO.RKVView.CommonUIControls.Tools
    ''' <summary>Registers grids for the host's grid services and fills them with data.</summary>
    Public Class DataGridViewServiceProvider
        Private Shared ReadOnly s_Registered As New List(Of DataGridView)

        Public Shared Sub Register(ByVal grid As DataGridView)
            If Not s_Registered.Contains(grid) Then s_Registered.Add(grid)
        End Sub

        Public Shared Sub Fill(ByVal grid As DataGridView, ByVal data As Object)
            grid.DataSource = data
        End Sub
    End Class
End Namespace

Namespace TORTERIO.BLL
    ''' <summary>The host's help provider: knows the help namespace of a plug-in type.</summary>
    Public Class TORTERIOHelpProvider
        Inherits System.Windows.Forms.HelpProvider

        Public Sub InitializeHelpNamespaceFromType(ByVal pluginType As Type)
            HelpNamespace = IO.Path.Combine(PlugInLib.PlugInManager.AppDataPath, "Help", pluginType.Assembly.GetName().Name & ".chm")
        End Sub
    End Class
End Namespace

Namespace TORTERIO.RKVView
    ''' <summary>The host's page header of a plug-in: a title and a help button.</summary>
    Public Class ucHeader
        Inherits UserControl

        Private ReadOnly lblTitle As New Label With {.Dock = DockStyle.Fill, .Font = New Font("Microsoft Sans Serif", 12.0F, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly cmdHelp As New Button With {.Dock = DockStyle.Right, .Text = "?", .Width = 30}
        Private ReadOnly cmdReports As New Button With {.Dock = DockStyle.Right, .Text = "Berichte", .Width = 70}

        Public Event HelpClicked(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ReportsClicked(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            Controls.Add(lblTitle)
            Controls.Add(cmdReports)
            Controls.Add(cmdHelp)
            AddHandler cmdHelp.Click, Sub(s, e) RaiseEvent HelpClicked(Me, e)
            AddHandler cmdReports.Click, Sub(s, e) RaiseEvent ReportsClicked(Me, e)
        End Sub

        Public Property Title As String
            Get
                Return lblTitle.Text
            End Get
            Set(ByVal value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property ShowHelp As Boolean
            Get
                Return cmdHelp.Visible
            End Get
            Set(ByVal value As Boolean)
                cmdHelp.Visible = value
            End Set
        End Property

        Public Property ShowReports As Boolean
            Get
                Return cmdReports.Visible
            End Get
            Set(ByVal value As Boolean)
                cmdReports.Visible = value
            End Set
        End Property
    End Class
End Namespace
