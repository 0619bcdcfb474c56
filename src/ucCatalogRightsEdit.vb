' Builds a WinForms editor for one legal-register catalog, either as the reference catalog or as
' an instance bound to one property, and hosts a WPF header control with a rights grid inside it.
' The constructor reads the catalog rows and the security policy, then sets up the header, filters
' and grid for the chosen mode. After that, the grid's events, the header's filter controls and
' the form's buttons drive the control. The enabled state of cmdSave is the only record of unsaved
' changes: grid and footer events switch it on, a successful cmdSave_Click switches it off, and
' cmdClose_Click checks it before raising Closed. Saving goes through the layer classes, and in
' instance mode it can also reset acknowledgements by running SQL directly.
Imports System.IO
Imports DocServerLib
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO.BLL.Uwm
Imports System.Windows.Media
Imports System.Windows.Controls

Public Class ucCatalogRightsEdit

    ''' <summary>
    ''' Data source passed in by the caller; every query, insert and update in this control goes
    ''' through it.
    ''' </summary>
    Private m_ds As TORTERIODataSource
    Private m_SecPol As DRARALIOSecurityPolicy
    Private m_CatalogIdRef As Integer
    Private m_CatalogIdIns As Integer
    ''' <summary>
    ''' Only one of the two grids is created, chosen by m_IsInstance: this one in reference mode,
    ''' m_CatalogRightsGridLieg in instance mode. The other stays Nothing, so every handler picks
    ''' the grid by the same flag.
    ''' </summary>
    Private m_CatalogRightsGrid As CatalogRightsGrid
    Private m_CatalogRightsGridLieg As CatalogRightsGrid
    Private m_CatalogRefRow As DataRow
    Private m_CatalogInsRow As DataRow
    Private m_CatalogRightsRef As Rechtsregister
    Private m_CatalogRightsIns As Rechtsregister
    ''' <summary>
    ''' Property identifier of the instance row, set only in instance mode; in reference mode it
    ''' stays Nothing.
    ''' </summary>
    Private m_RkvID As String
    Private m_IsInstance As Boolean
    Private m_UID As Integer
    Private m_Jahr As String
    Private m_Dirty As Boolean = False
    ''' <summary>
    ''' Friend, so other code in the assembly can reach the header's WPF controls.
    ''' </summary>
    Friend m_GridContainer As ucREGHeader

    Public Event Closed(ByVal sender As Object, ByVal e As EventArgs)

    Public ReadOnly Property Dirty As Boolean
        Get
            Return m_Dirty
        End Get
    End Property

    Public Property FilterListItemDefs As List(Of Integer)

    Public Sub New(ByVal ds As TORTERIODataSource, ByVal CatalogIdRef As Integer, ByVal CatalogIdIns As String, ByVal IsInstance As Boolean, ByVal Jahr As String, ByVal filteredItems As List(Of Integer))
        InitializeComponent()
        m_ds = ds
        m_CatalogIdRef = CatalogIdRef
        ' The instance id arrives as a String and is converted here, so a non-numeric value throws
        ' before anything else is loaded.
        m_CatalogIdIns = CInt(CatalogIdIns)
        m_IsInstance = IsInstance
        FilterListItemDefs = filteredItems
        m_Jahr = Jahr
        m_UID = DRARALIOSecurityProvider.CurrentUser.ID()
        m_CatalogRefRow = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_CatalogIdRef, ds)
        ' Name and CreateDT go through CStr and fail on DBNull; the other text columns use
        ' ToString, which turns DBNull into an empty string.
        m_CatalogRightsRef = New Rechtsregister(CInt(m_CatalogRefRow("IDN")), CStr(m_CatalogRefRow("Name")), m_CatalogRefRow("Description").ToString(), m_CatalogRefRow("Footer").ToString(), m_CatalogRefRow("GueltigBis").ToString(), CStr(m_CatalogRefRow("CreateDT")))

        Dim RechtsregisterDescr As String
        Dim liegDescription As String = ""

        If IsInstance Then
            m_CatalogInsRow = FMUmweltRechtsregisterLayer.SelectRechtsregisterIns(CatalogIdIns, m_ds)
            m_RkvID = CStr(m_CatalogInsRow("IDT"))
            RechtsregisterDescr = CStr(m_CatalogInsRow("Description"))
            liegDescription = FMLiegenschaftsLayer.GetLiegDaten(m_ds, m_RkvID, True, True)

            m_CatalogRightsIns = New Rechtsregister(CInt(m_CatalogInsRow("IDN")), CStr(m_CatalogInsRow("CatalogIdRef")), CStr(m_CatalogInsRow("Name")), _
                                              CStr(m_CatalogInsRow("Description")), m_CatalogInsRow("Administrators").ToString(), m_CatalogInsRow("Responsibles").ToString(), m_CatalogInsRow("LastCheck").ToString(), m_CatalogInsRow("NextCheck").ToString(), _
                                              m_CatalogInsRow("Footer").ToString(), m_CatalogInsRow("CreateDT").ToString())
            ' In instance mode the policy depends on the property id; in reference mode it is the
            ' plain inherited policy. Every visibility and read-only decision below reads this
            ' m_SecPol.
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("UmweltmanagementRechtsregister", m_RkvID)
        Else
            RechtsregisterDescr = CStr(m_CatalogRefRow("Description"))
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicy("UmweltmanagementRechtsregister")
        End If
        m_GridContainer = New ucREGHeader


        ' When the caller passes a filter list, the editor combo is disabled, so the user cannot
        ' choose a different editor.
        If FilterListItemDefs IsNot Nothing Then
            m_GridContainer.cmbBearbeiter.IsEnabled = False
        End If
        ' NaN width and height leave the WPF control to size itself to its content and container.
        m_GridContainer.Width = Double.NaN
        m_GridContainer.Height = Double.NaN
        LoadImages(m_GridContainer)

        m_GridContainer.txtHeaderLine1.Text = UwmMain.p_Rechtsregister + "(" + RechtsregisterDescr + ")"
        m_GridContainer.txtHeaderLine2.Text = liegDescription
        ' Writing needs write rights and a group level of at most 500. The instance branch below
        ' hides the new-group link regardless.
        m_GridContainer.lnkNewOG.Visibility = IIf(m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        m_GridContainer.lnkDoc.Visibility = m_GridContainer.lnkNewOG.Visibility
        m_GridContainer.txtFooter.DataContext = m_CatalogRightsRef
        AddHandler m_CatalogRightsRef.PropertyChanged, AddressOf OnFooterChanged
        ' Not binds tighter than Or, so the footer is read-only in instance mode, or in either
        ' mode when the write rule fails.
        m_GridContainer.txtFooter.IsReadOnly = Not (m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500) Or m_IsInstance
        ' The footer expander opens only if the footer box already shows text at this point.
        m_GridContainer.expFooter.IsExpanded = m_GridContainer.txtFooter.Text <> String.Empty

        ' These two checkboxes are collapsed in reference mode, so their handlers run only in
        ' instance mode, where m_CatalogRightsGridLieg exists.
        AddHandler m_GridContainer.chkOnlyQuitt.Click, AddressOf OnShowOnlyQuitt
        AddHandler m_GridContainer.chkOnlyNOTQuitt.Click, AddressOf OnShowOnlyNOTQuitt
        AddHandler m_GridContainer.cmdFilter.Click, AddressOf OnFilterClick
        ' The two checkboxes share the text filter's handler, so clicking either one also applies
        ' whatever text is in tbFilter.
        AddHandler m_GridContainer.chkOhneLiegObjZuweisung.Click, AddressOf OnFilterClick
        AddHandler m_GridContainer.chkKeineFreigabe.Click, AddressOf OnFilterClick

        If m_IsInstance Then
            ' The instance id must be set before Fill, which loads with the reference catalog id.
            m_CatalogRightsGridLieg = New CatalogRightsGrid(m_SecPol, CatalogRightsGrid.REGMode.Instance, FilterListItemDefs)
            m_CatalogRightsGridLieg.CatalogIdIns = m_CatalogIdIns
            m_CatalogRightsGridLieg.Fill(m_CatalogIdRef, ds)
            m_CatalogRightsGridLieg.Width = Double.NaN
            m_GridContainer.srvGrid.Content = m_CatalogRightsGridLieg
            m_GridContainer.tbGueltigBis.Visibility = Windows.Visibility.Collapsed
            ' Only the last seven characters of the check value are added to the label; for a
            ' ten-character value such as ABCDEFGHIJ, DEFGHIJ is added.
            m_GridContainer.tbLastCheck.Text += If(m_CatalogRightsIns.LastCheck = String.Empty, "", Strings.Right(m_CatalogRightsIns.LastCheck, 7))
            m_GridContainer.tbNextCheck.Text += If(m_CatalogRightsIns.NextCheck = String.Empty, "", Strings.Right(m_CatalogRightsIns.NextCheck, 7))
            m_GridContainer.lnkNewOG.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.chkKeineFreigabe.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.chkOhneLiegObjZuweisung.Visibility = Windows.Visibility.Collapsed
            FillFilterCombo(m_GridContainer.cmbBearbeiter)

            AddHandler m_CatalogRightsGridLieg.NewItem, AddressOf OnNewItemClicked
            AddHandler m_CatalogRightsGridLieg.DirtyStateChanged, AddressOf OnDirtyChanged
            AddHandler m_CatalogRightsGridLieg.SaveData, AddressOf OnSaveData
        Else
            m_CatalogRightsGrid = New CatalogRightsGrid(m_SecPol, CatalogRightsGrid.REGMode.Reference, FilterListItemDefs)
            m_CatalogRightsGrid.Fill(m_CatalogIdRef, ds)
            m_CatalogRightsGrid.Width = Double.NaN
            m_GridContainer.srvGrid.Content = m_CatalogRightsGrid
            m_GridContainer.tbGueltigBis.TextWrapping = Windows.TextWrapping.WrapWithOverflow
            m_GridContainer.tbGueltigBis.Text = "gültig bis: " + m_CatalogRightsRef.gueltigBis
            m_GridContainer.tbLastCheck.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.tbNextCheck.Visibility = Windows.Visibility.Collapsed
            If m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500 Then m_GridContainer.lnkNewOG.Visibility = Windows.Visibility.Visible
            m_GridContainer.lnkDoc.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.chkOnlyQuitt.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.chkOnlyNOTQuitt.Visibility = Windows.Visibility.Collapsed

            m_GridContainer.lblBearbeiter.Content = "Liegenschaft"
            m_GridContainer.cmbBearbeiter.Width = 300
            ' The property combo is filled and wired here but collapsed just after, so in
            ' reference mode only code can change its selection.
            FillFilterCombo(m_GridContainer.cmbBearbeiter)
            m_GridContainer.lblBearbeiter.Visibility = Windows.Visibility.Collapsed
            m_GridContainer.cmbBearbeiter.Visibility = Windows.Visibility.Collapsed

            AddHandler m_CatalogRightsGrid.NewItem, AddressOf OnNewItemClicked
            AddHandler m_CatalogRightsGrid.DirtyStateChanged, AddressOf OnDirtyChanged
            AddHandler m_CatalogRightsGrid.SaveData, AddressOf OnSaveData
        End If

        AddHandler m_GridContainer.hylNewOG.Click, AddressOf OnNewOGClicked
        AddHandler m_GridContainer.hylDoc.Click, AddressOf OnShowDocuments

        ' Host receives the WPF header, which carries the grid, so the WPF part appears inside
        ' this WinForms control.
        Host.Child = m_GridContainer
    End Sub

    ''' <summary>
    ''' Fills the combo from two different sources. In instance mode it lists the editors of the
    ''' register; in reference mode it lists properties and their objects. Each list gets an extra
    ''' first row that clears the filter.
    ''' </summary>
    Private Sub FillFilterCombo(ByVal cmb As System.Windows.Controls.ComboBox)
        Try
            If m_IsInstance Then
                Dim dt As DataTable = FMUmweltRechtsregisterLayer.SelectBearbeiterFromREG(m_CatalogIdIns, m_ds, m_RkvID, m_CatalogIdRef)
                ' A Nothing table leaves the combo disabled and unwired, so no editor filter can
                ' be applied.
                If dt IsNot Nothing Then
                    Dim row As DataRow = dt.NewRow
                    row("IDENT") = "Alle anzeigen"
                    row("PNR") = Nothing
                    ' The show-all row goes in at index 0, and SelectedIndex 0 selects it. The
                    ' SelectionChanged handler is attached only afterwards, so this first
                    ' selection does not refresh the grid.
                    dt.Rows.InsertAt(row, 0)
                    cmb.DisplayMemberPath = "IDENT"
                    cmb.SelectedValuePath = "PNR"
                    Dim b As New System.Windows.Data.Binding
                    b.Source = dt
                    cmb.SetBinding(System.Windows.Controls.ItemsControl.ItemsSourceProperty, b)
                    cmb.SelectedIndex = 0
                    AddHandler cmb.SelectionChanged, AddressOf OnFilterSelectionChanged
                Else
                    cmb.IsEnabled = False
                End If
            Else
                Dim sql As String = ""
                ' The union yields one id per property and one per object, where an object id is
                ' the property id, a dash and the object id. The liegX join matches the first six
                ' characters of the id to a property, so object rows take their parent's name. The
                ' label is that name, then ", " and the object name if it has one, then the id in
                ' parentheses.
                sql += "select uni.rkv_id,liegx.objekttyp, liegx.wirtschaftskoerper + " & vbNewLine
                sql += "case when len(obj.bez)>0 then ', ' + obj.bez else '' end + ' (' + uni.rkv_id + ')' as standort" & vbNewLine
                sql += " from (" & vbTab & "select liegid as rkv_id from t_liegenschaft" & vbNewLine
                sql += vbTab & vbTab & "union" & vbNewLine
                sql += vbTab & vbTab & "select liegid +'-' + [objid] as rkv_id from t_objekt" & vbNewLine
                sql += ") as uni" & vbNewLine
                sql += "left join t_liegenschaft as lieg on uni.rkv_id=lieg.liegid" & vbNewLine
                sql += "left join t_liegenschaft as liegX on left(uni.rkv_id,6)=liegx.liegid" & vbNewLine
                sql += "left join t_objekt as obj on uni.rkv_id=(obj.liegid + '-' + obj.objid)" & vbNewLine
                sql += "order by liegx.wirtschaftskoerper,uni.rkv_id"

                Dim dt As DataTable = m_ds.RunQuery(sql)
                Dim row As DataRow = dt.NewRow
                ' DataColumnCollection lookups ignore case when the name is unique, so "Standort"
                ' here and "standort" in DisplayMemberPath refer to the same alias column.
                row("Standort") = "Alle Liegenschaften"
                ' An empty rkv_id is what OnFilterSelectionChanged passes as LiegIdSelected when
                ' all properties are shown.
                row("rkv_id") = ""
                dt.Rows.InsertAt(row, 0)
                cmb.DisplayMemberPath = "standort"
                cmb.SelectedValuePath = "rkv_id"
                Dim b As New System.Windows.Data.Binding
                b.Source = dt
                cmb.SetBinding(System.Windows.Controls.ItemsControl.ItemsSourceProperty, b)
                cmb.SelectedIndex = 0
                AddHandler cmb.SelectionChanged, AddressOf OnFilterSelectionChanged
            End If
        Catch ex As Exception
            ' A failure in either branch is only reported, so the combo may be left without items.
            MsgBox("Fehler beim Laden der Filter!" + vbNewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reached only in reference mode, because the instance branch of the constructor collapses the
    ''' link; the refresh therefore uses m_CatalogRightsGrid.
    ''' </summary>
    Private Sub OnNewOGClicked(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim f As New FInput()

        f.Text = "Gruppe anlegen..."
        f.Caption = "Name:"
        f.Value = "Neue Gruppe 1"
        If f.ShowDialog = DialogResult.OK Then
            ' Names made only of whitespace are rejected, but a valid name is stored as typed,
            ' without trimming.
            If f.Value.Trim = String.Empty Then
                MsgBox("Name der Gruppe darf nicht leer sein!", vbExclamation, "Gruppe anlegen...")
            Else
                FMUmweltRechtsregisterLayer.InsertOGroup(m_CatalogIdRef, f.Value, m_ds)
                m_CatalogRightsGrid.Refresh()
            End If
        End If
    End Sub

    Private Sub OnShowDocuments(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The document key joins the property id, "-REG-C" and the reference catalog id; for
        ' example, property id P and catalog 12 give P-REG-C12.
        Dim dok_id As String = m_RkvID + "-REG-C" + CStr(m_CatalogIdRef)
        ' Documents can be changed only in instance mode and only when the write rule holds;
        ' otherwise the dialog opens in a view state set by this flag.
        Dim bChangable As Boolean = m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500 And m_IsInstance

        ' The categories are registered with the data source before the document dialog is
        ' created.
        FMUmweltRechtsregisterLayer.AddDocCategories(m_ds)

        Dim docManager As New TORTERIO.BLL.DRARALIO.FDoc(m_ds, UwmMain.PManager, 802, 20, dok_id, bChangable)

        ' The document server settings are copied from DocServerLib onto the dialog before it is
        ' shown.
        docManager.DocServerPath = DocServerLib.DocServer.SettingDocServerPath
        docManager.DocServerTimeOut = DocServerLib.DocServer.SettingDocServerTimeOut
        docManager.DocServerVerifyPath = DocServerLib.DocServer.SettingDocServerVerifyPath
        docManager.DocServerUse = DocServerLib.DocServer.SettingUseDocServer

        If docManager.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

        End If
    End Sub
    ''' <summary>
    ''' The new entry is written straight to the data source; it does not go through ChangedItems
    ''' and does not enable cmdSave.
    ''' </summary>
    Private Sub OnNewItemClicked(ByVal sender As Object, ByVal e As NewItemEventArgs)
        ' The new entry takes the next number from the layer and the value selected in the editor
        ' combo; & "" turns the missing PNR of the "show all" row into an empty string.
        Dim NewItemNummer As Integer = FMUmweltRechtsregisterLayer.GetNextItemNumberRights(e.CatalogId, e.CatalogGroupId, e.CatalogUGroupId, m_ds)
        FMUmweltRechtsregisterLayer.InsertItemRights(e.CatalogId, e.CatalogGroupId, e.CatalogUGroupId, CStr(m_GridContainer.cmbBearbeiter.SelectedValue & ""), _
                                                     New CatalogItemRightsRef(NewItemNummer, "", "Neuer Eintrag", "", "", "", "", "", "", "", "", "", "", "", ""), m_ds)

    End Sub

    ''' <summary>
    ''' Works like OnNewItemClicked but passes 0 as the subgroup, so both the next number and the
    ''' new entry belong directly to the group.
    ''' </summary>
    Private Sub OnNewItemClickedOgruppe(ByVal sender As Object, ByVal e As NewItemEventArgs)
        Dim NewItemNummer As Integer = FMUmweltRechtsregisterLayer.GetNextItemNumberRights(e.CatalogId, e.CatalogGroupId, 0, m_ds)
        FMUmweltRechtsregisterLayer.InsertItemRights(e.CatalogId, e.CatalogGroupId, 0, CStr(m_GridContainer.cmbBearbeiter.SelectedValue), _
                                                     New CatalogItemRightsRef(NewItemNummer, "", "Neuer Eintrag", "", "", "", "", "", "", "", "", "", "", "", ""), m_ds)

    End Sub

    ''' <summary>
    ''' A grid change only enables cmdSave; cmdClose_Click later reads that state to decide whether
    ''' to ask about saving.
    ''' </summary>
    Private Sub OnDirtyChanged(ByVal sender As Object, ByVal e As EventArgs)
        cmdSave.Enabled = True
    End Sub

    Private Sub OnFooterChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' PerformClick runs cmdSave_Click synchronously. Any non-Nothing Tag makes it skip the success
    ''' message, and resetting the Tag afterwards brings the message back for manual saves.
    ''' </summary>
    Private Sub OnSaveData(ByVal sender As Object, ByVal e As EventArgs)
        cmdSave.Tag = "NOBOX"
        cmdSave.PerformClick()
        cmdSave.Tag = Nothing
    End Sub

    ''' <summary>
    ''' The selected value becomes the editor filter (PNR) in instance mode or the property filter
    ''' in reference mode; the first combo row turns the filter off.
    ''' </summary>
    Private Sub OnFilterSelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If m_IsInstance Then
            m_CatalogRightsGridLieg.PNR = CStr(m_GridContainer.cmbBearbeiter.SelectedValue & "")
            m_CatalogRightsGridLieg.Refresh()
        Else
            m_CatalogRightsGrid.LiegIdSelected = CStr(m_GridContainer.cmbBearbeiter.SelectedValue & "")
            m_CatalogRightsGrid.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The two acknowledgement flags are set separately, so both can be on at once; their combined
    ''' effect is decided by the grid.
    ''' </summary>
    Private Sub OnShowOnlyQuitt(sender As Object, e As System.Windows.RoutedEventArgs)
        m_CatalogRightsGridLieg.ShowOnlyQuitt = m_GridContainer.chkOnlyQuitt.IsChecked.Value
        m_CatalogRightsGridLieg.Refresh()
    End Sub

    Private Sub OnShowOnlyNOTQuitt(sender As Object, e As System.Windows.RoutedEventArgs)
        m_CatalogRightsGridLieg.ShowOnlyNOTQuitt = m_GridContainer.chkOnlyNOTQuitt.IsChecked.Value
        m_CatalogRightsGridLieg.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the text filter and both checkbox states to the active grid in one step and refreshes
    ''' it; in instance mode the collapsed checkboxes still supply their current values.
    ''' </summary>
    Friend Sub OnFilterClick(sender As Object, e As System.Windows.RoutedEventArgs)
        If m_IsInstance Then
            m_CatalogRightsGridLieg.Textfilter = m_GridContainer.tbFilter.Text
            m_CatalogRightsGridLieg.ShowOnlyWithLiegObjektzuweisung = m_GridContainer.chkOhneLiegObjZuweisung.IsChecked.Value
            m_CatalogRightsGridLieg.ShowNichtFreigegebene = m_GridContainer.chkKeineFreigabe.IsChecked.Value
            m_CatalogRightsGridLieg.Refresh()
        Else
            m_CatalogRightsGrid.Textfilter = m_GridContainer.tbFilter.Text
            m_CatalogRightsGrid.ShowOnlyWithLiegObjektzuweisung = m_GridContainer.chkOhneLiegObjZuweisung.IsChecked.Value
            m_CatalogRightsGrid.ShowNichtFreigegebene = m_GridContainer.chkKeineFreigabe.IsChecked.Value
            m_CatalogRightsGrid.Refresh()
        End If

    End Sub
    ''' <summary>
    ''' Answering No closes without saving and drops any pending changes.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        If cmdSave.Enabled Then
            If MsgBox("Wollen Sie die Änderungen speichern?", vbYesNo + vbQuestion, "Speichern...") = MsgBoxResult.Yes Then
                cmdSave.PerformClick()
                ' cmdSave_Click catches its own errors; a failed save leaves the button enabled,
                ' and the control stays open.
                If cmdSave.Enabled Then Exit Sub
            End If
        End If
        RaiseEvent Closed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Writes only in instance mode and only when the grid has no pending changed items. Every item
    ''' in ItemsDomain that passes the date check is saved, and items that fail are skipped without
    ''' a message.
    ''' </summary>
    Private Sub cmdSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAll.Click
        Try
            If m_IsInstance Then
                If m_CatalogRightsGridLieg.ItemsDomain IsNot Nothing AndAlso m_CatalogRightsGridLieg.ItemsDomain.Count > 0 Then
                    If m_CatalogRightsGridLieg.ChangedItems Is Nothing OrElse Not m_CatalogRightsGridLieg.ChangedItems.Count > 0 Then

                        For Each ir As CatalogItemRightsIns In m_CatalogRightsGridLieg.ItemsDomain.Values
                            If FMUmweltLayer.DatuemerPruefen(ir.Erinnerung, ir.Termin) Then
                                FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(ir, m_UID, m_ds)
                            End If
                        Next
                    End If
                End If
            End If
            ' This message appears whenever no exception is thrown, including in reference mode,
            ' where this handler writes nothing.
            MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Speichern...")
        Catch ex As Exception
            MsgBox("Fehler beim Speichern. " + ex.Message, vbCritical)
            ' The second box shows the full exception text, including the stack trace.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' In instance mode all changed items are checked before anything is written, and the first
    ''' failing item stops the whole save with cmdSave still enabled. In reference mode items,
    ''' groups, subgroups and the catalog header with its footer are saved in that order.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            If m_IsInstance Then
                If m_CatalogRightsGridLieg.ChangedItems IsNot Nothing AndAlso m_CatalogRightsGridLieg.ChangedItems.Count > 0 Then
                    For Each ir As CatalogItemRightsIns In m_CatalogRightsGridLieg.ChangedItems
                        If Not (FMUmweltLayer.DatuemerPruefen(ir.Erinnerung, ir.Termin)) Then
                            MsgBox("Termin und Erinnerung müssen entweder beide gesetzt oder beide leer sein!", vbExclamation, "Speichern")
                            Exit Sub
                        End If
                        ' The date check runs only when both values are present; for example, a
                        ' reminder after its due date stops the save.
                        If ir.Erinnerung.HasValue AndAlso ir.Termin.HasValue AndAlso ir.Erinnerung > ir.Termin Then
                            MsgBox("Erinnerung darf nicht nach dem Termin liegen", MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If
                    Next
                    Dim sql As String

                    ' Writes every item in ItemsDomain, not only the changed ones, after the loop
                    ' above has checked the changed ones.
                    For Each ir As CatalogItemRightsIns In m_CatalogRightsGridLieg.ItemsDomain.Values
                        ' The stored editor is read before UpdateItemRightsLieg, so the row still
                        ' holds the old value to compare with ir.Bearbeiter. A database null reads
                        ' as an empty string.
                        sql = "select bearbeiter from t_umw_items where autoid=" & ir.DbId
                        Dim dt As DataTable = m_ds.RunQuery(sql)
                        FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(ir, m_UID, m_ds)
                        If dt.Rows.Count > 0 Then
                            If dt.Rows(0).Item("Bearbeiter").ToString() <> ir.Bearbeiter Then
                                'bearbeiter wurde geändert
                                FMCommon.InsertIntoHistory(m_ds, "Umweltmanagement", "Rechtsregister", "Bearbeiter wurde geändert", "Der Bearbeiter wurde geändert --> die Quittierung beim Rechtsregister wurde rückgesetzt. ItemAutoid:" & ir.DbId, m_UID)
                                sql = "update t_umw_items set quittiert=0,ueberpruefungabgeschlossen='',durchgefuehrt = NULL where autoid =" & ir.DbId
                                FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "bearbeiter wurde geändert-quittierung wurde rückgesetzt ", sql)
                                m_ds.ExcecuteNonQuery(sql)
                            End If
                        End If

                    Next
                    ' For each item whose editor changed, a history entry and an SQL log entry were
                    ' written before the reset query set acknowledged to 0, emptied the completed-check
                    ' text and set the done date to NULL.
                    m_CatalogRightsGridLieg.ChangedItems.Clear()
                End If
            Else
                If m_CatalogRightsGrid.ChangedItems IsNot Nothing AndAlso m_CatalogRightsGrid.ChangedItems.Count > 0 Then
                    For Each ir As CatalogItemRightsRef In m_CatalogRightsGrid.ChangedItems
                        FMUmweltRechtsregisterLayer.UpdateItemRights(ir, m_ds)
                    Next
                    m_CatalogRightsGrid.ChangedItems.Clear()
                End If

                ' ChangedGroups and ChangedUGroups are read without a Nothing check, so the
                ' reference grid must always provide both collections.
                If m_CatalogRightsGrid.ChangedGroups.Count > 0 Then
                    For Each iog As CatalogGroup In m_CatalogRightsGrid.ChangedGroups
                        FMUmweltRechtsregisterLayer.UpdateOGroup(iog, m_ds)
                    Next
                End If

                If m_CatalogRightsGrid.ChangedUGroups.Count > 0 Then

                    For Each ug As CatalogUGroup In m_CatalogRightsGrid.ChangedUGroups
                        FMUmweltRechtsregisterLayer.UpdateUGroup(ug, m_ds)
                    Next
                End If

                FMUmweltRechtsregisterLayer.UpdateRechtsregisterRef(m_CatalogRightsRef.Id, m_CatalogRightsRef.Name, m_CatalogRightsRef.Description, m_CatalogRightsRef.Footer, m_CatalogRightsRef.gueltigBis, m_UID, m_CatalogRightsRef.CreateDt, m_ds)
            End If
            ' Reached only when nothing above threw. Disabling cmdSave is what cmdClose_Click
            ' treats as saved.
            m_Dirty = False
            cmdSave.Enabled = False
            If cmdSave.Tag Is Nothing Then
                MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Speichern...")
            End If
        Catch ex As Exception
            ' On an exception cmdSave keeps its enabled state, so the changes count as unsaved.
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogRightsEdit), "Fehler beim Speichern.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks in the HeaderImages folder under the plug-in data path. Only a name that is logoright
    ''' in lowercase with an extension of exactly three characters is used; LogoRight.png matches,
    ''' logoright.jpeg does not. If several match, the last file processed wins.
    ''' </summary>
    Private Sub LoadImages(tGridContainer As ucREGHeader)
        Dim sMappe As String = IO.Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "HeaderImages")
        If IO.Directory.Exists(sMappe) Then
            Dim asDateien As String()
            asDateien = System.IO.Directory.GetFiles(sMappe, "logo*.*")

            For Each sDatei As String In asDateien
                Dim sName As String = System.IO.Path.GetFileName(sDatei)
                If sName.ToLower Like "logoright.???" Then
                    ' Image.FromFile keeps the file locked until the image is disposed, so Using
                    ' releases it as soon as it has been converted.
                    Using orgLogo As System.Drawing.Image = System.Drawing.Image.FromFile(sDatei)
                        tGridContainer.imgRight.Source = TORTERIO.Wpf.Common.ImageUtil.FromImage(orgLogo)
                    End Using
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Raises Closed directly, without the unsaved-changes prompt that cmdClose_Click shows.
    ''' </summary>
    Public Sub CloseControl()

        RaiseEvent Closed(Me, EventArgs.Empty)

    End Sub

End Class
