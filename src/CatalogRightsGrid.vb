' Lays out a catalog in a WPF grid as top group rows, their sub group rows and item rows, with one
' column per item property, in Reference or Instance mode. Fill clears the grid and calls
' LoadOGroups, whose nested calls to AddOGroup, AddUGroup and AddItem build the whole tree in one
' pass. Refresh instead re-queries and reconciles: it adds new groups and items and removes rows
' that no longer come back. Row positions are never stored; they come from group TextBox rows plus
' counts in m_UGroupsDomain and m_ItemsDomain. Two-way bindings and PropertyChanged feed the
' Changed lists and DirtyStateChanged.
Imports System.Windows.Controls
Imports System.ComponentModel
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Uwm
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports TORTERIO.LogHandler
Imports TORTERIO.Wpf.Common

''' <summary>
''' Row 0 holds the column headers. Below it, each top group row is followed by its sub group rows,
''' and each sub group row by its item rows. Columns before m_ColOffset hold per-row buttons, and
''' each remaining column holds one item property.
''' </summary>
Public Class CatalogRightsGrid
    Inherits Grid
    ''' <summary>
    ''' Upper limit on names, passed both to the person selector in OnIPASelect and to the document
    ''' dialog in OnAddDocs.
    ''' </summary>
    Public Const MAX_NAMES As Integer = 10

    ''' <summary>
    ''' Data source for every query and update. It is set by Fill, so CatalogIdIns can only reload
    ''' the instance row once Fill has run at least once.
    ''' </summary>
    Private m_ds As ISH.XMLStructure.TORTERIODataSource

    ''' <summary>
    ''' Policy given to the constructor. AllowWrite and IsElemetReadOnly derive editing rights from
    ''' its AllowWrite flag and GroupLevel.
    ''' </summary>
    Private m_SecPol As LROOESecurityPolicy
    ''' <summary>
    ''' Inherited policies. The first decides whether the sort button appears in CreateColumnHeader
    ''' and whether the transfer button is usable in AddItem. The second decides, together with
    ''' m_SecPol, whether the push-to-all receipt button is shown.
    ''' </summary>
    Private m_SecPolRechtsregister As LROOESecurityPolicy
    Private m_SecAllePktAbschliessen As LROOESecurityPolicy

    Private m_drREGRef As DataRow
    ''' <summary>
    ''' Catalog being shown. It is set by Fill and reused by Refresh and by every button handler.
    ''' </summary>
    Private m_CatalogID As Integer
    ''' <summary>
    ''' Maps a top group IDN to its name TextBox. Refresh uses the keys to tell known groups from
    ''' new ones, and uses the TextBox's Grid.Row as the anchor for inserting new sub groups.
    ''' </summary>
    Private m_OGroups As New Dictionary(Of Integer, FrameworkElement)
    ''' <summary>
    ''' Maps a sub group IDN to its name TextBox. AddItem reads its Grid.Row to place item rows, so
    ''' the entry must exist before any item of that sub group is added.
    ''' </summary>
    Private m_UGroups As New Dictionary(Of Integer, FrameworkElement)
    ''' <summary>
    ''' Sub group domain objects. Refresh counts them per top group when computing insertion rows,
    ''' and uses them to find the top group of a sub group being removed.
    ''' </summary>
    Private m_UGroupsDomain As New Dictionary(Of Integer, CatalogUGroup)
    ''' <summary>
    ''' Elements dropped with a top group: the group's own buttons and the delete or note buttons of
    ''' its items. The items' property controls are listed only under their sub group.
    ''' </summary>
    Private m_ItemsByOGroup As New Dictionary(Of Integer, List(Of UIElement))
    ''' <summary>
    ''' Every element created for a sub group's buttons and item rows, excluding its name TextBox.
    ''' Refresh uses it to find an item's row and to remove a whole sub group.
    ''' </summary>
    Private m_ItemsByUGroup As New Dictionary(Of Integer, List(Of UIElement))
    ''' <summary>
    ''' Maps item Id to each item currently laid out. Membership decides whether Refresh adds an
    ''' item, and the number of entries per sub group gives the row of the next item.
    ''' </summary>
    Private m_ItemsDomain As New Dictionary(Of Integer, CatalogItemRightsRef)

    ''' <summary>
    ''' Objects whose properties changed, each listed once, in order of first change. This class
    ''' only adds to these lists; reading and clearing them is left to the owner.
    ''' </summary>
    Private m_ChangedItems As New List(Of CatalogItemRightsRef)
    Private m_ChangedGroups As New List(Of CatalogGroup)
    Private m_ChangedUGroups As New List(Of CatalogUGroup)

    ''' <summary>
    ''' Distinct existing UeberpruefungAbgeschlossen values, used as the pick list for that column's
    ''' ComboBox. FillStaticViews fills it before any item is built.
    ''' </summary>
    Private m_UeberpruefungAbgeschlossen As DataView

    ''' <summary>
    ''' Reference shows the catalog with edit buttons. Instance shows the items of the instance row
    ''' selected through CatalogIdIns, filtered by IsShownInInstance, with read-only group names.
    ''' </summary>
    Private m_Mode As REGMode = REGMode.Reference

    'Instanz zusätzlich
    Private m_CatalogID_Ins As Integer
    ''' <summary>
    ''' Instance row. Its idt value and the first six characters of idt decide which items are
    ''' shown, and its responsibles value can open receipt fields in IsElemetReadOnly.
    ''' </summary>
    Private m_drREGIns As DataRow

    ''' <summary>
    ''' Raised by OnAddItem with the catalog, top group and sub group ids. The grid then renumbers
    ''' and refreshes, so the new row appears only if the handler has stored an item before
    ''' returning.
    ''' </summary>
    Public Event NewItem(ByVal sender As Object, ByVal e As NewItemEventArgs)
    ''' <summary>
    ''' Raised when an object first enters one of the Changed lists, not on later edits of the same
    ''' object.
    ''' </summary>
    Public Event DirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised by OnAddItem while IsDirty, so pending edits can be stored before the item list is
    ''' queried again.
    ''' </summary>
    Public Event SaveData As EventHandler

    ''' <summary>
    ''' Returns the live list itself, so a caller sees later additions and any change it makes is
    ''' seen here.
    ''' </summary>
    Public ReadOnly Property ChangedItems() As List(Of CatalogItemRightsRef)
        Get
            Return m_ChangedItems
        End Get
    End Property

    Public ReadOnly Property ChangedGroups() As List(Of CatalogGroup)
        Get
            Return m_ChangedGroups
        End Get
    End Property

    Public ReadOnly Property ChangedUGroups() As List(Of CatalogUGroup)
        Get
            Return m_ChangedUGroups
        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary that also drives row placement. Changing it from outside shifts
    ''' where AddItem and Refresh put rows.
    ''' </summary>
    Public ReadOnly Property ItemsDomain() As Dictionary(Of Integer, CatalogItemRightsRef)
        Get
            Return m_ItemsDomain
        End Get
    End Property

    Public Property CatalogIdIns() As Integer
        Get
            Return m_CatalogID_Ins
        End Get
        Set(ByVal value As Integer)
            m_CatalogID_Ins = value
            ' Before Fill has supplied the data source, only the id is kept. Fill fetches the
            ' instance row itself in any case.
            If Not m_ds Is Nothing Then
                m_drREGIns = FMUmweltRechtsregisterLayer.SelectRechtsregisterIns(m_CatalogID_Ins, m_ds)
            End If
        End Set
    End Property

    Private m_PNR As String = Nothing
    ''' <summary>
    ''' Filter values like this one are read only when Fill or Refresh runs a query. Setting a
    ''' property does not reload the grid.
    ''' </summary>
    Public Property PNR() As String
        Get
            Return m_PNR
        End Get
        Set(ByVal value As String)
            m_PNR = value
        End Set
    End Property

    ''' <summary>
    ''' Used by the Reference item query and by DeleteItemRight. The Instance queries do not read
    ''' it.
    ''' </summary>
    Private m_LiegIdSelected As String
    Public Property LiegIdSelected() As String
        Get
            Return m_LiegIdSelected
        End Get
        Set(ByVal value As String)
            m_LiegIdSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the group queries and the Instance item query, but not to the Reference item
    ''' query. The same holds for ShowOnlyNOTQuitt.
    ''' </summary>
    Private m_ShowOnlyQuitt As Boolean = False
    Public Property ShowOnlyQuitt() As Boolean
        Get
            Return m_ShowOnlyQuitt
        End Get
        Set(ByVal value As Boolean)
            m_ShowOnlyQuitt = value
        End Set
    End Property

    Private m_ShowOnlyNOTQuitt As Boolean = False
    Public Property ShowOnlyNOTQuitt() As Boolean
        Get
            Return m_ShowOnlyNOTQuitt
        End Get
        Set(ByVal value As Boolean)
            m_ShowOnlyNOTQuitt = value
        End Set
    End Property

    Private m_IsDirty As Boolean = False
    ''' <summary>
    ''' Set to True by the first tracked change. It is not reset anywhere in this class.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return m_IsDirty
        End Get
    End Property

    Private m_Textfilter As String = ""
    ''' <summary>
    ''' Passed to both item queries but to neither group query, so a text filter can leave groups
    ''' with no item rows.
    ''' </summary>
    Public Property Textfilter() As String
        Get
            Return m_Textfilter
        End Get
        Set(ByVal value As String)
            m_Textfilter = value
        End Set
    End Property

    '12.05.2020 Nur zugewiesene LiegObjekte anzeigen
    Private m_ShowOnlyWithLiegObjektzuw As Boolean = False
    ''' <summary>
    ''' Only the Reference item query receives this flag. The same holds for ShowNichtFreigegebene.
    ''' </summary>
    Public Property ShowOnlyWithLiegObjektzuweisung() As Boolean
        Get
            Return m_ShowOnlyWithLiegObjektzuw
        End Get
        Set(ByVal value As Boolean)
            m_ShowOnlyWithLiegObjektzuw = value
        End Set
    End Property

    '12.05.2020 Nur freigegebene Punkte anzeigen
    Private m_ShowNichtFreigegebene As Boolean = False
    Public Property ShowNichtFreigegebene() As Boolean
        Get
            Return m_ShowNichtFreigegebene
        End Get
        Set(ByVal value As Boolean)
            m_ShowNichtFreigegebene = value
        End Set
    End Property

    'Index des Spaltenbeginns (bei Bearbeitungs- und Löschknopf +2)
    Private m_ColOffset As Integer = 2
    ''' <summary>
    ''' While True, OnItemPropertyChanged ignores changes, so the Nr values written back by
    ''' UpdateItemNumbers do not mark items as edited.
    ''' </summary>
    Private m_ItemsRenumbering As Boolean = False
    ''' <summary>
    ''' Current user's id, passed as the acting user to the delete calls.
    ''' </summary>
    Private m_userid As Integer
    ''' <summary>
    ''' Frees the icon handle that OnQuittiertSelect gets from GetHicon. An Icon created with
    ''' FromHandle does not release that handle itself.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean


    ''' <summary>
    ''' The policies and mode must be set before m_ColOffset is worked out, and m_ColOffset before
    ''' AddColumns, because both lay out from it. ListOfItemDefIds may be Nothing, which
    ''' IsShownInInstance treats as no restriction.
    ''' </summary>
    Public Sub New(SecPol As LROOESecurityPolicy, CurrentMode As REGMode, ListOfItemDefIds As List(Of Integer))

        Me.SnapsToDevicePixels = True
        m_SecPol = SecPol

        '12.05.21
        m_SecPolRechtsregister = LROOESecurityProvider.GetInheritedSecPolicy("UmweltmanagementRechtsregister")
        m_SecAllePktAbschliessen = LROOESecurityProvider.GetInheritedSecPolicy("UmweltmanagementAlleAbschliessen")

        m_Mode = CurrentMode

        m_ListOfItemDefIds = ListOfItemDefIds

        '09.12.2013
        If AllowWrite() = False Then m_ColOffset = 0

        ' Instance mode has one button column, and only with write rights (see AddColumns).
        If m_Mode = REGMode.Instance AndAlso AllowWrite() Then m_ColOffset = 1

        ' Columns are created only here. Fill and the sort reload rebuild only rows and children.
        AddColumns()
        m_userid = LROOESecurityProvider.CurrentUser.ID

    End Sub

    ''' <summary>
    ''' Children, rows and the element lists are cleared here. Callers that refill clear m_OGroups,
    ''' m_UGroups and m_ItemsDomain first, because a leftover key makes Dictionary.Add throw.
    ''' AddOGroup's empty Catch would then drop that group without a message.
    ''' </summary>
    Public Sub Fill(ByVal RechtsregisterId As Integer, ds As ISH.XMLStructure.TORTERIODataSource)
        ' Must run before Refresh, which relies on the data source, the catalog id and the header
        ' row being in place.
        m_ds = ds
        m_CatalogID = RechtsregisterId

        ' Clearing Children also removes the header texts and the sort button; CreateColumnHeader
        ' adds them back on a new row 0.
        Me.Children.Clear()
        Me.RowDefinitions.Clear()
        m_UGroupsDomain.Clear() : m_ItemsByOGroup.Clear() : m_ItemsByUGroup.Clear()

        m_drREGRef = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(RechtsregisterId, ds)
        m_CatalogID = RechtsregisterId

        ' Reloaded on every Fill, so a change of CatalogIdIns since the last call takes effect.
        m_drREGIns = FMUmweltRechtsregisterLayer.SelectRechtsregisterIns(m_CatalogID_Ins, m_ds)

        ' The static view must exist before LoadOGroups builds the ComboBoxes that bind to it.
        FillStaticViews()
        CreateColumnHeader()
        LoadOGroups()

    End Sub


    ''' <summary>
    ''' Reconciles the laid-out tree with fresh query results without rebuilding it. New top groups
    ''' are appended at the bottom, and new sub groups are inserted after their siblings. Vanished
    ''' items are removed row by row and new items inserted. Top and sub groups that no longer come
    ''' back are then dropped.
    ''' </summary>
    Public Sub Refresh()

        ' Both group queries read the current filter properties, so a changed filter makes groups
        ' appear or vanish here.
        Dim dTOGroups As DataTable = FMUmweltRechtsregisterLayer.SelectOGroups(m_CatalogID,
                                                                               m_PNR,
                                                                               m_ShowOnlyQuitt,
                                                                               m_ds,
                                                                               m_ShowOnlyNOTQuitt,
                                                                               m_CatalogID_Ins)

        Dim dtAllUGroups As DataTable = FMUmweltRechtsregisterLayer.SelectAllUGroups(m_CatalogID,
                                                                                    m_PNR,
                                                                                    m_ShowOnlyQuitt,
                                                                                    m_ds,
                                                                                    m_ShowOnlyNOTQuitt)

        Dim ToRemove As New List(Of Integer)
        Dim UToRemove As New List(Of Integer)

        Dim dtPnrQuittiert As DataTable
        ' Receipt rows for the whole catalog, handed to each AddItem for the QuittiertBearbeiter
        ' column.
        dtPnrQuittiert = FMUmweltRechtsregisterLayer.GetDtPnrQuittiert(m_ds, m_CatalogID)

        For Each dr As DataRow In dTOGroups.Rows
            If Not m_OGroups.ContainsKey(dr("IDN")) Then
                ' An unknown top group goes through AddOGroup, which appends its row at the bottom
                ' of the grid, not in query order, and loads its sub groups and items at once.
                AddOGroup(dr)
            Else

                Dim dtUG As DataTable = FMUmweltRechtsregisterLayer.SelectUGroups(dr("CatalogID"),
                                                                                  dr("IDN"),
                                                                                  m_PNR,
                                                                                  m_ShowOnlyQuitt,
                                                                                  m_ds,
                                                                                  m_ShowOnlyNOTQuitt)

                For Each dr_ug As DataRow In dtUG.Rows
                    If Not m_UGroups.ContainsKey(dr_ug("IDN")) Then

                        ' A new sub group goes after all existing sub groups of this top group and
                        ' their items. Example: a top group at row 3 with one sub group of two
                        ' items gives RowOffset 3, so the new sub group lands at row 3 + 3 + 1 =
                        ' 7.
                        Dim VisibleRow As Integer = Grid.GetRow(m_OGroups(dr("IDN")))

                        Dim RowOffset As Integer = 0

                        For Each UG As CatalogUGroup In m_UGroupsDomain.Values
                            If UG.OGroupId = dr("IDN") Then
                                RowOffset += 1

                                'alle Items dazuzählen
                                For Each it As CatalogItemRightsRef In m_ItemsDomain.Values
                                    If it.OGroupId = dr("IDN") AndAlso it.UGroupId = UG.Id Then
                                        RowOffset += 1
                                    End If
                                Next
                            End If

                        Next

                        AddUGroup(dr_ug, VisibleRow + RowOffset + 1)

                    Else

                        Dim ItemList As List(Of CatalogItemRightsRef)

                        ' Same queries as LoadItems, so a refresh and a full build select the same
                        ' items.
                        If m_Mode = REGMode.Reference Then
                            ItemList = FMUmweltRechtsregisterLayer.SelectItems(dr_ug("CatalogID"),
                                                                              dr_ug("OGroupId"),
                                                                              dr_ug("IDN"),
                                                                              m_LiegIdSelected,
                                                                        m_ds,
                                                                        m_Textfilter,
                                                                        m_ShowOnlyWithLiegObjektzuw,
                                                                        m_ShowNichtFreigegebene)
                        Else

                            Dim lItems As List(Of CatalogItemRightsIns) = FMUmweltRechtsregisterLayer.SelectItemsLieg(m_CatalogID,
                                                                                                                      m_CatalogID_Ins,
                                                                                                                      dr_ug("OGroupId"),
                                                                                                                      dr_ug("IDN"),
                                                                                                                      m_PNR,
                                                                                                                      m_ShowOnlyQuitt,
                                                                                                                      m_ds,
                                                                                                                      m_ShowOnlyNOTQuitt,
                                                                                                                      m_Textfilter)
                            ItemList = New List(Of CatalogItemRightsRef)
                            ' In Instance mode, the object type of the site named by the first six
                            ' characters of the instance idt feeds the filter in
                            ' IsShownInInstance.
                            Dim ObjektTyp As String = m_ds.GetValue("select objekttyp from t_liegenschaft where liegid=@liegid", New System.Data.Common.DbParameter() {m_ds.GetNewParameter("@liegid", Strings.Left(m_drREGIns("idt").ToString, 6))})
                            For Each it As CatalogItemRightsRef In lItems
                                If IsShownInInstance(it, ObjektTyp) Then ItemList.Add(it)
                            Next

                        End If

                        ' Ids are joined with leading and trailing semicolons so a lookup matches
                        ' whole ids only. For ids 4 and 12 the string is ;4;12; and a search for
                        ' ;1; finds nothing.
                        Dim ids As String = ";"
                        Dim al_Rows As New SortedList(Of Integer, Integer)
                        For Each it As CatalogItemRightsRef In ItemList
                            ids &= it.Id & ";"
                        Next

                        'alle Items aus grid entfernen die nicht mehr in datatable vorhanden
                        For idx As Integer = m_ItemsByUGroup(dr_ug("IDN")).Count - 1 To 0 Step -1
                            Dim elem As FrameworkElement = m_ItemsByUGroup(dr_ug("IDN"))(idx)
                            If TypeOf elem.Tag Is CatalogItemRightsRef Then
                                Dim item As CatalogItemRightsRef = elem.Tag
                                If Not ids.Contains(";" & item.Id & ";") Then
                                    If m_ItemsDomain.ContainsKey(item.Id) Then
                                        '--- alle rows in der liste speichern die entfernt werden sollen
                                        Dim row As Integer = Grid.GetRow(elem)
                                        '--- muss manchmal geholt werden! ???
                                        If row = 0 Then row = Grid.GetRow(elem.Parent)
                                        ' The transfer button and the write-mode delete button sit
                                        ' inside StackPanels. Their own attached row reads 0, so
                                        ' the panel's row is used instead.
                                        al_Rows.Add(row, row)

                                        m_ItemsDomain.Remove(item.Id)
                                    End If
                                End If
                            End If
                        Next

                        Dim ControlsToRemove As New List(Of UIElement)
                        ' Rows are handled from the highest down, so shifting later content up
                        ' never changes a row still waiting. Example: with rows 6 and 9, row 9
                        ' goes first; had 6 gone first, row 9's content would already sit at 8.
                        For Each Element As Integer In al_Rows.Keys.ToArray.Reverse
                            '--- Löschen von Items in der GUI
                            ControlsToRemove.Clear()
                            ' Matches are collected first because removing children while
                            ' enumerating them would break the enumeration.
                            For Each Child As Object In LogicalTreeHelper.GetChildren(Me)
                                If TypeOf Child Is UIElement Then
                                    If Grid.GetRow(Child) = Element Then ControlsToRemove.Add(Child)
                                End If
                            Next

                            For Each [rem] As UIElement In ControlsToRemove
                                Children.Remove([rem])
                                m_ItemsByUGroup(dr_ug("IDN")).Remove([rem])
                                m_ItemsByOGroup(dr("IDN")).Remove([rem])
                            Next

                            ' Pulls everything below up by one row. The RowDefinition itself stays
                            ' in place.
                            MoveContentAtRow(Element, False)
                        Next

                        If Not ItemList Is Nothing Then
                            For Each item As CatalogItemRightsRef In ItemList
                                ' Only items without a domain entry are added. AddItem places each
                                ' one after the sub group's existing items.
                                If Not m_ItemsDomain.ContainsKey(item.Id) Then AddItem(item, dtPnrQuittiert)
                            Next
                        End If
                    End If
                Next
            End If
        Next

        'restliche daten mit ausgehängter gui durchsuchen
        For Each id As Integer In m_OGroups.Keys

            ' A top group the query no longer returns is removed. Its key is gathered into
            ' ToRemove because a dictionary cannot change while its keys are being enumerated.
            Dim drs() As DataRow = dTOGroups.Select("IDN=" & id)
            If drs Is Nothing OrElse drs.Length = 0 Then
                Children.Remove(m_OGroups(id))
                ToRemove.Add(id)
            End If
        Next

        For Each key As Integer In ToRemove
            If m_ItemsByOGroup.ContainsKey(key) Then
                ' Removes the group's buttons and the item delete or note buttons. The item
                ' property controls go with the sub groups below.
                For Each fw As FrameworkElement In m_ItemsByOGroup(key)
                    Children.Remove(fw)
                Next
                m_ItemsByOGroup.Remove(key)
            End If

            m_OGroups.Remove(key)
        Next

        For Each id As Integer In m_UGroups.Keys
            ' A sub group goes with its top group, which a filter may have removed above.
            Dim drs() As DataRow = dtAllUGroups.Select("IDN='" & id & "'")
            If drs Is Nothing OrElse drs.Length = 0 OrElse ToRemove.Contains(m_UGroupsDomain(id).OGroupId) Then
                Children.Remove(m_UGroups(id))
                UToRemove.Add(id)
            End If
        Next

        For Each key As Integer In UToRemove
            ' Some elements may already be gone, such as item buttons removed with their top
            ' group, which is why Contains is checked first.
            If m_ItemsByUGroup.ContainsKey(key) Then
                For Each item As FrameworkElement In m_ItemsByUGroup(key)
                    If Children.Contains(item) Then
                        Children.Remove(item)
                    End If
                Next

                '--- item aus der gui entfernt, jetzt wird der dictionary part bearbeitet
                m_ItemsByUGroup.Remove(key)
                '--- aus der DB ist nichts entfernt, da der punkt ja irgendwo angehängt sein kann

            End If

            '--- alle items die in der datenbank gefunden werden disabeln!
            Dim List_ItemsToRemove As New List(Of Integer)

            ' The sub group's item entries are collected and then removed, for the same
            ' enumeration reason. The items themselves stay in the database.
            For Each item As CatalogItemRightsRef In m_ItemsDomain.Values
                If item.OGroupId = m_UGroupsDomain(key).OGroupId AndAlso item.UGroupId = key Then
                    '--- SO imm mal keine reference löschen!
                    List_ItemsToRemove.Add(item.Id)
                End If
            Next

            For Each remitem As Integer In List_ItemsToRemove
                m_ItemsDomain.Remove(remitem)
            Next

            m_UGroups.Remove(key)
            m_UGroupsDomain.Remove(key)
        Next

    End Sub

    ''' <summary>
    ''' Fetches the distinct UeberpruefungAbgeschlossen values through FMUmweltLayer. When the call
    ''' returns Nothing, the previous view is kept.
    ''' </summary>
    Public Sub FillStaticViews()
        Dim dt As DataTable = FMUmweltLayer.SelectDistinctField(230,
                                                                "CatalogItem/UeberpruefungAbgeschlossen",
                                                                "nvarchar(200)",
                                                                "UeberpruefungAbgeschlossen",
                                                                True, m_ds)
        If dt Is Nothing = False Then
            m_UeberpruefungAbgeschlossen = dt.DefaultView
        End If

    End Sub

    ''' <summary>
    ''' Pass False when row 0 still exists, as after a sort reload, which clears Children and keeps
    ''' only row 0 of RowDefinitions.
    ''' </summary>
    Private Sub CreateColumnHeader(Optional ByVal Firstrow As Boolean = True)

        ' Row 0 is a fixed 37-pixel header row.
        If Firstrow Then  'wenn nachsortiert wird, gibt es keine Überschrift keine erste Zeile
            AddRow(37, GridUnitType.Pixel)
        End If

        'sortierung bearbeiten
        If m_Mode = REGMode.Reference And m_SecPolRechtsregister.GroupLevel = 100 Then
            Dim Btn As New Button
            AddHandler Btn.Click, AddressOf OnClickSortierung

            Grid.SetColumn(Btn, 0)
            Grid.SetRow(Btn, 0)
            Btn.Content = New Image
            DirectCast(Btn.Content, Image).Source = ImageUtil.FromImage(My.Resources.Sortierung)
            Btn.Height = 20
            Children.Add(Btn)
        End If

        ' One read-only TextBox per data column. The first and last get a 2-pixel outer edge so
        ' the headers form one framed band.
        For i As Integer = m_ColOffset To Me.ColumnDefinitions.Count - 1
            Dim tHead As New TextBox
            tHead.BorderBrush = Brushes.Black
            tHead.IsReadOnly = True
            tHead.TextAlignment = TextAlignment.Center
            tHead.Padding = New Thickness(1, 4, 1, 1)
            tHead.Background = SystemColors.InfoBrush

            Me.SetFont(tHead, "Arial", 11, FontWeights.Bold)
            If i = m_ColOffset Then
                tHead.BorderThickness = New Thickness(2, 2, 1, 2)
            ElseIf i = Me.ColumnDefinitions.Count - 1 Then
                tHead.BorderThickness = New Thickness(1, 2, 2, 2)
            Else
                tHead.BorderThickness = New Thickness(1, 2, 1, 2)
            End If
            Dim cIdx As Integer = i - m_ColOffset

            ' Instance mode shifts relative columns 9 to 14 to header cases 12 to 17, so
            ' Freigegeben, liegenschaft and Objekttyp are not shown there. In Reference mode cIdx
            ' only runs from 0 to 9.
            If cIdx >= 9 AndAlso m_Mode = REGMode.Instance Then
                'Anpassung wegen entf. Spalten (19.11.2013)
                cIdx += 3
            End If
            Select Case cIdx
                Case 0
                    tHead.Text = "Nr"
                Case 1
                    tHead.Text = "Paragraph"
                Case 2
                    tHead.Text = "Relevante Verpflichtungen"
                Case 3
                    tHead.Text = "Wie wird Verpflichtung erfüllt?" & vbCrLf & " (Umsetzung)"
                Case 4
                    tHead.Text = "Verantwortlicher Bemerkung"
                Case 5
                    tHead.Text = "Verantwortlicher / " & vbCrLf & " Vorgesetzter"
                Case 6
                    tHead.Text = "Zuständig für" & vbCrLf & " Umsetzung"
                Case 7
                    tHead.Text = "Termin"
                Case 8
                    tHead.Text = "Erinnerung"
                Case 9
                    tHead.Text = "Freigegeben"

                Case 10 'Instanz zusätzlich
                    tHead.Text = "liegenschaft"
                Case 11 'Instanz zusätzlich
                    tHead.Text = "Objekttyp"
                Case 12 'Instanz zusätzlich
                    tHead.Text = "Bemerkung"
                Case 13 'Instanz zusätzlich
                    tHead.Text = "Durchgeführt"
                Case 14 'Instanz zusätzlich
                    tHead.Text = "Überprüfung" & vbCrLf & "abgeschlossen"
                Case 15 'Instanz zusätzlich
                    tHead.Text = "Quittiert"
                Case 16 'Instanz zusätzlich
                    tHead.Text = "Quittiert Bearbeiter"

                Case 17
                    tHead.Text = "Schlagwort"
            End Select

            Grid.SetColumn(tHead, i)
            Grid.SetRow(tHead, 0)

            Children.Add(tHead)

        Next

    End Sub

    ''' <summary>
    ''' Builds the whole tree. AddOGroup calls LoadUGroups, AddUGroup calls LoadItems, and LoadItems
    ''' calls AddItem, so rows are appended top to bottom in query order. A failing query is
    ''' reported in a message box.
    ''' </summary>
    Private Sub LoadOGroups()
        Dim dt As DataTable

        Try
            dt = FMUmweltRechtsregisterLayer.SelectOGroups(m_CatalogID,
                                                           m_PNR,
                                                           m_ShowOnlyQuitt,
                                                           m_ds,
                                                           m_ShowOnlyNOTQuitt, m_CatalogID_Ins)

            For Each row As DataRow In dt.Rows

                AddOGroup(row)

            Next

        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Passing -1 appends each sub group row at the bottom. During a full build that is directly
    ''' after the top group just added and its earlier sub groups.
    ''' </summary>
    Private Sub LoadUGroups(ByVal CatalogId As Integer, ByVal OGroupID As Integer)
        Dim dt As DataTable

        Try

            dt = FMUmweltRechtsregisterLayer.SelectUGroups(m_CatalogID,
                                                           OGroupID,
                                                           m_PNR,
                                                           m_ShowOnlyQuitt,
                                                           m_ds,
                                                           m_ShowOnlyNOTQuitt)

            For Each row As DataRow In dt.Rows

                AddUGroup(row, -1)

            Next

        Catch ex As Exception
            MsgBox("Fehler " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' dtPnrQuittiert is the receipt table with duplicates removed by AddUGroup.
    ''' </summary>
    Private Sub LoadItems(ByVal CatalogId As Integer, ByVal OGroupId As Integer, ByVal UGroupId As Integer, ByVal dtPnrQuittiert As DataTable)

        Try
            Dim ItemList As List(Of CatalogItemRightsRef) = New List(Of CatalogItemRightsRef)

            If m_Mode = REGMode.Reference Then
                ItemList = FMUmweltRechtsregisterLayer.SelectItems(CatalogId,
                                                             OGroupId,
                                                             UGroupId,
                                                             m_LiegIdSelected,
                                                             m_ds,
                                                             m_Textfilter,
                                                             m_ShowOnlyWithLiegObjektzuw,
                                                             m_ShowNichtFreigegebene)
            Else
                Dim lItems As List(Of CatalogItemRightsIns) = FMUmweltRechtsregisterLayer.SelectItemsLieg(CatalogId,
                                                                                                         m_CatalogID_Ins,
                                                                                                         OGroupId,
                                                                                                         UGroupId,
                                                                                                         m_PNR,
                                                                                                         m_ShowOnlyQuitt,
                                                                                                         m_ds,
                                                                                                         m_ShowOnlyNOTQuitt,
                                                                                                         m_Textfilter)
                ' Instance items are copied into a list of the base type so both modes share the
                ' AddItem loop below.
                ItemList = New List(Of CatalogItemRightsRef)
                For Each it As CatalogItemRightsRef In lItems
                    ItemList.Add(it)
                Next

            End If

            'holen die objekttyp der Instanz der Registers
            Dim ObjektTyp As String = ""

            ' The object type is looked up only in Instance mode, where IsShownInInstance needs
            ' it.
            If m_Mode = REGMode.Instance Then
                ObjektTyp = m_ds.GetValue("select objekttyp from t_liegenschaft where liegid='" & Strings.Left(m_drREGIns("idt").ToString, 6).Replace("'", "''") & "'")
            End If

            If Not ItemList Is Nothing Then
                For Each item As CatalogItemRightsRef In ItemList

                    ' Abfrage ob Vollversion oder Lieg.Objekt-Verknüpfung (21.11.2013)
                    If m_Mode = REGMode.Reference Then
                        AddItem(item, dtPnrQuittiert)
                    Else
                        If IsShownInInstance(item, ObjektTyp) Then AddItem(item, dtPnrQuittiert)

                    End If

                Next
            End If

        Catch ex As Exception
            MsgBox("Fehler " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Instance filter of an item: the site or object rule and the list of item definitions.
    ''' </summary>
    Private Function IsShownInInstance(ByVal item As CatalogItemRightsRef, ByVal ObjektTyp As String) As Boolean
        ' An item is shown when any comma-separated Liegenschaft entry equals the full instance
        ' idt or its first six characters, when idt is itself six characters long, or when the
        ' item's Objekttyp contains the site's type. FromAnlagen items skip this test. Example:
        ' idt 123456AB and Liegenschaft 999999,123456 match on the second entry.
        Dim vON As Boolean = False

        Dim liegs() As String = item.Liegenschaft.ToString.Split(",")
        For Each Lieg As String In liegs
            If Lieg = m_drREGIns("idt") Then
                vON = True
            Else
                If Lieg = Strings.Left(m_drREGIns("idt").ToString, 6) Then
                    vON = True
                Else
                    'wenn item global hinzugefügt wird dann in instanz immer anzeigen!
                    If m_drREGIns("idt").ToString.Length = 6 Then
                        vON = True
                    Else
                        ' The cast relies on Instance items, which is what SelectItemsLieg
                        ' returns.
                        If (CType(item, CatalogItemRightsIns)).Objekttyp.Contains(ObjektTyp) Then vON = True
                    End If
                End If
            End If
        Next

        If vON Or item.FromAnlagen Then
            Dim ItemId As Integer = CType(item, CatalogItemRightsIns).ItemIdRef
            ' Second stage: the item's ItemIdRef must also be in m_ListOfItemDefIds, unless that
            ' list is Nothing.
            Return m_ListOfItemDefIds Is Nothing OrElse m_ListOfItemDefIds.Contains(ItemId)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds one top group row at the bottom, then its buttons, its name TextBox, and finally its
    ''' sub groups and items. In Instance mode a group without matching items is skipped, so it
    ''' never enters m_OGroups and Refresh tries it again each time.
    ''' </summary>
    Private Sub AddOGroup(ByVal dr As DataRow)
        Try

            If m_Mode = REGMode.Instance AndAlso Not FMUmweltRechtsregisterLayer.HasOGroupItems(m_ds, m_CatalogID, m_CatalogID_Ins, dr("IDN"), m_ListOfItemDefIds) Then
                Exit Sub
            End If

            ' Every placement below uses RowDefinitions.Count - 1, so nothing may add a row
            ' between here and the TextBox.
            AddRow(0, GridUnitType.Star)

            If Not m_ItemsByOGroup.ContainsKey(dr("IDN")) Then m_ItemsByOGroup.Add(dr("IDN"), New List(Of UIElement))

            If m_Mode = REGMode.Reference AndAlso AllowWrite() Then
                Dim DeleteBtnOgroup As New Button
                Dim AddUgroupBtn As New Button

                ' The delete button carries only the IDN, while the add-sub-group button carries
                ' the whole DataRow. OnDeleteOGroupClicked and OnAddUGroup read them back from
                ' Tag.
                DeleteBtnOgroup.Tag = dr("IDN")
                AddUgroupBtn.Tag = dr
                DeleteBtnOgroup.ToolTip = "Gesamte Gruppe löschen"
                AddUgroupBtn.ToolTip = "Untergruppe hinzufügen "


                AddHandler DeleteBtnOgroup.Click, AddressOf OnDeleteOGroupClicked
                AddHandler AddUgroupBtn.Click, AddressOf OnAddUGroup

                DeleteBtnOgroup.Content = New Image
                CType(DeleteBtnOgroup.Content, Image).Source = ImageUtil.FromIcon(My.Resources.delete)
                DeleteBtnOgroup.Margin = New Thickness(2)
                DeleteBtnOgroup.Height = 20

                AddUgroupBtn.Content = New Image
                CType(AddUgroupBtn.Content, Image).Source = ImageUtil.FromImage(My.Resources.NewItem)
                AddUgroupBtn.Margin = New Thickness(2)
                DockPanel.SetDock(AddUgroupBtn, Dock.Left)
                AddUgroupBtn.Height = 20

                Grid.SetColumn(AddUgroupBtn, 0)
                Grid.SetRow(AddUgroupBtn, RowDefinitions.Count - 1)

                Grid.SetColumn(DeleteBtnOgroup, 1)
                Grid.SetRow(DeleteBtnOgroup, RowDefinitions.Count - 1)

                Children.Add(DeleteBtnOgroup)
                Children.Add(AddUgroupBtn)

                m_ItemsByOGroup(dr("IDN")).Add(DeleteBtnOgroup)
                m_ItemsByOGroup(dr("IDN")).Add(AddUgroupBtn)
            End If

            Dim tOGruppe As New TextBox
            tOGruppe.BorderThickness = New Thickness(1)
            tOGruppe.BorderBrush = Brushes.Black
            tOGruppe.Background = Brushes.LightGreen
            tOGruppe.Padding = New Thickness(11, 1, 1, 1)
            tOGruppe.VerticalContentAlignment = VerticalAlignment.Center
            SetFont(tOGruppe, "Arial", 12, FontWeights.Bold)
            ' The name is editable only with write rights and in Reference mode.
            tOGruppe.IsReadOnly = Not AllowWrite() Or m_Mode = REGMode.Instance

            Dim CG As New CatalogGroup(dr("IDN"), m_CatalogID, dr("Description"))

            tOGruppe.DataContext = CG
            ' The two-way binding writes each keystroke into CG.Name. Its PropertyChanged then
            ' lists the group in m_ChangedGroups.
            tOGruppe.SetBinding(TextBox.TextProperty, GetBinding("Name", BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))

            AddHandler CG.PropertyChanged, AddressOf OnGroupPropertyChanged


            Grid.SetRow(tOGruppe, RowDefinitions.Count - 1)
            Grid.SetColumn(tOGruppe, m_ColOffset)
            ' Spans from the first data column to the right edge. WPF clamps a span that goes
            ' beyond the last column.
            Grid.SetColumnSpan(tOGruppe, Me.ColumnDefinitions.Count)

            Me.Children.Add(tOGruppe)
            ' Refresh reads this TextBox's row through this entry to place new sub groups.
            m_OGroups.Add(dr("IDN"), tOGruppe)

            LoadUGroups(m_CatalogID, dr("IDN")) '8.2.2012

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' A RowIdx of -1 appends at the bottom. Any other value inserts a row at that index and pushes
    ''' the content already there, and below, down by one before the new elements are placed.
    ''' </summary>
    Private Sub AddUGroup(ByVal dr As DataRow, ByVal RowIdx As Integer)

        Try

            If m_Mode = REGMode.Instance AndAlso Not FMUmweltRechtsregisterLayer.HasUGroupItems(m_ds, m_CatalogID, m_CatalogID_Ins, dr("OGroupId"), dr("IDN"), m_ListOfItemDefIds) Then
                Exit Sub
            End If

            AddRow(0, GridUnitType.Star, RowIdx)

            If RowIdx = -1 Then
                RowIdx = RowDefinitions.Count - 1
            Else
                MoveContentAtRow(RowIdx)
            End If

            If Not m_ItemsByUGroup.ContainsKey(dr("IDN")) Then m_ItemsByUGroup.Add(dr("IDN"), New List(Of UIElement))

            If m_Mode = REGMode.Reference AndAlso AllowWrite() Then
                Dim AddItemBTn As New Button
                Dim DeleteBTn As New Button

                ' Both buttons carry the sub group DataRow. OnAddItem and OnDeleteUGroup read
                ' OGroupId and IDN from it.
                AddItemBTn.Tag = dr
                DeleteBTn.Tag = dr
                AddItemBTn.ToolTip = "Neue Zeile"
                DeleteBTn.ToolTip = "Untergruppe löschen"

                AddHandler AddItemBTn.Click, AddressOf OnAddItem
                AddHandler DeleteBTn.Click, AddressOf OnDeleteUGroup

                AddItemBTn.Content = New Image
                CType(AddItemBTn.Content, Image).Source = ImageUtil.FromImage(My.Resources.NewItem)
                AddItemBTn.Margin = New Thickness(2)
                AddItemBTn.Height = 20
                DockPanel.SetDock(AddItemBTn, Dock.Left)

                DeleteBTn.Content = New Image
                CType(DeleteBTn.Content, Image).Source = ImageUtil.FromIcon(My.Resources.delete)
                DeleteBTn.Margin = New Thickness(2)
                DeleteBTn.Height = 20

                Grid.SetColumn(AddItemBTn, 0)
                Grid.SetRow(AddItemBTn, RowIdx)

                Grid.SetColumn(DeleteBTn, 1)
                Grid.SetRow(DeleteBTn, RowIdx)

                Children.Add(AddItemBTn)
                Children.Add(DeleteBTn)

                m_ItemsByUGroup(dr("IDN")).Add(AddItemBTn)
                m_ItemsByUGroup(dr("IDN")).Add(DeleteBTn)
            End If

            Dim tUGruppe As New TextBox

            FormatTextBox(tUGruppe)

            tUGruppe.BorderThickness = New Thickness(1)
            tUGruppe.BorderBrush = Brushes.Black
            ' The theme's orange indicator colour is copied channel by channel into a WPF brush.
            tUGruppe.Background = New SolidColorBrush(System.Windows.Media.Color.FromArgb(ISH.TORTERIO_Theming.Theming.CurrentTheme.IndicatorColorOrange.A, ISH.TORTERIO_Theming.Theming.CurrentTheme.IndicatorColorOrange.R, ISH.TORTERIO_Theming.Theming.CurrentTheme.IndicatorColorOrange.G, ISH.TORTERIO_Theming.Theming.CurrentTheme.IndicatorColorOrange.B))
            tUGruppe.Padding = New Thickness(11, 1, 1, 1)
            tUGruppe.VerticalContentAlignment = VerticalAlignment.Center
            SetFont(tUGruppe, "Arial", 12, FontWeights.Bold)
            tUGruppe.Tag = dr
            tUGruppe.IsReadOnly = Not AllowWrite() Or m_Mode = REGMode.Instance


            '---------------------
            Dim UG As New CatalogUGroup(dr("IDN"), m_CatalogID, dr("OGroupId"), dr("Description"))

            ' Registered before LoadItems runs below, as is the m_UGroups entry, so AddItem can
            ' find the sub group row.
            If Not m_UGroupsDomain.ContainsKey(UG.Id) Then m_UGroupsDomain.Add(UG.Id, UG)

            tUGruppe.DataContext = UG
            tUGruppe.SetBinding(TextBox.TextProperty, GetBinding("Name", BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))

            AddHandler UG.PropertyChanged, AddressOf OnUGroupPropertyChanged

            '----------------------------------

            Grid.SetRow(tUGruppe, RowIdx)
            Grid.SetColumn(tUGruppe, m_ColOffset)
            Grid.SetColumnSpan(tUGruppe, Me.ColumnDefinitions.Count)

            Children.Add(tUGruppe)
            m_UGroups.Add(dr("IDN"), tUGruppe)

            Dim dtPnrQuittiert As DataTable
            dtPnrQuittiert = FMUmweltRechtsregisterLayer.GetDtPnrQuittiert(m_ds, m_CatalogID)

            '-Alle schon quittierten pnr´s rausfiltern
            Dim drAL As New ArrayList
            ' Drops repeated itemautoid-pnr pairs and keeps the first. Rows are removed after the
            ' loop, since they cannot be removed from the collection being enumerated. Example:
            ' rows 17/A, 17/A and 17/B leave 17/A and 17/B.
            Dim Liste As New List(Of String)
            For Each dr_loop As DataRow In dtPnrQuittiert.Rows
                If Not Liste.Contains(dr_loop("itemautoid") & "-" & dr_loop("pnr")) Then
                    Liste.Add(dr_loop("itemautoid") & "-" & dr_loop("pnr"))
                Else
                    drAL.Add(dr_loop)
                End If
            Next
            For Each dr_loop As DataRow In drAL
                dtPnrQuittiert.Rows.Remove(dr_loop)
            Next

            LoadItems(m_CatalogID, dr("OGroupId"), dr("IDN"), dtPnrQuittiert)

        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Places one item row right after the sub group's existing items. It then creates one control
    ''' per public property, in the order GetProperties returns them, at column i + m_ColOffset.
    ''' </summary>
    Private Sub AddItem(ByVal tItem As CatalogItemRightsRef, ByVal dtPnrQuittiert As DataTable)

        Dim Properties() As System.Reflection.PropertyInfo = tItem.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)

        If Not m_ItemsByUGroup.ContainsKey(tItem.UGroupId) Then m_ItemsByUGroup.Add(tItem.UGroupId, New List(Of UIElement))

        ' Added before counting, so the new item counts itself. Example: a sub group at row 5 with
        ' two items already shown gives RowOffset 3, so the new row is 8.
        m_ItemsDomain.Add(tItem.Id, tItem)

        'Untergruppe suchen (gibt es immer)
        Dim Row As Integer = Grid.GetRow(m_UGroups(tItem.UGroupId))

        Dim RowOffset As Integer = 0
        For Each it As CatalogItemRightsRef In m_ItemsDomain.Values
            If it.OGroupId = tItem.OGroupId AndAlso it.UGroupId = tItem.UGroupId Then
                RowOffset += 1
            End If
        Next

        Row += RowOffset

        ' Inside the grid, a row is inserted and the content at or below it is pushed down before
        ' the new elements exist. Past the end, a row is appended.
        If RowDefinitions.Count > Row Then
            AddRow(0, GridUnitType.Auto, Row)
            MoveContentAtRow(Row)
        Else
            AddRow(0, GridUnitType.Auto)
        End If


        Dim btn As New Button
        btn.Content = New Image
        CType(btn.Content, Image).Source = ImageUtil.FromImage(My.Resources.TransferItem)
        btn.Margin = New Thickness(2)
        btn.Height = 20
        DockPanel.SetDock(btn, Dock.Left)
        btn.Tag = tItem

        '12.05.2021
        If m_SecPolRechtsregister.GroupLevel <= 100 AndAlso m_SecPolRechtsregister.AllowWrite AndAlso m_Mode = REGMode.Reference Then
            btn.IsEnabled = True
        Else
            btn.IsEnabled = False
            btn.Visibility = Visibility.Hidden
        End If


        m_ItemsByUGroup(tItem.UGroupId).Add(btn)


        AddHandler btn.Click, AddressOf OnLiegZuw

        Dim spnl As New StackPanel
        spnl.Orientation = Orientation.Horizontal
        spnl.Children.Add(btn)

        Grid.SetColumn(spnl, 0)
        Grid.SetRow(spnl, Row)

        Children.Add(spnl)

        m_ItemsByUGroup(tItem.UGroupId).Add(spnl)

        'make the button visible ...
        Me.UpdateLayout()
        ' UpdateLayout first gives the new panel a position, so BringIntoView can scroll an
        ' enclosing scroll host to it.
        spnl.BringIntoView()

        ' The delete or note button goes to column 1 or 0 before the property controls are built.
        AddItemEditingControls(Row, tItem.OGroupId, tItem)

        ' The last property returned is never shown. A case that leaves v as Nothing gives that
        ' property no cell.
        For i As Integer = 0 To Properties.Length - 2
            Dim v As UIElement = Nothing

            Dim vType As String = Properties(i).PropertyType.Name
            Select Case Properties(i).Name.ToLower
                ' Receipt cell. It holds a disabled CheckBox bound to Quittiert and a button for
                ' the per-item receipt dialog. For the policies checked below, it also holds a
                ' button that receipts the item across all registers.
                Case "quittiert"
                    '-- bei quittiertes bearbeiter einen daover malen
                    Dim dp As New DockPanel
                    Dim grd As New Grid
                    Dim chk As New CheckBox

                    '27.06.2012
                    Dim btnQuittBearbeiter As New Button
                    btnQuittBearbeiter.Width = 20
                    btnQuittBearbeiter.Height = 20
                    Dim ImgChck As New Image
                    ImgChck.Stretch = Stretch.Uniform
                    ImgChck.Source = ImageUtil.FromImage(My.Resources.gruppen)
                    ImgChck.ToolTip = "Quittierung Bearbeiter"
                    btnQuittBearbeiter.Content = ImgChck
                    btnQuittBearbeiter.Margin = New Thickness(4, 2, 4, 4)
                    btnQuittBearbeiter.SetBinding(Button.TagProperty, GetBinding(Properties(i).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    btnQuittBearbeiter.DataContext = tItem
                    '-------

                    Dim btnQuittBearbeiterPushToAll As New Button
                    btnQuittBearbeiterPushToAll.Width = 20
                    btnQuittBearbeiterPushToAll.Height = 20
                    Dim ImgChck1 As New Image
                    ImgChck1.Stretch = Stretch.Uniform
                    ImgChck1.Source = ImageUtil.FromImage(My.Resources.ico_Edit)
                    ImgChck1.ToolTip = "Diesen Punkt bei allen Anderen Rechtsregister quittieren"
                    btnQuittBearbeiterPushToAll.Content = ImgChck1
                    btnQuittBearbeiterPushToAll.Margin = New Thickness(4, 2, 4, 4)
                    btnQuittBearbeiterPushToAll.SetBinding(Button.TagProperty, GetBinding(Properties(i).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    btnQuittBearbeiterPushToAll.DataContext = tItem
                    '-------

                    Dim bind As New Binding
                    bind.Source = tItem
                    bind.Mode = BindingMode.OneWay
                    chk.SetBinding(ItemsControl.ItemsSourceProperty, bind)
                    chk.DataContext = tItem

                    chk.SetBinding(Primitives.ToggleButton.IsCheckedProperty, Me.GetBinding(Properties(i).Name, IIf(Properties(i).CanWrite, BindingMode.TwoWay, BindingMode.OneWay), UpdateSourceTrigger.PropertyChanged))

                    chk.Height = 20
                    chk.HorizontalAlignment = System.Windows.HorizontalAlignment.Center
                    chk.VerticalAlignment = System.Windows.VerticalAlignment.Center
                    grd.Children.Add(chk)
                    chk.Margin = New Thickness(0, 4, 0, 0)
                    chk.Tag = tItem
                    ' The user cannot tick this box; it only follows the bound value. OnQuitt
                    ' reacts when that value becomes checked.
                    chk.IsEnabled = False

                    AddHandler chk.Checked, AddressOf OnQuitt

                    dp.Children.Add(grd)
                    dp.Children.Add(btnQuittBearbeiter)

                    '12.05.2021
                    If m_SecPol.GroupLevel <= 100 OrElse m_SecAllePktAbschliessen.GroupLevel < 9999 Then
                        dp.Children.Add(btnQuittBearbeiterPushToAll)
                        If m_SecPol.AllowWrite Then
                            AddHandler btnQuittBearbeiterPushToAll.Click, AddressOf OnQuittiertSelectAdmin
                        End If
                    End If

                    dp.HorizontalAlignment = System.Windows.HorizontalAlignment.Center
                    dp.VerticalAlignment = System.Windows.VerticalAlignment.Center
                    v = dp

                    AddHandler btnQuittBearbeiter.Click, AddressOf OnQuittiertSelect
                Case "ueberpruefungabgeschlossen"
                    Dim cb As New ComboBox
                    cb.BorderBrush = Brushes.Black
                    cb.BorderThickness = New Thickness(0.5)
                    ' Editable, so values outside the pick list can be typed. The text is bound
                    ' two-way to the item, and the list comes from FillStaticViews. It is disabled
                    ' here regardless of rights.
                    cb.IsEditable = True
                    Dim bind As New Binding
                    bind.Source = m_UeberpruefungAbgeschlossen
                    bind.Mode = BindingMode.OneWay

                    cb.DisplayMemberPath = "UeberpruefungAbgeschlossen"

                    cb.SetBinding(ItemsControl.ItemsSourceProperty, bind)
                    cb.DataContext = tItem
                    cb.SetBinding(ComboBox.TextProperty, GetBinding(Properties(i).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    cb.IsEnabled = False
                    cb.Height = 20
                    v = cb


                Case "verantwortung", "bearbeiter"
                    Dim dpp As New DockPanel
                    Dim txtfld As New TextBox
                    Dim btnPick As New Button

                    ' Static local, so the icon is loaded once and shared by every pick button of
                    ' this grid instance.
                    Static ImgPick As ImageSource = ImageUtil.FromIcon(My.Resources.search4people)

                    btnPick.Width = 20
                    btnPick.Height = 20
                    Dim ImgPick1 As New Image
                    ImgPick1.Stretch = Stretch.Uniform
                    ImgPick1.Source = ImgPick
                    btnPick.Content = ImgPick1

                    FormatTextBox(txtfld)
                    txtfld.IsReadOnly = True
                    txtfld.Background = SystemColors.InfoBrush
                    dpp.LastChildFill = True
                    dpp.Children.Add(btnPick)
                    dpp.Children.Add(txtfld)

                    ' Tag holds the PNR list, bound two-way, so when OnIPASelect writes a new list
                    ' to Tag the item property changes too. The TextBox shows names resolved here,
                    ' and OnIPASelect updates them.
                    btnPick.SetBinding(Button.TagProperty, GetBinding(Properties(i).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    btnPick.DataContext = tItem
                    txtfld.Text = FMPerson.PNRs2Names(m_ds, Properties(i).GetValue(tItem, Nothing), ";")

                    btnPick.IsEnabled = Not IsElemetReadOnly(Properties(i).Name, tItem)

                    AddHandler btnPick.Click, AddressOf OnIPASelect
                    v = dpp

                Case "quittiertbearbeiter"
                    Dim id As String = tItem.DbId
                    Dim txtfld As New TextBox

                    FormatTextBox(txtfld)

                    ' The shared DefaultView's filter is reset for each item. Each receipt is
                    ' listed as ident, then dstnrzk in brackets, then the date as dd.MM.yyyy.
                    Dim dv As DataView = dtPnrQuittiert.DefaultView
                    dv.RowFilter = "ItemAutoId=" & id
                    If dv.Count > 0 Then
                        For zaehler As Integer = 0 To dv.Count - 1
                            txtfld.Text &= dv(zaehler)("ident").ToString.TrimEnd & " (" & dv(zaehler)("dstnrzk").ToString.TrimEnd & ") " & Format(dv(zaehler)("crdat"), "dd.MM.yyyy") & " "
                        Next
                    End If
                    txtfld.IsReadOnly = True

                    v = txtfld

                Case "freigegeben"
                    ' Only Reference mode gets a release checkbox. OnFreigegeben stores every
                    ' toggle straight to the database.
                    If m_Mode = REGMode.Reference Then
                        Dim dp As New DockPanel
                        Dim grd As New Grid
                        Dim chk As New CheckBox

                        chk.DataContext = tItem
                        chk.SetBinding(Primitives.ToggleButton.IsCheckedProperty, Me.GetBinding(Properties(i).Name, IIf(Properties(i).CanWrite, BindingMode.TwoWay, BindingMode.OneWay), UpdateSourceTrigger.PropertyChanged))

                        chk.Height = 20
                        chk.HorizontalAlignment = System.Windows.HorizontalAlignment.Center
                        chk.VerticalAlignment = System.Windows.VerticalAlignment.Center
                        grd.Children.Add(chk)
                        chk.Margin = New Thickness(4, 4, 4, 4)
                        chk.Tag = tItem
                        chk.IsEnabled = AllowWrite()

                        AddHandler chk.Checked, AddressOf OnFreigegeben
                        AddHandler chk.Unchecked, AddressOf OnFreigegeben

                        dp.Children.Add(grd)
                        dp.HorizontalAlignment = System.Windows.HorizontalAlignment.Center
                        dp.VerticalAlignment = System.Windows.VerticalAlignment.Center
                        v = dp
                    End If
                Case Else
                    ' Liegenschaft and Objekttyp get no control in either mode. String and Integer
                    ' properties become TextBoxes and nullable date properties become DatePickers;
                    ' any other type leaves the cell empty.
                    If (m_Mode = REGMode.Reference AndAlso Properties(i).Name <> "Liegenschaft" AndAlso Properties(i).Name <> "Objekttyp") OrElse
                       (m_Mode = REGMode.Instance AndAlso Properties(i).Name <> "Liegenschaft" AndAlso Properties(i).Name <> "Objekttyp") Then
                        If vType = GetType(String).Name OrElse vType = GetType(Integer).Name Then
                            Dim t As New TextBox
                            FormatTextBox(t)
                            t.DataContext = tItem
                            t.SetBinding(TextBox.TextProperty, Me.GetBinding(Properties(i).Name, IIf(Properties(i).CanWrite, BindingMode.TwoWay, BindingMode.OneWay), UpdateSourceTrigger.PropertyChanged))

                            '--- read only setzen wenn item quittiert wurde
                            t.IsReadOnly = IsElemetReadOnly(Properties(i).Name, tItem)

                            If Properties(i).Name.ToLower = "nr" Then
                                ' ItemColor is a packed ARGB integer. A nonzero value tints the Nr
                                ' box; for example, &HFFFF0000 gives opaque red.
                                If tItem.ItemColor Then
                                    Dim col As System.Drawing.Color = System.Drawing.Color.FromArgb(tItem.ItemColor)
                                    Dim col1 As System.Windows.Media.Color = Windows.Media.Color.FromArgb(col.A, col.R, col.G, col.B)
                                    t.Background = New SolidColorBrush(col1)
                                End If
                            End If

                            v = t
                        ElseIf Properties(i).PropertyType.Name = GetType(Nullable(Of DateTime)).Name Then
                            Dim dtp As New DatePicker
                            dtp.Width = Double.NaN
                            dtp.Height = Double.NaN
                            dtp.BorderBrush = Brushes.Black
                            dtp.BorderThickness = New Thickness(1)
                            dtp.Language = System.Windows.Markup.XmlLanguage.GetLanguage("de")
                            dtp.VerticalAlignment = System.Windows.VerticalAlignment.Center
                            dtp.DataContext = tItem
                            dtp.SetBinding(DatePicker.SelectedDateProperty, Me.GetBinding(Properties(i).Name, IIf(Properties(i).CanWrite, BindingMode.TwoWay, BindingMode.OneWay), UpdateSourceTrigger.PropertyChanged))
                            ' Durchgefuehrt is never edited here. OnQuittiertSelectAdmin sets it
                            ' in the database.
                            If Properties(i).Name = "Durchgefuehrt" Then
                                dtp.IsEnabled = False
                            Else
                                dtp.IsEnabled = Not IsElemetReadOnly(Properties(i).Name, tItem)
                            End If

                            v = dtp
                        End If
                    Else
                        Debug.Print("")
                    End If

            End Select

            If Not v Is Nothing Then

                Me.Children.Add(v)
                m_ItemsByUGroup(tItem.UGroupId).Add(v)

                ' In Instance mode, properties from index 9 on move three columns left, mirroring
                ' the header shift in CreateColumnHeader. Property 12 therefore lands under header
                ' case 12.
                Dim iCol As Integer = i + m_ColOffset
                If iCol >= (9 + m_ColOffset) AndAlso m_Mode = REGMode.Instance Then
                    '21.11.2013
                    iCol -= 3
                End If
                Grid.SetColumn(v, iCol)
                Grid.SetRow(v, Row)

                ' Data index 9 is the last Reference column. The loop stops once a control is
                ' placed there, so later properties get no cell.
                If iCol = 9 + m_ColOffset AndAlso m_Mode = REGMode.Reference Then

                    '21.11.2013
                    '   **
                    '   Hier muss die Spueren-Schleife beendet werden
                    '   , da der Rest nur Platzhalter fuer den Listenbetrieb war
                    '   und im Rechtsregister nicht benoetigt wird.
                    Exit For
                    '   **
                End If
            End If
        Next

        ' Attached once all controls exist, so the item is tracked through OnItemPropertyChanged
        ' from this point on.
        AddHandler tItem.PropertyChanged, AddressOf OnItemPropertyChanged

    End Sub

    ''' <summary>
    ''' With write rights, Reference rows get a delete button in column 1 and Instance rows get a
    ''' document button in column 0. Without write rights the row gets no editing button.
    ''' </summary>
    Private Sub AddItemEditingControls(ByVal Row As Integer, ByVal OGroupId As Integer, ByVal Item As CatalogItemRightsRef)


        If AllowWrite() Then
            Dim img As New Image

            If m_Mode = REGMode.Reference Then ' DeleteBtn in rechtsregister immer nach links
                Dim dp As New StackPanel
                dp.Orientation = Orientation.Horizontal
                Dim DeleteBTn As New Button
                DeleteBTn.Width = 20
                DeleteBTn.Height = 20

                img = New Image
                img.Source = ImageUtil.FromIcon(My.Resources.delete)
                DeleteBTn.Content = img
                DeleteBTn.Tag = Item
                DeleteBTn.ToolTip = "Zeile löschen"
                AddHandler DeleteBTn.Click, AddressOf OnDeleteItem

                If AllowWrite() Then
                    dp.Children.Add(DeleteBTn)
                    Grid.SetColumn(dp, 1)
                    Grid.SetRow(dp, Row)

                    Children.Add(dp)
                    m_ItemsByUGroup(Item.UGroupId).Add(dp)
                Else
                    Grid.SetColumn(DeleteBTn, 1)
                    Grid.SetRow(DeleteBTn, Row)

                    Children.Add(DeleteBTn)
                End If

                ' Also listed under the top group, so dropping the top group in Refresh takes
                ' these buttons with it.
                m_ItemsByOGroup(OGroupId).Add(DeleteBTn)
                m_ItemsByUGroup(Item.UGroupId).Add(DeleteBTn)
            Else
                Dim NoteBTn As New Button
                NoteBTn.Width = 20
                NoteBTn.Height = 20

                img = New Image
                img.Source = ImageUtil.FromImage(My.Resources.i_note)
                NoteBTn.Content = img
                NoteBTn.Tag = Item
                NoteBTn.ToolTip = "Dokumente hinzufügen/entfernen"
                AddHandler NoteBTn.Click, AddressOf OnAddDocs

                Grid.SetColumn(NoteBTn, 0)
                Grid.SetRow(NoteBTn, Row)

                Children.Add(NoteBTn)

                m_ItemsByOGroup(OGroupId).Add(NoteBTn)
                m_ItemsByUGroup(Item.UGroupId).Add(NoteBTn)

            End If
        End If

    End Sub


    ''' <summary>
    ''' Each changed item is listed once, and the dirty event fires only for its first change.
    ''' </summary>
    Private Sub OnItemPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If Not m_ItemsRenumbering Then
            If Not Me.m_ChangedItems.Contains(CType(sender, CatalogItemRightsRef)) Then
                m_ChangedItems.Add(CType(sender, CatalogItemRightsRef))
                RaiseDirtyStateChanged()
            End If
        End If
    End Sub

    Private Sub OnGroupPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If Not Me.m_ChangedGroups.Contains(CType(sender, CatalogGroup)) Then
            m_ChangedGroups.Add(CType(sender, CatalogGroup))
            RaiseDirtyStateChanged()
        End If
    End Sub

    Private Sub OnUGroupPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If Not Me.m_ChangedUGroups.Contains(CType(sender, CatalogUGroup)) Then
            m_ChangedUGroups.Add(CType(sender, CatalogUGroup))
            RaiseDirtyStateChanged()
        End If
    End Sub

    Private Sub RaiseDirtyStateChanged()
        m_IsDirty = True
        RaiseEvent DirtyStateChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Replaces the PNR list of a Verantwortung or Bearbeiter cell. DockPanel child 1 is the names
    ''' TextBox because the button was added first. On cancel nothing changes.
    ''' </summary>
    Private Sub OnIPASelect(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim DP As DockPanel = btn.Parent
        Dim txtFld As TextBox = DP.Children(1)

        Dim frmPersonSelect As ISH.BLL.Persons.PersonSelector =
            New ISH.BLL.Persons.PersonSelector(btn.Tag,
                                               CatalogRightsGrid.MAX_NAMES,
                                               m_ds,
                                               ISH.BLL.Persons.PersonSelector.FormContent.NoDefinedLayer,
                                               ISH.BLL.Persons.PersonSelector.FormInitialState.IPA,
                                               ISH.BLL.Persons.PersonSelector.ExternalActions.ShowMeOnly,
                                               Nothing)

        frmPersonSelect.PNRs = btn.Tag
        If frmPersonSelect.ShowSelector(Nothing) = Forms.DialogResult.OK Then
            btn.Tag = frmPersonSelect.PNRs
            txtFld.Text = frmPersonSelect.Names
        End If
    End Sub

    ''' <summary>
    ''' Opens the receipt dialog for the row's item and, after OK, rebuilds the grid from scratch so
    ''' the new receipt state shows. The icon handle is freed only after the dialog is disposed.
    ''' </summary>
    Private Sub OnQuittiertSelect(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim ItemId As Integer = CType(btn.DataContext, CatalogItemRightsIns).DbId

        Dim FQ As New FQuittiert(m_ds, ItemId, True)
        Dim hIcon As IntPtr = My.Resources.PlugInIcon.GetHicon
        FQ.Icon = System.Drawing.Icon.FromHandle(hIcon)
        FQ.StartPosition = Forms.FormStartPosition.CenterParent

        If FQ.ShowDialog = Forms.DialogResult.OK Then
            ' Fill does not clear these dictionaries, so they are emptied here first.
            m_OGroups.Clear()
            m_UGroups.Clear()
            m_ItemsDomain.Clear()
            Fill(m_CatalogID, m_ds)

        End If
        FQ.Dispose()
        DestroyIcon(hIcon)

    End Sub


    ''' <summary>
    ''' After confirmation, updates every instance item of this reference catalog for the current
    ''' user. It records a receipt for the user on each item listing them as Bearbeiter, and marks
    ''' an item fully receipted once its receipt count equals its Bearbeiter count.
    ''' </summary>
    Private Sub OnQuittiertSelectAdmin(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try


            Dim btn As Button = CType(sender, Button)
            Dim tItem As CatalogItemRightsIns = btn.DataContext


            If MsgBox("Wollen Sie wirklich ALLE Ihre Einträge zu dieser Zeile quittieren?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                Dim cruid As Integer = LROOESecurityProvider.CurrentUser.ID
                Dim sql As String = "select pnr from ixuser where  id=" & cruid
                Dim dr_quitt As DataRow = m_ds.GetFirstRow(sql)


                'aus neuer funktion in layer auslesen

                Dim jetzt As String = Now.Year & Right("00" & Now.Month, 2) & Right("00" & Now.Day, 2)

                Dim ItemCollection = FMUmweltRechtsregisterLayer.SelectItemsLieg(tItem.CatalogIdRef,
                                                                                 tItem.CatalogId,
                                                                                 m_ds)

                For Each item As CatalogItemRightsIns In ItemCollection
                    FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(item, cruid, m_ds)
                Next


                'von jedem punkt , den durchgeführt(j/n) den bearbeiter PNR kopieren
                '--- durchgeführt auf leer setzen

                '  dbo.T_UMW_ITEMS_QUITTIERT
                '  Strukut objektid, Liegenschaft, gueltig ab, gueltig bis

                sql = "select * from t_umw_items where ';' + bearbeiter like '%;" & dr_quitt("pnr").ToString.Replace("'", "''") & ";%'" & vbNewLine
                ' The ';' prefix lets the first entry match too. A Bearbeiter value of A;B;
                ' becomes ;A;B;, which matches %;A;% as well as %;B;%.
                sql &= " and berid=230 and itemidref=" & tItem.ItemIdRef & vbNewLine
                sql &= " and catalogidref=" & tItem.CatalogIdRef
                ISH.BLL.FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "OnQuittiertSelectAdmin auslesen aller punkte", sql)

                Dim dt_items As DataTable = m_ds.RunQuery(sql)

                'für jeden punkt eintrag in tabelle einfügen 
                For Each drItem As DataRow In dt_items.Rows

                    ' A receipt row is inserted only when none exists for this pnr and item.
                    ' Semicolons are stripped from the pnr for both the check and the insert.
                    Dim sqlCheck As String = "select itemautoid from T_UMW_ITEMS_QUITTIERT where pnr='" & dr_quitt("pnr").ToString.Replace(";", "").Replace("'", "''") & "' and itemautoid=" & drItem("autoid")
                    Dim dt As DataTable = m_ds.RunQuery(sqlCheck)

                    If dt.Rows.Count = 0 Then
                        Dim ins As New ISH.BLL.InsertUpateManager(m_ds, "T_UMW_ITEMS_QUITTIERT")
                        ins.AddDataParameter("pnr", dr_quitt("pnr").ToString.Replace(";", ""))
                        ins.AddDataParameter("itemautoid", drItem("autoid"))

                        ins.AddDataParameter("cruid", LROOESecurityProvider.CurrentUser.ID)
                        ins.AddDataParameter("crdat", Now)

                        ins.PerformInsert()
                    End If

                    'alle PNR´s auslesen die den punkt quittieren müssen
                    Dim pnr_Bearbeiter() As String = drItem("bearbeiter").ToString.Split(";")
                    ' The required count relies on a trailing separator. A;B; splits into three
                    ' parts, which gives 2.
                    Dim anzPNR As Integer = pnr_Bearbeiter.Count - 1

                    'alle die bereit quittiert haben, auslsen um die anzahl zu prüfen
                    Dim sqlCount As String = "select count(*) as cnt from T_UMW_ITEMS_QUITTIERT where itemautoid=" & drItem("autoid") & vbNewLine
                    Dim dt_quitt As DataTable = m_ds.RunQuery(sqlCount)

                    ' Marked receipted only on an exact match. Durchgefuehrt then gets today's
                    ' date as yyyyMMdd, with month and day padded to two digits; otherwise only a
                    ' log entry is written.
                    If dt_quitt.Rows(0)("cnt") = anzPNR Then

                        sql = "update t_umw_items set quittiert=1,UeberpruefungAbgeschlossen='Ja', Durchgefuehrt='" & jetzt & "' where ';' + bearbeiter like '%;" & dr_quitt("pnr").ToString.Replace("'", "''") & ";%'" & vbNewLine
                        sql &= " and berid=230 and itemidref=" & tItem.ItemIdRef & vbNewLine
                        sql &= " and catalogidref=" & tItem.CatalogIdRef
                        sql &= " and catalogid=" & drItem("catalogid")
                        ISH.BLL.FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "OnQuittiertSelectAdmin", sql)

                        m_ds.ExcecuteNonQuery(sql)
                    Else
                        ISH.BLL.FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "OnQuittiertSelectAdmin", "keine Quittierung da Anzahl unterschiedlich")
                    End If


                Next

                ' Rebuilt from scratch, as in OnQuittiertSelect.
                m_OGroups.Clear()
                m_UGroups.Clear()
                m_ItemsDomain.Clear()
                Fill(m_CatalogID, m_ds)

                MsgBox("Quittierungen erfolgreich durchgeführt.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Quittieren. " & ex.Message, MsgBoxStyle.Critical, "Fehler")
        End Try

    End Sub


    ''' <summary>
    ''' Opens the document dialog for the row's item. Instance mode keys the documents by the
    ''' instance IDT, and Reference mode by the fixed value 000000. The dialog result is not used.
    ''' </summary>
    Private Sub OnAddDocs(ByVal sender As Object, ByVal e As RoutedEventArgs)


        Dim tRecReqItem As CatalogItemRightsRef = CType(CType(sender, FrameworkElement).Tag, CatalogItemRightsRef)

        'Ampelkataloge und neuen Ampelkatalog für die Ampel-Doc's erzeugen 26.7.2021, aufgrund des Issues 55863
        Call FMUmweltRechtsregisterLayer.AddDocCategories(m_ds)


        Dim RKVId As String

        If m_Mode = REGMode.Instance Then
            RKVId = FMUmweltRechtsregisterLayer.GetItemDocRKVId(m_drREGIns("IDT"), tRecReqItem)
        Else
            RKVId = FMUmweltRechtsregisterLayer.GetItemDocRKVId("000000", tRecReqItem)
        End If

        '28.05.2024 Die Version im cloudData für UmwRR Dokumente kommt aus dem Layer. Finma_CategoryID =802
        Dim frmDoc As New ISH.BLL.DRARALIO.FDoc(m_ds, UwmMain.PManager, 802, MAX_NAMES, RKVId, AllowWrite())
        '17.11.22
        frmDoc.DocServerPath = DocServerLib.DocServer.SettingDocServerPath
        frmDoc.DocServerTimeOut = DocServerLib.DocServer.SettingDocServerTimeOut
        frmDoc.DocServerVerifyPath = DocServerLib.DocServer.SettingDocServerVerifyPath
        frmDoc.DocServerUse = DocServerLib.DocServer.SettingUseDocServer

        If frmDoc.ShowDialog = Forms.DialogResult.OK Then

        End If
    End Sub


    ''' <summary>
    ''' Tag holds the top group IDN. A group with references is refused; otherwise it is deleted
    ''' after confirmation, and Refresh drops its rows because the query no longer returns it.
    ''' </summary>
    Private Sub OnDeleteOGroupClicked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim OGroupId As Integer = CType(sender, FrameworkElement).Tag
            If FMUmweltRechtsregisterLayer.HasReferences(m_CatalogID, OGroupId, m_ds) Then
                MsgBox("Diese Obergruppe weist Referenzen auf bestehende Einträge auf!" & vbNewLine & _
                       "Die Einträge müssen einzeln gelöscht werden.", _
                       MsgBoxStyle.Exclamation)
            Else
                Dim result As MsgBoxResult = MsgBox("Wollen Sie diese Gruppe mit allen Einträgen löschen?", _
                       MsgBoxStyle.Question + MsgBoxStyle.YesNo + _
                       MsgBoxStyle.Critical, _
                       "Gruppe löschen...")

                If result = MsgBoxResult.Yes Then
                    FMUmweltRechtsregisterLayer.DeleteOGroup(m_CatalogID, OGroupId, m_ds, m_userid)
                    Refresh()
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Löschen der Obergruppe")
        End Try
    End Sub


    ''' <summary>
    ''' Tag may hold an item, read through its CatalogGroupId, or the group DataRow set by
    ''' AddOGroup. The new sub group is stored under a default name, and Refresh inserts it after
    ''' the group's existing sub groups.
    ''' </summary>
    Private Sub OnAddUGroup(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim OGroupId As Integer
            If TypeOf CType(sender, Button).Tag Is CatalogItemRightsRef Then
                OGroupId = CType(sender, Button).Tag.CatalogGroupId
            Else
                Dim row As DataRow = CType(sender, Button).Tag
                OGroupId = row("IDN")
            End If

            FMUmweltRechtsregisterLayer.InsertUGroup(m_CatalogID, OGroupId, "Neue Untergruppe", m_ds)

            Refresh()
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tag is the sub group DataRow set by AddUGroup. The reference check and confirm-then-Refresh
    ''' steps match the top group delete.
    ''' </summary>
    Private Sub OnDeleteUGroup(ByVal sender As Object, ByVal e As RoutedEventArgs)

        Try
            Dim dr_ug As DataRow = CType(sender, Button).Tag

            If FMUmweltRechtsregisterLayer.HasReferences(m_CatalogID, dr_ug("OGroupId"), dr_ug("IDN"), m_ds) Then
                MsgBox("Diese Untergruppe weist Referenzen auf bestehende Einträge auf!" & vbNewLine & _
                                  "Die Einträge müssen einzeln gelöscht werden.", _
                                  MsgBoxStyle.Exclamation)
            Else
                Dim result As MsgBoxResult = MsgBox("Wollen Sie die Untergruppe wirklich löschen?", _
                            MsgBoxStyle.YesNo + MsgBoxStyle.Question)

                If result = MsgBoxResult.Yes Then

                    FMUmweltRechtsregisterLayer.DeleteUGroup(m_CatalogID, dr_ug("OGroupId"), dr_ug("IDN"), m_ds, m_userid)

                    Refresh()
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try


    End Sub

    'neue Zeile oberste Zeile Rechtsregister
    Private Sub OnAddItem(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Pending edits go out first, because the renumbering and Refresh below query the stored
        ' state.
        If IsDirty Then RaiseEvent SaveData(Me, EventArgs.Empty)

        Dim r As DataRow = CType(CType(sender, FrameworkElement).Tag, DataRow)

        RaiseEvent NewItem(Me, New NewItemEventArgs(m_CatalogID, r("OGroupId"), r("idn")))

        ' Renumbering runs before Refresh, so items already shown get their new Nr before the new
        ' item is added.
        UpdateItemNumbers()
        Refresh()

    End Sub

    ''' <summary>
    ''' Asks for one confirmation. With references, the first dialog also covers deleting the
    ''' references, and answering No there deletes nothing. Without references, a plain confirmation
    ''' is asked instead.
    ''' </summary>
    Private Sub OnDeleteItem(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim tItem As CatalogItemRightsRef = CType(CType(sender, Button).Tag, CatalogItemRightsRef)

        Dim bDeleted As Boolean = False
        Dim bHasReferences As Boolean = False
        If FMUmweltRechtsregisterLayer.HasReferences(m_CatalogID, tItem.OGroupId, tItem.UGroupId, tItem.Id, m_ds) Then
            bHasReferences = True

            Dim result As MsgBoxResult = MsgBox("Dieser Eintrag besitzt ein oder mehrere Referenzen!" & vbNewLine & _
                                                "Wollen Sie alle Verweise und diesen Eintrag wirklich löschen?", _
                                                MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question)

            If result = MsgBoxResult.Yes Then
                FMUmweltRechtsregisterLayer.DeleteReferences(m_CatalogID, tItem.OGroupId, tItem.UGroupId, tItem.Id, m_ds, m_userid)
                bDeleted = True
            End If
        End If

        If bDeleted OrElse (Not bHasReferences AndAlso MsgBox("Wollen Sie diese Zeile wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Zeile löschen...") = MsgBoxResult.Yes) Then
            '--- aktive row auf 0 stellen!!!
            Dim c As IEnumerable = LogicalTreeHelper.GetChildren(Me)
            ' In the write layout the delete button sits inside a StackPanel and reads row 0, so
            ' the panel's row is used.
            Dim rowIndex As Integer = Grid.GetRow(sender)
            If rowIndex = 0 Then rowIndex = Grid.GetRow(CType(sender, Control).Parent)
            ' Every child on that row is collected before removal, since removing during
            ' enumeration would fail. The rows below then move up by one.
            Dim list As New List(Of UIElement)
            For Each itm As Object In c
                If TypeOf itm Is UIElement Then
                    If Grid.GetRow(CType(itm, UIElement)) = rowIndex Then list.Add(itm)
                End If
            Next
            For Each uie As UIElement In list
                Me.Children.Remove(uie)
            Next
            ' The domain entry is removed so later row counts for the sub group no longer include
            ' this item.
            m_ItemsDomain.Remove(tItem.Id)

            MoveContentAtRow(rowIndex, False)
            ' The database delete follows the grid update. Renumbering then rewrites Nr for the
            ' remaining items.
            FMUmweltRechtsregisterLayer.DeleteItemRight(tItem, m_LiegIdSelected, m_ds, m_userid)

            UpdateItemNumbers()
        End If

    End Sub


    ''' <summary>
    ''' Opens the site assignment dialog for the row's item and refreshes whatever the result, so a
    ''' changed assignment can add or remove rows under the current filters.
    ''' </summary>
    Private Sub OnLiegZuw(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim tItem As CatalogItemRightsRef = CType(CType(sender, Button).Tag, CatalogItemRightsRef)

            Dim frmLiegItemZuw As New FLiegItemZuw(m_ds, tItem, Nothing, FLiegItemZuw.TableModes.UmwItems)
            frmLiegItemZuw.Text = "Zuweisung Liegenschaften"
            frmLiegItemZuw.StartPosition = Forms.FormStartPosition.CenterParent
            frmLiegItemZuw.ShowDialog()

            Refresh()

        Catch ex As Exception
            ShowError(GetType(CatalogRightsGrid), "Fehler beim öffnen des Fensters " & ex.Message, ex)
        End Try


    End Sub

    'schlagwörter filtern - 2.3.2012
    Private Sub OnClickSortierung()

        ' After the sort dialog, every RowDefinition except the header is dropped and all tracking
        ' is emptied. Refresh then finds no known groups and builds each one again through
        ' AddOGroup, in the new order.
        Try

            Dim FSort As New FSortierung(m_ds, m_CatalogID)
            FSort.StartPosition = Forms.FormStartPosition.CenterParent
            FSort.ShowDialog()

            m_OGroups.Clear()
            m_UGroups.Clear()
            m_ItemsDomain.Clear()
            m_UGroupsDomain.Clear() : m_ItemsByOGroup.Clear() : m_ItemsByUGroup.Clear()
            Me.Children.Clear()
            Me.RowDefinitions.RemoveRange(1, Me.RowDefinitions.Count - 1)
            ' False, because row 0 was kept. The header texts and sort button are added again
            ' since Children was cleared.
            CreateColumnHeader(False)
            Refresh()
        Catch ex As Exception
            ShowError(GetType(CatalogRightsGrid), "Fehler beim Laden der Sortierung", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the Quittiert checkbox becomes checked. A receipt needs UeberpruefungAbgeschlossen
    ''' to read Ja in any letter case; otherwise the box is unchecked again, and the two-way binding
    ''' writes that back into the item.
    ''' </summary>
    Private Sub OnQuitt(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim Item As CatalogItemRightsIns = CType(sender, CheckBox).Tag

        If Item.UeberpruefungAbgeschlossen.ToString.ToLower <> "ja" Then
            MsgBox("Die Überprüfung muß zuerst mit ""Ja"" abgeschlossen werden!", MsgBoxStyle.Information)
            CType(sender, CheckBox).IsChecked = False
        End If

        ' For a GroupLevel of 600 and above, the row's editors in this sub group are locked
        ' through a late-bound IsReadOnly.
        If CType(sender, CheckBox).IsChecked AndAlso m_SecPol.GroupLevel >= 600 Then

            CType(sender, CheckBox).IsEnabled = False

            For Each child As Object In m_ItemsByUGroup(CType(Item, CatalogItemRightsRef).UGroupId)
                If TypeOf child Is UIElement Then
                    If Grid.GetRow(child) = Grid.GetRow(sender.parent) Then
                        If "TextBox;ComboBox;CheckBox;DatePicker".Contains(child.GetType.Name) Then child.IsReadOnly = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checked writes 1 and Unchecked writes NULL to the item's stored row, found by DbId. The
    ''' write happens at once rather than through the Changed lists.
    ''' </summary>
    Private Sub OnFreigegeben(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim Item As CatalogItemRightsRef = CType(sender, CheckBox).Tag
        Dim sql As String = ""
        If Item.Freigegeben Then
            sql = "update t_umw_items set freigegeben=1 where autoid=" & Item.DbId
        Else
            sql = "update t_umw_items set freigegeben=NULL where autoid=" & Item.DbId
        End If
        m_ds.RunQuery(sql)
    End Sub


    ''' <summary>
    ''' Renumbers all items of the catalog in the database, then copies each shown item's new Nr
    ''' back with one query per item. The flag is reset after the Try, so an error does not leave
    ''' change tracking off.
    ''' </summary>
    Private Sub UpdateItemNumbers()

        m_ItemsRenumbering = True

        Try
            'Rechtsregister renumbering. 
            '---------------------------
            FMUmweltRechtsregisterLayer.UpdateItemsNumbers(m_CatalogID, m_ds)

            'read newly calculated indexes 

            '--- sortieren nach nr damit die verschieben sich refresh in der maske nicht die einträge verschieben dürfen
            For Each Item As CatalogItemRightsRef In m_ItemsDomain.Values
                Item.Nr = FMUmweltRechtsregisterLayer.SelectItemNumber(Item.DbId, m_ds)
            Next

        Catch ex As Exception
            MsgBox("Fehler beim nummerieren der Einträge!" & vbNewLine & ex.Message)
        End Try

        'operation complete
        '-----------------
        m_ItemsRenumbering = False
    End Sub


#Region ""

    ''' <summary>
    ''' Reference mode with write rights gets two 25-pixel button columns, Instance mode with write
    ''' rights one, and read-only mode none, matching m_ColOffset. Nine shared data columns follow,
    ''' then six Instance columns or one Reference column.
    ''' </summary>
    Private Sub AddColumns()


        If AllowWrite Then
            AddColumn(25, GridUnitType.Pixel)
            If Not m_Mode = REGMode.Instance Then AddColumn(25, GridUnitType.Pixel)
        End If

        'Nr.
        AddColumn(35, GridUnitType.Pixel)

        'Paragraph
        AddColumn(200, GridUnitType.Pixel)

        'Relevante Verpflichtungen
        AddColumn(280, GridUnitType.Pixel)

        'Wie wird Verpflichtung erfüllt? (umsetzung)
        AddColumn(280, GridUnitType.Pixel)

        'Verantwortlicher Bemerkung
        AddColumn(170, GridUnitType.Pixel)

        'Verantwortlicher Vorgesetzter
        AddColumn(120, GridUnitType.Pixel)

        'zuständig für umsetzung
        AddColumn(120, GridUnitType.Pixel)

        'Termin
        AddColumn(85, GridUnitType.Pixel)

        'Erinnerung
        AddColumn(85, GridUnitType.Pixel)

        If m_Mode = REGMode.Instance Then
            'Liegenschaft
            AddColumn(200, GridUnitType.Pixel)

            'Objekttyp
            AddColumn(90, GridUnitType.Pixel)

            'Bemerkung
            AddColumn(90, GridUnitType.Pixel)

            'Durchgeführt 
            AddColumn(75, GridUnitType.Pixel)

            'Überprüfung abgeschlossen
            AddColumn(275, GridUnitType.Pixel)

            'Quittiert
            AddColumn(100, GridUnitType.Pixel)
        Else
            ' Schlagwörter
            AddColumn(100, GridUnitType.Pixel)

        End If

    End Sub

    Private Sub AddColumn(ByVal Width As Double, ByVal Mode As GridUnitType)

        Dim ColDef As New ColumnDefinition
        ColDef.Width = New GridLength(Width, Mode)

        ColumnDefinitions.Add(ColDef)

    End Sub

    ''' <summary>
    ''' An Index of -1 appends, and a non-negative index inserts and pushes later RowDefinitions
    ''' down. An index beyond the count throws inside Insert and is shown in a message box.
    ''' </summary>
    Private Sub AddRow(ByVal Height As Double, ByVal Mode As GridUnitType, Optional Index As Integer = -1)

        Try
            Dim RowDef As New RowDefinition
            RowDef.Height = New GridLength(Height, Mode)
            If Not Index < 0 Then
                RowDefinitions.Insert(Index, RowDef)
            Else
                RowDefinitions.Add(RowDef)
            End If
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the attached Row of every direct child at or beyond RowIndex by one: down when
    ''' DirectionUp is True, up otherwise. RowDefinitions are not touched. Example: inserting at 5
    ''' moves a child at row 5 to row 6 and leaves one at row 4 alone.
    ''' </summary>
    Private Sub MoveContentAtRow(ByVal RowIndex As Integer, Optional ByVal DirectionUp As Boolean = True)

        For Each item As UIElement In Me.Children
            If Grid.GetRow(item) >= RowIndex Then
                If DirectionUp Then
                    Grid.SetRow(item, Grid.GetRow(item) + 1) 'die row index rauf zählen (runter sliden)
                Else
                    Grid.SetRow(item, Grid.GetRow(item) - 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Late-bound on Object, so any control with these font properties can be passed.
    ''' </summary>
    Private Sub SetFont(ByVal c As Object, ByVal Familiy As String, ByVal Size As Double, ByVal Weight As FontWeight)
        c.FontFamily = New FontFamily(Familiy)
        c.FontSize = Size
        c.FontWeight = Weight
    End Sub


    ''' <summary>
    ''' Common look of item cells: thin black border, wrapped text and multi-line input.
    ''' </summary>
    Private Sub FormatTextBox(ByRef tTextBox As System.Windows.Controls.TextBox)
        tTextBox.BorderThickness = New Thickness(0.5)
        tTextBox.BorderBrush = Brushes.Black
        tTextBox.VerticalContentAlignment = VerticalAlignment.Center
        tTextBox.TextWrapping = TextWrapping.Wrap
        tTextBox.AcceptsReturn = True
        tTextBox.Padding = New Thickness(3)
    End Sub

    ''' <summary>
    ''' The path is resolved against the target's DataContext, which every caller sets to the bound
    ''' item or group.
    ''' </summary>
    Private Function GetBinding(ByVal Path As String, _
                         Optional ByVal Mode As BindingMode = BindingMode.OneWay, _
                         Optional ByVal Trigger As UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged) As Binding

        Dim val As New Binding(Path)
        val.Mode = Mode
        val.UpdateSourceTrigger = Trigger

        Return val
    End Function

    ''' <summary>
    ''' The order of checks decides the result. Nr is always locked, and in Instance mode so are
    ''' Paragraph and RelevanteVerpflichtung. On a receipted Instance item the receipt fields are
    ''' locked from GroupLevel 600 and open below it. Above 500 with write rights, only the four
    ''' receipt fields can open, for users in responsibles, Verantwortung or Bearbeiter. At 500 and
    ''' below, write rights alone decide.
    ''' </summary>
    Private Function IsElemetReadOnly(ByVal FieldName As String, ByVal Item As CatalogItemRightsRef) As Boolean

        '1.Rechtsregister kann nur hierarchie bearbeitet werden
        If FieldName.ToLower = "nr" Then Return True

        If m_Mode = REGMode.Instance Then
            If FieldName.ToLower = "Paragraph".ToLower OrElse FieldName.ToLower = "RelevanteVerpflichtung".ToLower Then Return True

        End If

        If m_Mode = REGMode.Instance Then

            If CType(Item, CatalogItemRightsIns).Quittiert Then

                ' A substring test on the lower-cased list, so a field name matches if it appears
                ' anywhere in it.
                If ("Quittiert,UeberpruefungAbgeschlossen,Bemerkung,Durchgefuehrt").ToLower.Contains(FieldName.ToLower) Then
                    Return (m_SecPol.GroupLevel >= 600)
                End If

            End If
        End If
        If m_SecPol.GroupLevel > 500 Then

            If m_SecPol.GroupLevel > 500 AndAlso m_SecPol.AllowWrite Then

                If FieldName = "UeberpruefungAbgeschlossen" OrElse _
                    FieldName = "Durchgefuehrt" OrElse _
                    FieldName = "Bemerkung" OrElse _
                    FieldName = "Quittiert" Then

                    Dim bReadOnly As Boolean = True
                    ' Responsibles is searched for the user's PNR as a substring.
                    If IsDBNull(m_drREGIns("responsibles")) = False AndAlso m_drREGIns("responsibles") <> String.Empty Then
                        If m_drREGIns("responsibles").ToString.Contains(LROOESecurityProvider.CurrentUser.PNR) Then
                            bReadOnly = False
                        End If
                    End If

                    If TypeOf Item Is CatalogItemRightsIns Then
                        Dim itemR As CatalogItemRightsIns = CType(Item, CatalogItemRightsIns)

                        If itemR.Quittiert = True Then
                            Return True
                        End If

                        If itemR.Verantwortung.Contains(LROOESecurityProvider.CurrentUser.PNR) Then
                            bReadOnly = False
                        End If
                        If itemR.Bearbeiter.Contains(LROOESecurityProvider.CurrentUser.PNR) Then
                            bReadOnly = False
                        End If

                    End If


                    Return bReadOnly
                Else
                    '9.12.2013

                    Return True

                End If

            Else
                Return True
            End If
        Else
            Return Not m_SecPol.AllowWrite
        End If


    End Function
    ''' <summary>
    ''' Needs both the write flag and a GroupLevel of 600 or lower. And evaluates both operands.
    ''' </summary>
    Private Function AllowWrite() As Boolean
        Return (m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 600)
    End Function

    ''' <summary>
    ''' The field initializer runs before the constructor body, which replaces this list with its
    ''' argument; that argument may be Nothing.
    ''' </summary>
    Private m_ListOfItemDefIds As New List(Of Integer)

#End Region


    ''' <summary>
    ''' Reference edits the catalog itself, while Instance shows the items filtered for the instance
    ''' row.
    ''' </summary>
    Public Enum REGMode
        Reference
        Instance
    End Enum

End Class
