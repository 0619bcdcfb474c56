' Stand-in for the host program's global search window (TORTERIO.Search.SearchForm): choose a registered search
' provider, fill its parameters, run it, list the hits; opening a hit hands its ID to the plug-ins through the
' session value "Umw_ShowRechtsregister".
Namespace TORTERIO.Search
    Public Class SearchForm
        Inherits Form

        Public Const ShowHitSessionKey As String = "Umw_ShowRechtsregister"

        Private ReadOnly cboProvider As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "DisplayName"}
        Private ReadOnly tblParameters As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 3}
        Private ReadOnly cmdSearch As New Button With {.Text = "Suchen", .Dock = DockStyle.Top}
        Private ReadOnly lblStatus As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
        Private ReadOnly grdResult As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}
        Private ReadOnly m_ToolTip As New ToolTip()
        ''' <summary>The input control of each parameter of the chosen provider and, for invertible ones, its "nicht" box.</summary>
        Private ReadOnly m_Inputs As New Dictionary(Of ISearchParameter, Control)
        Private ReadOnly m_Inverts As New Dictionary(Of ISearchParameter, CheckBox)

        Public Sub New(ByVal manager As TORTERIO.PlugInLib.PlugInManager)
            Text = "Suche"
            Size = New Size(900, 600)
            Controls.Add(grdResult)
            Controls.Add(cmdSearch)
            Controls.Add(tblParameters)
            Controls.Add(cboProvider)
            Controls.Add(lblStatus)
            For Each provider As SearchProviderBase In manager.SearchProviders.Values
                cboProvider.Items.Add(provider)
            Next
            AddHandler cboProvider.SelectedIndexChanged, AddressOf ShowParameters
            AddHandler cmdSearch.Click, AddressOf cmdSearch_Click
            AddHandler grdResult.CellDoubleClick, AddressOf grdResult_CellDoubleClick
            If cboProvider.Items.Count > 0 Then cboProvider.SelectedIndex = 0
        End Sub

        Public ReadOnly Property Provider As SearchProviderBase
            Get
                Return TryCast(cboProvider.SelectedItem, SearchProviderBase)
            End Get
        End Property

        Private Sub ShowParameters(ByVal sender As Object, ByVal e As EventArgs)
            tblParameters.Controls.Clear()
            m_Inputs.Clear()
            m_Inverts.Clear()
            grdResult.Rows.Clear()
            grdResult.Columns.Clear()
            If Provider Is Nothing Then Return
            For Each p As ISearchParameter In Provider.Parameters
                If Not p.Visible Then Continue For
                Dim input As Control
                If p.SearchType = SearchTypeEnum.CheckBox Then
                    ' The third state leaves the parameter out of the search.
                    input = New CheckBox With {.ThreeState = True, .CheckState = CheckState.Indeterminate}
                Else
                    input = New TextBox With {.Width = 300}
                End If
                input.Name = p.Name
                m_ToolTip.SetToolTip(input, p.Hint)
                m_Inputs(p) = input
                tblParameters.Controls.Add(New Label With {.Text = p.Caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
                tblParameters.Controls.Add(input)
                If p.IsInvertible Then
                    m_Inverts(p) = New CheckBox With {.Text = "nicht", .AutoSize = True}
                    tblParameters.Controls.Add(m_Inverts(p))
                Else
                    tblParameters.Controls.Add(New Label())
                End If
            Next
        End Sub

        ''' <summary>Hands the entered values to the provider's parameters and runs its search.</summary>
        Public Sub RunSearch()
            If Provider Is Nothing Then Return
            For Each p As ISearchParameter In Provider.Parameters
                Dim input As Control = Nothing
                If Not m_Inputs.TryGetValue(p, input) Then Continue For
                If TypeOf input Is CheckBox Then
                    Dim state As CheckState = DirectCast(input, CheckBox).CheckState
                    p.Value = If(state = CheckState.Indeterminate, Nothing, CObj(state = CheckState.Checked))
                Else
                    p.Value = If(input.Text.Trim() = "", Nothing, input.Text.Trim())
                End If
                If m_Inverts.ContainsKey(p) Then p.Inverted = m_Inverts(p).Checked
            Next
            ShowResult(Provider.Search(Provider.Parameters))
        End Sub

        Private Sub ShowResult(ByVal result As ISearchResultList)
            grdResult.Rows.Clear()
            grdResult.Columns.Clear()
            If result Is Nothing Then
                lblStatus.Text = "Keine Treffer"
                Return
            End If
            For Each col As SearchResultColumn In result.Columns
                Dim gridCol As DataGridViewColumn = If(col.DataType Is GetType(Boolean), CType(New DataGridViewCheckBoxColumn(), DataGridViewColumn), New DataGridViewTextBoxColumn())
                gridCol.Name = col.Name
                gridCol.HeaderText = col.Caption
                gridCol.Visible = col.Visible
                grdResult.Columns.Add(gridCol)
            Next
            For Each entry As ISearchResultEntry In result.Entries
                Dim values As New List(Of Object)
                For Each col As SearchResultColumn In result.Columns
                    Dim value As Object = entry.GetValue(col.Name)
                    If value IsNot Nothing AndAlso col.DataType Is GetType(Boolean) Then value = Convert.ToBoolean(value)
                    values.Add(value)
                Next
                grdResult.Rows(grdResult.Rows.Add(values.ToArray())).Tag = entry
            Next
            lblStatus.Text = result.Entries.Count & " Treffer"
        End Sub

        ''' <summary>Opens a hit: its ID column goes to the session value the plug-in listens for.</summary>
        Public Sub OpenHit(ByVal entry As ISearchResultEntry)
            Try
                TORTERIO.SessionService.SetValue(ShowHitSessionKey, entry.GetValue(Provider.ItemIDColumn))
            Catch ex As Exception
                ' A plug-in that fails to open the hit is reported, and the search stays open.
                TORTERIO.LogHandler.ShowError(GetType(SearchForm), "Der Treffer konnte nicht geöffnet werden.", ex)
            End Try
        End Sub

        Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Cursor = Cursors.WaitCursor
                RunSearch()
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub grdResult_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            OpenHit(DirectCast(grdResult.Rows(e.RowIndex).Tag, ISearchResultEntry))
        End Sub
    End Class
End Namespace
