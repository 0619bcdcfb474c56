' Edits a rights register catalog in one of two modes: reference mode works on the catalog
' template, and instance mode works on a site's copy of it, with the site id read from the IDT
' column. The constructor loads the catalog rows and picks a security policy. It then builds a
' ucREGHeader holding a CatalogRightsGrid in the matching mode and wires the grid and header
' events to the handlers below. Grid edits and footer changes set the dirty flag and enable Save,
' and cmdSave_Click validates and writes the collected changes. Closing offers to save pending
' changes, then raises Closed for the host.
Imports TORTERIO.PlugInLib
Imports System.IO
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO.LogHandler
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.Wpf.Common
Imports System.Windows
Imports System.Windows.Controls


Public Class ucCatalogRightsEditWPF

    Dim m_ds As TORTERIODataSource
    ''' <summary>
    ''' Chosen in the constructor: project-dependent for the instance's site in instance mode,
    ''' general otherwise. Its AllowWrite and GroupLevel decide the button, link and footer states.
    ''' </summary>
    Dim m_SecPol As DRARALIOSecurityPolicy

    Dim m_CatalogIdRef As Integer
    ''' <summary>
    ''' Parsed from the constructor's string argument in both modes, but it is used only by the
    ''' instance-mode grid, filter and save paths.
    ''' </summary>
    Dim m_CatalogIdIns As Integer
    ''' <summary>
    ''' Exactly one of these two grids is created, depending on m_IsInstance: m_CatalogRightsGrid in
    ''' reference mode, m_CatalogRightsGridLieg in instance mode. Handlers that touch only one of
    ''' them must be reachable only in that mode.
    ''' </summary>
    Private m_CatalogRightsGrid As CatalogRightsGrid
    Private m_CatalogRightsGridLieg As CatalogRightsGrid
    Dim m_CatalogRefRow As DataRow
    Dim m_CatalogInsRow As DataRow

    Private m_CatalogRightsRef As Rechtsregister
    Private m_CatalogRightsIns As Rechtsregister
    ''' <summary>
    ''' Set only in instance mode, from the instance row's IDT column. It feeds the security policy,
    ''' the editor filter query and the document key.
    ''' </summary>
    Private m_RkvID As String
    Private m_IsInstance As Boolean
    Private m_UID As Integer
    Private m_Jahr As String
    ''' <summary>
    ''' Raised by grid and footer changes and cleared only by a save that reaches its end.
    ''' cmdSaveAll_Click does not reset it.
    ''' </summary>
    Private m_Dirty As Boolean = False
    Private m_GridContainer As ucREGHeader

    ''' <summary>
    ''' Raised by cmdClose_Click once any requested save has succeeded or been declined.
    ''' </summary>
    Public Event Closed(ByVal sender As Object, ByVal e As System.EventArgs)

    Public ReadOnly Property Dirty() As Boolean
        Get
            Return m_Dirty
        End Get
    End Property

    ''' <summary>
    ''' Passed to whichever grid is created. When it is not Nothing, the editor filter combo is
    ''' disabled.
    ''' </summary>
    Public Property FilterListItemDefs As List(Of Integer)

    Public Sub New(ByVal ds As TORTERIO.XMLStructure.TORTERIODataSource, ByVal CatalogIdRef As Integer, ByVal CatalogIdIns As String, ByVal IsInstance As Boolean, ByVal Jahr As String, ByVal filteredItems As List(Of Integer))

        InitializeComponent()

        m_ds = ds
        m_CatalogIdRef = CatalogIdRef
        ' CInt runs here in both modes, so CatalogIdIns must be a numeric string even when
        ' IsInstance is False.
        m_CatalogIdIns = CInt(CatalogIdIns)
        m_IsInstance = IsInstance
        FilterListItemDefs = filteredItems
        m_Jahr = Jahr
        m_UID = DRARALIOSecurityProvider.CurrentUser.ID

        ' CStr is used on Name and CreateDT, so those columns must hold a value; ToString on the
        ' others turns a DBNull into an empty string instead of throwing.
        m_CatalogRefRow = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_CatalogIdRef, ds)
        m_CatalogRightsRef = New Rechtsregister(CInt(m_CatalogRefRow("IDN")),
                                                CStr(m_CatalogRefRow("Name")),
                                                m_CatalogRefRow("Description").ToString,
                                                m_CatalogRefRow("Footer").ToString,
                                                m_CatalogRefRow("GueltigBis").ToString,
                                                CStr(m_CatalogRefRow("CreateDT")))

        Dim txt As String
        Dim txtLieg As String = ""
        If m_IsInstance Then
            m_CatalogInsRow = FMUmweltRechtsregisterLayer.SelectRechtsregisterIns(CInt(CatalogIdIns), m_ds)

            '' Rubrikname
            m_RkvID = CStr(m_CatalogInsRow("IDT"))
            txt = CStr(m_CatalogInsRow("Description"))
            ' Fills the second header line; in reference mode txtLieg stays empty.
            txtLieg = FMLiegenschaftsLayer.GetLiegDaten(m_ds, m_RkvID, True, True)

            '' Catalog
            m_CatalogRightsIns = New Rechtsregister(CInt(m_CatalogInsRow("IDN")),
                                                CStr(m_CatalogInsRow("CatalogIdRef")),
                                                CStr(m_CatalogInsRow("Name")),
                                                CStr(m_CatalogInsRow("Description")),
                                                m_CatalogInsRow("Administrators").ToString,
                                                m_CatalogInsRow("Responsibles").ToString,
                                                m_CatalogInsRow("LastCheck").ToString,
                                                m_CatalogInsRow("NextCheck").ToString,
                                                m_CatalogInsRow("Footer").ToString,
                                                m_CatalogInsRow("CreateDT").ToString)
            ' The policy is looked up for the instance's site, so write rights can differ per site
            ' for the same catalog.
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("UmweltmanagementRechtsregister", m_RkvID)
        Else
            txt = CStr(m_CatalogRefRow("Description"))
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicy("UmweltmanagementRechtsregister")
        End If

        ' Both save buttons start disabled in every case, either through XAML or through this
        ' block. Here they are kept off when the policy denies writing.
        If Not m_SecPol.AllowWrite Then
            cmdSave.IsEnabled = False
            cmdSaveAll.IsEnabled = False
        End If


        '' UserControl in Host einhängen
        m_GridContainer = New ucREGHeader

        ' With a fixed item filter supplied by the caller, the user may not change the editor
        ' filter.
        If FilterListItemDefs IsNot Nothing Then m_GridContainer.cmbBearbeiter.IsEnabled = False

        '' Auto-Height, Autobreite
        m_GridContainer.Width = Double.NaN
        ' NaN is WPF's "Auto", so the header sizes itself to its host and content.
        m_GridContainer.Height = Double.NaN


        '' Bilder laden
        Call LoadImages(m_GridContainer)


        '' Kopfdaten
        m_GridContainer.txtHeaderLine1.Text = UwmMain.p_Rechtsregister & "(" & txt & ")"
        ' Stays empty in reference mode, where txtLieg is never assigned.
        m_GridContainer.txtHeaderLine2.Text = txtLieg

        '' OG anlegen
        m_GridContainer.lnkNewOG.Visibility = IIf(m_SecPol.AllowWrite And (m_SecPol.GroupLevel <= 500),
                                                                        Visibility.Visible, Visibility.Collapsed)

        '' Dokumente
        m_GridContainer.lnkDoc.Visibility = m_GridContainer.lnkNewOG.Visibility

        '' Footer
        m_GridContainer.txtFooter.DataContext = m_CatalogRightsRef
        ' Any property change on the reference header, not only Footer, marks the control dirty.
        AddHandler m_CatalogRightsRef.PropertyChanged, AddressOf OnFooterChanged
        ' Not binds tighter than Or, so the footer is editable only in reference mode with write
        ' rights and GroupLevel <= 500. Example: instance mode with full rights gives False Or
        ' True, which is read-only.
        m_GridContainer.txtFooter.IsReadOnly = Not (m_SecPol.AllowWrite And (m_SecPol.GroupLevel <= 500)) Or m_IsInstance

        '' Expander expand / collapse
        m_GridContainer.expFooter.IsExpanded = (m_GridContainer.txtFooter.Text <> String.Empty)


        ' These checkboxes are collapsed in reference mode, so their handlers, which use the
        ' instance grid, only run in instance mode.
        AddHandler m_GridContainer.chkOnlyQuitt.Click, AddressOf OnShowOnlyQuitt
        AddHandler m_GridContainer.chkOnlyNOTQuitt.Click, AddressOf OnShowOnlyNOTQuitt


        If m_IsInstance Then
            m_CatalogRightsGridLieg = New CatalogRightsGrid(m_SecPol, CatalogRightsGrid.REGMode.Instance, FilterListItemDefs)
            ' Fill receives only the reference id. The instance id reaches the grid through this
            ' property, which is set ahead of Fill.
            m_CatalogRightsGridLieg.CatalogIdIns = m_CatalogIdIns
            m_CatalogRightsGridLieg.Fill(m_CatalogIdRef, ds)
            m_CatalogRightsGridLieg.Width = Double.NaN
            m_GridContainer.srvGrid.Content = m_CatalogRightsGridLieg

            m_GridContainer.tbGueltigBis.Visibility = System.Windows.Visibility.Collapsed

            ' Appends to the label text already present. Right keeps the last seven characters, so
            ' a ten-character value loses its first three, and an empty value leaves the label
            ' unchanged.
            m_GridContainer.tbLastCheck.Text &= If(m_CatalogRightsIns.LastCheck = String.Empty, "", Right(m_CatalogRightsIns.LastCheck, 7))
            m_GridContainer.tbNextCheck.Text &= If(m_CatalogRightsIns.NextCheck = String.Empty, "", Right(m_CatalogRightsIns.NextCheck, 7))


            ' The group link is forced off in instance mode, so OnNewOGClicked, which uses the
            ' reference grid, can only run in reference mode.
            m_GridContainer.lnkNewOG.Visibility = Visibility.Collapsed
            m_GridContainer.chkKeineFreigabe.Visibility = Visibility.Collapsed
            m_GridContainer.chkOhneLiegObjZuweisung.Visibility = Visibility.Collapsed

            ' In instance mode the combo lists the editors of this catalog instance; its value
            ' drives the grid's PNR filter.
            FillFilterCombo(m_GridContainer.cmbBearbeiter)
            AddHandler m_CatalogRightsGridLieg.NewItem, AddressOf OnNewItemClicked
            AddHandler m_CatalogRightsGridLieg.DirtyStateChanged, AddressOf OnDirtyChanged
            AddHandler m_CatalogRightsGridLieg.SaveData, AddressOf OnSaveData
        Else

            ' FilterListItemDefs is passed here too, though the combo it disables is hidden in
            ' reference mode anyway.
            m_CatalogRightsGrid = New CatalogRightsGrid(m_SecPol, CatalogRightsGrid.REGMode.Reference, FilterListItemDefs)
            m_CatalogRightsGrid.Fill(m_CatalogIdRef, ds)
            m_CatalogRightsGrid.Width = Double.NaN
            m_GridContainer.srvGrid.Content = m_CatalogRightsGrid

            m_GridContainer.tbGueltigBis.TextWrapping = TextWrapping.WrapWithOverflow
            ' Appends the raw gueltigBis string; an empty value shows only the prefix.
            m_GridContainer.tbGueltigBis.Text = "gültig bis: " & m_CatalogRightsRef.gueltigBis

            m_GridContainer.tbLastCheck.Visibility = System.Windows.Visibility.Collapsed
            m_GridContainer.tbNextCheck.Visibility = System.Windows.Visibility.Collapsed


            ' In reference mode the link is shown only with the rights checked above. The
            ' documents link is hidden, so OnShowDocuments is reachable only in instance mode.
            If m_SecPol.AllowWrite And (m_SecPol.GroupLevel <= 500) Then m_GridContainer.lnkNewOG.Visibility = Visibility.Visible
            m_GridContainer.lnkDoc.Visibility = Visibility.Collapsed
            m_GridContainer.chkOnlyQuitt.Visibility = Visibility.Collapsed
            m_GridContainer.chkOnlyNOTQuitt.Visibility = Visibility.Collapsed

            ' The combo is relabelled, widened and filled with sites, then hidden below.
            ' LiegIdSelected is therefore only changed through its initial selection, which fires
            ' no handler.
            m_GridContainer.lblBearbeiter.Content = "Liegenschaft"
            m_GridContainer.cmbBearbeiter.Width = 300

            FillFilterCombo(m_GridContainer.cmbBearbeiter)

            m_GridContainer.lblBearbeiter.Visibility = Visibility.Collapsed
            m_GridContainer.cmbBearbeiter.Visibility = Visibility.Collapsed


            ' Both modes wire the same three handlers, which branch on m_IsInstance where the
            ' grids differ.
            AddHandler m_CatalogRightsGrid.NewItem, AddressOf OnNewItemClicked
            AddHandler m_CatalogRightsGrid.DirtyStateChanged, AddressOf OnDirtyChanged
            AddHandler m_CatalogRightsGrid.SaveData, AddressOf OnSaveData

        End If
        AddHandler m_GridContainer.hylNewOG.Click, AddressOf OnNewOGClicked
        AddHandler m_GridContainer.hylDoc.Click, AddressOf OnShowDocuments


        ' The header is added only after both modes are fully set up, so it shows in its final
        ' state.
        grdRegGrid.Children.Add(m_GridContainer)
    End Sub

    ''' <summary>
    ''' Binds the combo to a DataTable with an added "show all" row at index 0 and selects it. The
    ''' SelectionChanged handler is attached only after SelectedIndex is set, so filling does not
    ''' refresh the grid. Each call adds one more handler, and the constructor calls it once.
    ''' </summary>
    Private Sub FillFilterCombo(ByVal cmb As System.Windows.Controls.ComboBox)
        Try

            If m_IsInstance Then

                Dim dt As DataTable = FMUmweltRechtsregisterLayer.SelectBearbeiterFromREG(m_CatalogIdIns, m_ds, m_RkvID, m_CatalogIdRef)
                ' A Nothing result disables the combo, and no handler is attached.
                If dt IsNot Nothing Then
                    Dim ndr As DataRow = dt.NewRow
                    ndr("IDENT") = "Alle anzeigen"
                    ndr("PNR") = Nothing
                    dt.Rows.InsertAt(ndr, 0)
                    cmb.DisplayMemberPath = "IDENT"
                    cmb.SelectedValuePath = "PNR"
                    Dim b As New System.Windows.Data.Binding
                    b.Source = dt
                    cmb.SetBinding(System.Windows.Controls.ComboBox.ItemsSourceProperty, b)
                    cmb.SelectedIndex = 0
                    AddHandler cmb.SelectionChanged, AddressOf OnFilterSelectionChanged
                Else
                    cmb.IsEnabled = False
                End If
            Else

                ' Builds every selectable location: each property id, plus each object as
                ' "liegid-objid". liegX joins on the first six characters, so the property name is
                ' found only when property ids are six characters long. Example: an object row
                ' "L-O" with name N shows as "W, N (L-O)", where W is the wirtschaftskoerper. For
                ' a property row obj.bez is NULL, len(NULL)>0 is not true, and it shows as "W
                ' (L)". Rows are sorted by wirtschaftskoerper, then by id.
                Dim sql As String = ""
                sql &= "select uni.rkv_id,liegx.objekttyp, liegx.wirtschaftskoerper + " & vbCrLf
                sql &= "case when len(obj.bez)>0 then ', ' + obj.bez else '' end + ' (' + uni.rkv_id + ')' as standort" & vbCrLf
                sql &= " from (" & vbTab & "select liegid as rkv_id from t_liegenschaft" & vbCrLf
                sql &= vbTab & vbTab & "union" & vbCrLf
                sql &= vbTab & vbTab & "select liegid +'-' + [objid] as rkv_id from t_objekt" & vbCrLf
                sql &= ") as uni" & vbCrLf
                sql &= "left join t_liegenschaft as lieg on uni.rkv_id=lieg.liegid" & vbCrLf
                sql &= "left join t_liegenschaft as liegX on left(uni.rkv_id,6)=liegx.liegid" & vbCrLf
                sql &= "left join t_objekt as obj on uni.rkv_id=(obj.liegid + '-' + obj.objid)" & vbCrLf
                sql &= "order by liegx.wirtschaftskoerper,uni.rkv_id"

                Dim dt As DataTable = m_ds.RunQuery(sql)
                Dim ndr As DataRow = dt.NewRow
                ' "Standort" and "standort" reach the same column because DataTable column lookup
                ' ignores case when names do not clash.
                ndr("Standort") = "Alle Liegenschaften"
                ndr("rkv_id") = ""
                dt.Rows.InsertAt(ndr, 0)
                cmb.DisplayMemberPath = "standort"
                cmb.SelectedValuePath = "rkv_id"
                Dim b As New System.Windows.Data.Binding
                b.Source = dt
                cmb.SetBinding(System.Windows.Controls.ComboBox.ItemsSourceProperty, b)
                cmb.SelectedIndex = 0
                AddHandler cmb.SelectionChanged, AddressOf OnFilterSelectionChanged
            End If

        Catch ex As Exception
            ' On any failure the combo keeps whatever state it reached, and the constructor
            ' continues.
            MsgBox("Fehler beim Laden der Filter!" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts for a group name; cancelling does nothing, and a blank or whitespace-only name is
    ''' rejected. The group is added to the reference catalog, and the reference grid reloads to
    ''' show it.
    ''' </summary>
    Private Sub OnNewOGClicked(sender As Object, e As RoutedEventArgs)

        Dim FInput1 As New FInput
        FInput1.Text = "Gruppe anlegen..."
        FInput1.Caption = "Name:"
        FInput1.Value = "Neue Gruppe 1"

        If FInput1.ShowDialog() = Forms.DialogResult.OK Then
            If FInput1.Value.Trim = String.Empty Then
                MsgBox("Name der Gruppe darf nicht leer sein!", MsgBoxStyle.Exclamation, "Gruppe anlegen...")
                Return
            End If

            '' Gruppe anlegen
            FMUmweltRechtsregisterLayer.InsertOGroup(m_CatalogIdRef, FInput1.Value, m_ds)
            m_CatalogRightsGrid.Refresh()

        End If
    End Sub

    Private Sub OnShowDocuments(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Combines the site id and reference catalog id. Example: site "X" and catalog 12 give
        ' "X-REG-C12", so each site has its own document set per catalog.
        Dim Key As String = m_RkvID & "-REG-C" & m_CatalogIdRef

        '' Kannschreiben prüfen
        Dim AllowWrite As Boolean = (m_SecPol.AllowWrite And (m_SecPol.GroupLevel <= 500)) And m_IsInstance

        '' Neue Doc-Kategorien anlegen
        FMUmweltRechtsregisterLayer.AddDocCategories(m_ds)

        ' The dialog's result is not used; nothing here changes after it closes.
        Dim f As New FDoc(m_ds, UwmMain.PManager, 802, 20, Key, AllowWrite)
        f.DocServerPath = DocServerLib.DocServer.SettingDocServerPath
        f.DocServerTimeOut = DocServerLib.DocServer.SettingDocServerTimeOut
        f.DocServerVerifyPath = DocServerLib.DocServer.SettingDocServerVerifyPath
        f.DocServerUse = DocServerLib.DocServer.SettingUseDocServer
        If f.ShowDialog = Forms.DialogResult.OK Then

        End If
    End Sub

    Private Sub OnNewItemClicked(ByVal sender As Object, ByVal e As NewItemEventArgs)
        ' The number is taken before the insert. In instance mode the fourth argument is the
        ' selected editor; in reference mode the combo carries a site id instead. & "" turns the
        ' missing PNR of the "show all" row into an empty string before CStr.
        Dim iid As Integer = FMUmweltRechtsregisterLayer.GetNextItemNumberRights(e.CatalogId, e.CatalogGroupId, e.CatalogUGroupId, m_ds)
        FMUmweltRechtsregisterLayer.InsertItemRights(e.CatalogId,
                                                     e.CatalogGroupId,
                                                     e.CatalogUGroupId,
                                                     CStr(m_GridContainer.cmbBearbeiter.SelectedValue & ""),
                                                     New CatalogItemRightsRef _
                                                       (iid, "", "Neuer Eintrag", "", "", "", "", "", "", "", "", "", "", "", ""), m_ds)

    End Sub


    ''' <summary>
    ''' Same as OnNewItemClicked, except that subgroup 0 is used for both numbering and the insert,
    ''' and the combo value is passed to CStr without the &amp; "" step.
    ''' </summary>
    Private Sub OnNewItemClickedOgruppe(ByVal sender As Object, ByVal e As NewItemEventArgs)
        Dim iid As Integer = FMUmweltRechtsregisterLayer.GetNextItemNumberRights(e.CatalogId, e.CatalogGroupId, 0, m_ds)
        FMUmweltRechtsregisterLayer.InsertItemRights(e.CatalogId,
                                                     e.CatalogGroupId,
                                                     0,
                                                     CStr(m_GridContainer.cmbBearbeiter.SelectedValue),
                                                     New CatalogItemRightsRef _
                                                       (iid, "", "Neuer Eintrag", "", "", "", "", "", "", "", "", "", "", "", ""), m_ds)

    End Sub


    ''' <summary>
    ''' Speichern-Button für alle aktivieren, wenn sich Daten geändert haben.
    ''' </summary>
    Private Sub OnDirtyChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_Dirty = True
        ' Only the single Save is enabled; Save All keeps its state.
        cmdSave.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Registered on the reference header, so any change to it, including changes from the save
    ''' path, marks the control dirty again.
    ''' </summary>
    Private Sub OnFooterChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        m_Dirty = True
        cmdSave.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Grid-triggered save without the success box. cmdSave_Click suppresses the message when Tag
    ''' is not Nothing, and it catches its own exceptions, so the Tag is always reset afterwards.
    ''' </summary>
    Private Sub OnSaveData(ByVal sender As Object, ByVal e As EventArgs)
        cmdSave.Tag = "NOBOX"
        cmdSave_Click(Me, e)
        cmdSave.Tag = Nothing
    End Sub


    Private Sub OnFilterSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If m_IsInstance Then
            ' & "" turns the missing value of the "show all" row into an empty string before it
            ' reaches the grid.
            m_CatalogRightsGridLieg.PNR = CStr(m_GridContainer.cmbBearbeiter.SelectedValue & "")
            m_CatalogRightsGridLieg.Refresh()
        Else
            m_CatalogRightsGrid.LiegIdSelected = CStr(m_GridContainer.cmbBearbeiter.SelectedValue & "")
            m_CatalogRightsGrid.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each box sets only its own flag on the grid; both can be checked at once, and the grid
    ''' decides what that shows.
    ''' </summary>
    Private Sub OnShowOnlyQuitt(sender As Object, e As RoutedEventArgs)
        m_CatalogRightsGridLieg.ShowOnlyQuitt = m_GridContainer.chkOnlyQuitt.IsChecked.Value
        m_CatalogRightsGridLieg.Refresh()
    End Sub

    Private Sub OnShowOnlyNOTQuitt(sender As Object, e As RoutedEventArgs)
        m_CatalogRightsGridLieg.ShowOnlyNOTQuitt = m_GridContainer.chkOnlyNOTQuitt.IsChecked.Value
        m_CatalogRightsGridLieg.Refresh()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        '' Speichern falls notwendig
        If cmdSave.IsEnabled Then
            ' Choosing No discards the pending changes. A failed save leaves the save button
            ' enabled, and the control stays open.
            If MsgBox("Wollen Sie die Änderungen speichern?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Speichern...") = MsgBoxResult.Yes Then
                ' Called without a Tag, so a successful save here still shows the success box
                ' before closing.
                cmdSave_Click(Me, e)
                If cmdSave.IsEnabled Then Return
            End If
        End If

        RaiseEvent Closed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' This acts only in instance mode, and only when the grid has no pending changed items. Items
    ''' whose dates fail DatuemerPruefen are skipped without a message. Only then is success reported.
    ''' </summary>
    Private Sub cmdSaveAll_Click(sender As Object, e As EventArgs) Handles cmdSaveAll.Click
        Try

            ' Unlike cmdSave_Click, this writes every loaded item rather than only changed ones.
            ' It does no Erinnerung/Termin order check and no editor-change reset, and it leaves
            ' the dirty flag and Save button as they are.
            If m_IsInstance Then

                If m_CatalogRightsGridLieg.ItemsDomain IsNot Nothing AndAlso
               m_CatalogRightsGridLieg.ItemsDomain.Count > 0 Then

                    If m_CatalogRightsGridLieg.ChangedItems Is Nothing OrElse m_CatalogRightsGridLieg.ChangedItems.Count <= 0 Then
                        ' Daten in DB zurückschreiben
                        For Each itmIns As CatalogItemRightsIns In m_CatalogRightsGridLieg.ItemsDomain.Values

                            '' Datenüberprüfung
                            If FMUmweltLayer.DatuemerPruefen(itmIns.Erinnerung, itmIns.Termin) Then

                                FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(itmIns, m_UID, m_ds)
                            End If
                        Next
                        MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information, "Speichern...")
                    End If
                End If

            End If
        Catch ex As Exception
            ' The short message comes first, then the full exception text in a second box.
            MsgBox("Fehler beim Speichern. " & ex.Message, MsgBoxStyle.Critical)
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Both modes write only collected changes and finish by clearing the dirty flag and disabling
    ''' Save. Any validation Return or exception skips that step, so Save stays enabled and
    ''' cmdClose_Click keeps the control open.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Try

            '' Instanz oder Referenz
            If m_IsInstance Then

                '' Instanz
                '' Catalog-Instance-Data
                If m_CatalogRightsGridLieg.ChangedItems IsNot Nothing AndAlso
                   m_CatalogRightsGridLieg.ChangedItems.Count > 0 Then

                    ' All changed items are validated before anything is written, so one bad item
                    ' aborts the whole save with nothing stored.
                    For Each itmIns As CatalogItemRightsIns In m_CatalogRightsGridLieg.ChangedItems
                        '' Checkboxcolumn validieren
                        If Not FMUmweltLayer.DatuemerPruefen(itmIns.Erinnerung, itmIns.Termin) Then

                            MsgBox("Termin und Erinnerung müssen entweder beide gesetzt oder beide leer sein!", MsgBoxStyle.Exclamation, "Speichern")
                            Return
                        End If

                        If itmIns.Erinnerung > itmIns.Termin Then

                            MsgBox("Erinnerung darf nicht nach dem Termin liegen", MsgBoxStyle.Exclamation)
                            Return
                        End If

                    Next


                    ' Daten in DB zurückschreiben
                    For Each itmIns As CatalogItemRightsIns In m_CatalogRightsGridLieg.ChangedItems
                        ' The stored editor is read before the update overwrites it; moving this
                        ' after UpdateItemRightsLieg would hide every editor change.
                        Dim loadsql As String = "select bearbeiter from t_umw_items where autoid=" & itmIns.DbId
                        Dim dat As DataTable = m_ds.RunQuery(loadsql)
                        FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(itmIns, m_UID, m_ds)

                        If dat.Rows.Count > 0 Then

                            ' A DBNull stored value gives "", and VB compares a Nothing string
                            ' equal to "". So a missing editor replaced by an empty one triggers
                            ' no reset; "A" replaced by "B" does.
                            If dat.Rows(0)("Bearbeiter").ToString <> itmIns.Bearbeiter Then
                                TORTERIO.BLL.FMCommon.InsertIntoHistory(m_ds, "Umweltmanagement", "Rechtsregister", "Bearbeiter wurde geändert", "Der Bearbeiter wurde geändert --> die Quittierung beim Rechtsregister wurde rückgesetzt. ItemAutoid:" & itmIns.DbId, m_UID)

                                ' A changed editor clears the acknowledgement fields of that item
                                ' in the database. It is logged first, then executed.
                                loadsql = "update t_umw_items set quittiert=0,ueberpruefungabgeschlossen='',durchgefuehrt = NULL where autoid =" & itmIns.DbId

                                FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "bearbeiter wurde geändert-quittierung wurde rückgesetzt ", loadsql)
                                m_ds.ExcecuteNonQuery(loadsql)
                            End If

                        End If
                    Next

                    ' Cleared only after every item is written; an exception midway leaves the
                    ' list intact, with the earlier items already stored.
                    m_CatalogRightsGridLieg.ChangedItems.Clear()

                End If

            Else

                '' Referenz
                '' Catalog-Reference-Data
                If m_CatalogRightsGrid.ChangedItems IsNot Nothing AndAlso
                   m_CatalogRightsGrid.ChangedItems.Count > 0 Then

                    For Each itmRef As CatalogItemRightsRef In m_CatalogRightsGrid.ChangedItems
                        FMUmweltRechtsregisterLayer.UpdateItemRights(itmRef, m_ds)
                    Next
                    m_CatalogRightsGrid.ChangedItems.Clear()

                End If


                '' Group-Changes
                If m_CatalogRightsGrid.ChangedGroups.Count > 0 Then
                    ' Group and subgroup changes are written in reference mode only; instance mode
                    ' does not save them.
                    For Each grp As CatalogGroup In m_CatalogRightsGrid.ChangedGroups
                        FMUmweltRechtsregisterLayer.UpdateOGroup(grp, m_ds)
                    Next
                End If

                '' UGroup-Changes
                If m_CatalogRightsGrid.ChangedUGroups.Count > 0 Then
                    For Each ugrp As CatalogUGroup In m_CatalogRightsGrid.ChangedUGroups
                        FMUmweltRechtsregisterLayer.UpdateUGroup(ugrp, m_ds)
                    Next
                End If
                ' The reference header is written on every reference-mode save, even when only
                ' items changed.
                FMUmweltRechtsregisterLayer.UpdateRechtsregisterRef(m_CatalogRightsRef.Id,
                                                                m_CatalogRightsRef.Name,
                                                                m_CatalogRightsRef.Description,
                                                                m_CatalogRightsRef.Footer,
                                                                m_CatalogRightsRef.gueltigBis,
                                                                m_UID,
                                                                m_CatalogRightsRef.CreateDt,
                                                                m_ds)
            End If

            m_Dirty = False
            cmdSave.IsEnabled = False

            ' A Tag set by OnSaveData suppresses this box.
            If cmdSave.Tag Is Nothing Then
                MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information, "Speichern...")
            End If
        Catch ex As Exception
            ' Dirty and Save keep their state on failure, so the changes can be saved again.
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogRightsEdit), "Fehler beim Speichern.", ex)
        End Try
    End Sub

    Private Sub LoadImages(ByVal tGridContainer As ucREGHeader)
        '' Bild Header rechts
        Dim imageDir As String = Path.Combine(PlugInManager.AppDataPath, "HeaderImages")
        If Directory.Exists(imageDir) Then
            ' Only files starting with "logo" are listed, and the lowercase name must then be
            ' "logoright." plus exactly three characters. "LogoRight.png" matches;
            ' "logoright.jpeg" does not. If several match, the last one listed wins.
            Dim ImageList As String() = Directory.GetFiles(imageDir, "logo*.*")
            For Each file As String In ImageList
                Dim Name As String = Path.GetFileName(file)
                If Name.ToLower Like "logoright.???" Then

                    ' The Drawing image is disposed as soon as the conversion call returns.
                    Using img As System.Drawing.Image = System.Drawing.Image.FromFile(file)
                        tGridContainer.imgRight.Source = ImageUtil.FromImage(img)
                    End Using

                End If
            Next


        End If

    End Sub


End Class
