' Shows one catalog as an editable WPF grid: a header row, then for each group a coloured name row
' followed by one row per item, with one column per public property of the item objects. Fill
' loads the catalog, the criterion list and the header, then the groups; each group appends its
' row and its items are inserted below it by shifting all later content down one row. Three
' dictionaries track group name boxes, every control belonging to a group, and item objects by id,
' so Refresh can drop vanished groups and rebuild. Edits flow through two-way bindings into the
' item and group objects, whose PropertyChanged events collect them once each in ChangedItems and
' ChangedGroups and raise DirtyStateChanged. Write access decides whether two leading button
' columns exist, which shifts every data column by m_ColOffset; Fill must run before Refresh or
' any handler, since they read m_Catalog and m_ds.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Data
Imports System.Data
Imports TORTERIO
Imports TORTERIO.BLL
Imports System.Xml
Imports TORTERIO.CL

''' <summary>
''' The grid holds every control directly in its Children, and row positions live only in each
''' child's Grid.Row value, which the insert and delete code moves by hand.
''' </summary>
Public Class CatalogGrid
    Inherits Grid

    Private m_ds As ISH.XMLStructure.TORTERIODataSource
    Private m_SecPol As LROOESecurityPolicy
    Private m_Catalog As DataRow
    Private m_Public As Boolean
    ''' <summary>
    ''' Group id to the group's name TextBox; Grid.GetRow of that box is the anchor row below which
    ''' the group's items are inserted.
    ''' </summary>
    Private m_OGroups As Dictionary(Of Integer, FrameworkElement) = New Dictionary(Of Integer, FrameworkElement)
    ''' <summary>
    ''' Group id to the buttons and item cells of that group (not the name box), so they can be
    ''' removed together when the group disappears.
    ''' </summary>
    Private m_ItemsByOGroup As Dictionary(Of Integer, List(Of UIElement)) = New Dictionary(Of Integer, List(Of UIElement))
    ''' <summary>
    ''' Item id to item object; on a duplicate id the first object added is kept.
    ''' </summary>
    Private m_ItemsDomain As Dictionary(Of Integer, Uwm.CatalogItem) = New Dictionary(Of Integer, Uwm.CatalogItem)
    ''' <summary>
    ''' Each item appears here at most once, added by OnItemPropertyChanged on its first change.
    ''' </summary>
    Private m_ChangedItems As List(Of Uwm.CatalogItem) = New List(Of Uwm.CatalogItem)
    Private m_ChangedGroups As List(Of Uwm.CatalogGroup) = New List(Of Uwm.CatalogGroup)
    ''' <summary>
    ''' Shared items source for every criterion ComboBox; stays Nothing if the distinct-value query
    ''' returns nothing.
    ''' </summary>
    Private m_Kriterien As DataView
    Private m_userid As Integer
    ''' <summary>
    ''' Equals the number of button columns AddColumns creates, so header and cell column indices
    ''' stay aligned with ColumnDefinitions.
    ''' </summary>
    Private m_ColOffset As Integer = 2 'Offset: 2 wenn Schreibrechte vorhanden
    ''' <summary>
    ''' Releases the native icon handle that GetHicon creates in OnQuittiertSelect; Icon.FromHandle
    ''' does not take ownership of it.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' Raised with the catalog id and the group id of the clicked "new row" button; the grid
    ''' refreshes right after it returns.
    ''' </summary>
    Public Event NewItem(sender As Object, e As NewItemEventArgs)
    Public Event DirtyStateChanged(sender As Object, e As EventArgs)

    ReadOnly Property ChangedItems() As List(Of Uwm.CatalogItem)
        Get
            Return m_ChangedItems
        End Get
    End Property

    ReadOnly Property ChangedGroups() As List(Of Uwm.CatalogGroup)
        Get
            Return m_ChangedGroups
        End Get
    End Property

    ReadOnly Property ItemsDomain() As Dictionary(Of Integer, Uwm.CatalogItem)
        Get
            Return m_ItemsDomain
        End Get
    End Property

    ''' <summary>
    ''' m_SecPol and m_Public must be set before AllowWrite is called, because it reads both; column
    ''' definitions are created only here, once per instance.
    ''' </summary>
    Public Sub New(SecPol As LROOESecurityPolicy, [Public] As Boolean)
        MyBase.New()
        m_SecPol = SecPol
        m_Public = [Public]
        If Not AllowWrite() Then m_ColOffset = 0 'Kein Schreibrecht -> Colum Offset = 0
        AddColumns()
        m_userid = LROOESecurityProvider.CurrentUser.ID
    End Sub

    ''' <summary>
    ''' m_ds must be set before the layer calls, FillStaticViews must run before LoadOGroups because
    ''' item ComboBoxes bind to m_Kriterien, and the header row is added first so group rows start
    ''' at row 1.
    ''' </summary>
    Public Sub Fill(CatalogId As Integer, ds As ISH.XMLStructure.TORTERIODataSource)
        m_ds = ds
        Me.Children.Clear()
        m_Catalog = FMUmweltLayer.SelectCatalog(CatalogId, ds)
        FillStaticViews()
        CreateColumnHeader(True)
        LoadOGroups()
    End Sub

    ''' <summary>
    ''' Reloads the group table and rebuilds everything below the header, so groups deleted in the
    ''' data source vanish and new data appears.
    ''' </summary>
    Public Sub Refresh()
        Dim tOGroups As DataTable = FMUmweltLayer.SelectCatalogOGroups(CInt(m_Catalog("IDN")), m_ds)
        Dim RemoveList As List(Of Integer) = New List(Of Integer)

        'Referenz-Objekte entfernen um neu eine aktuelle Liste demgegenüber zu erstellen
        For Each GroupId As Integer In m_OGroups.Keys
            ' A filter on the group id; an empty result means the group no longer exists, so its
            ' name box and all its tracked controls are removed.
            Dim tRows() As DataRow = tOGroups.Select("IDN=" & GroupId)
            'Wenn Gruppe nicht mehr in der DB enthalten, dann darf sie auch im Dokument nicht mehr vorhanden sein
            If tRows Is Nothing OrElse tRows.Length = 0 Then
                Me.Children.Remove(m_OGroups(GroupId))
                RemoveList.Add(GroupId)
            End If
        Next

        'Nicht mehr vorhandene Items hier loeschen, Objekte entfernen und aus Referenzliste entfernen     
        For Each tOGroupId As Integer In RemoveList
            If m_ItemsByOGroup.ContainsKey(tOGroupId) Then
                For Each tObj As FrameworkElement In m_ItemsByOGroup(tOGroupId)
                    Me.Children.Remove(tObj)
                Next
                m_ItemsByOGroup.Remove(tOGroupId)
            End If
            m_OGroups.Remove(tOGroupId)
        Next


        'Alle momentanen Eintraege im grid entfernen
        Me.Children.Clear()
        ' Only the header row 0 stays; groups and items add their rows again below it.
        Me.RowDefinitions.RemoveRange(1, Me.RowDefinitions.Count - 1)

        'Gruppenliste löschen um cache zu vermeiden
        m_OGroups.Clear()

        'Header kreieren
        CreateColumnHeader(False)

        'Gruppen hinzufügen
        For Each dr As DataRow In tOGroups.Rows
            AddOGroup(dr)
        Next
    End Sub

    ''' <summary>
    ''' Public so the criterion list can be reloaded on its own; the view is shared by all
    ''' ComboBoxes, so a new view only reaches controls created afterwards.
    ''' </summary>
    Public Sub FillStaticViews()
        Dim KriterienTable As DataTable = FMUmweltLayer.SelectDistinctField(CatalogField.Kriterium, "CatalogItem/Kriterium", "nvarchar(200)", "Kriterium", True, m_ds)
        If (KriterienTable IsNot Nothing) Then
            m_Kriterien = KriterienTable.DefaultView
        End If
    End Sub

    ''' <summary>
    ''' Header boxes exist only for data columns from m_ColOffset onward; the button columns get no
    ''' header.
    ''' </summary>
    Private Sub CreateColumnHeader(ShowFirstRow As Boolean)
        If ShowFirstRow Then AddRow(25, GridUnitType.Pixel)
        For idx As Integer = m_ColOffset To Me.ColumnDefinitions.Count - 1
            Dim Header As TextBox = New TextBox()
            Header.BorderBrush = Brushes.Black
            Header.IsReadOnly = True
            Header.TextAlignment = TextAlignment.Center
            Header.Padding = New Thickness(1, 4, 1, 1)
            Header.Background = SystemColors.InfoBrush
            SetFont(Header, "Arial", 11, FontWeights.Bold)

            ' The first and last header cells get a 2-pixel outer edge and inner edges get 1
            ' pixel, so the header reads as one framed strip.
            If idx = m_ColOffset Then
                Header.BorderThickness = New Thickness(2, 2, 1, 2)
            Else
                If idx = Me.ColumnDefinitions.Count - 1 Then
                    Header.BorderThickness = New Thickness(1, 2, 2, 2)
                Else
                    Header.BorderThickness = New Thickness(1, 2, 1, 2)
                End If
            End If

            ' Labels are chosen relative to the offset. With write access ColumnDefinitions.Count
            ' is 19, so idx runs 2 to 18 and relative 0 to 16; relatives 15 and 16 match no Case
            ' and keep an empty header.
            Select Case idx - m_ColOffset
                Case 0 : Header.Text = "Nr"
                Case 1 : Header.Text = UwmMain.p_KatalogSpalte2
                Case 2 : Header.Text = "Maßnahmen"
                Case 3 : Header.Text = "für Jahr"
                Case 4 : Header.Text = "Maßnahme freigegeben"
                Case 5 : Header.Text = "Messkriterium"
                Case 6 : Header.Text = "Verantwortungsbemerkung"
                Case 7 : Header.Text = "Verantwortung"
                Case 8 : Header.Text = "Terminbemerkung"
                Case 9 : Header.Text = "Termin"
                Case 10 : Header.Text = "Erinnerung"
                Case 11 : Header.Text = "Vorkommnisse"
                Case 12 : Header.Text = "Durchgeführt"
                Case 13 : Header.Text = "Quittiert Verantwortung"
                Case 14 : Header.Text = ""
            End Select
            Grid.SetColumn(Header, idx)
            Grid.SetRow(Header, 0)
            Me.Children.Add(Header)
        Next
    End Sub

    ''' <summary>
    ''' Groups are added in the order of the table rows, each appending its row at the bottom before
    ''' its items are inserted.
    ''' </summary>
    Private Sub LoadOGroups()
        Dim OGroups As DataTable = FMUmweltLayer.SelectCatalogOGroups(CInt(m_Catalog("IDN")), m_ds)
        For Each dr As DataRow In OGroups.Rows
            AddOGroup(dr)
        Next
    End Sub

    ''' <summary>
    ''' A Nothing result adds no item rows for the group; otherwise items are added in list order,
    ''' each placed by its Nr relative to the group row.
    ''' </summary>
    Private Sub LoadItems(CatalogId As Integer, OGroupId As Integer, RowIdx As Integer)
        Dim Items As List(Of Uwm.CatalogItem) = FMUmweltLayer.SelectItems(CatalogId, OGroupId, m_ds)
        If Items Is Nothing Then Exit Sub
        For Each tItem As Uwm.CatalogItem In Items
            AddItem(tItem)
        Next
    End Sub

    ''' <summary>
    ''' Appends the group row, so at this point the group's row index is RowDefinitions.Count - 1;
    ''' items inserted afterwards push later rows, never this one.
    ''' </summary>
    Private Sub AddOGroup(dr As DataRow)
        AddRow(0, GridUnitType.Star)
        ' The id comes from the row as Object and is converted to the Integer key by late binding.
        If Not m_ItemsByOGroup.ContainsKey(dr("IDN")) Then
            m_ItemsByOGroup.Add(dr("IDN"), New List(Of UIElement))
        End If

        If AllowWrite() Then

            'New Item Button hinzufügen
            Dim NewItemButton As Button = New Button()
            Dim DeleteOGroupButton As Button = New Button()

            ' Both buttons carry the group id in Tag, which the click handlers read back with
            ' CInt.
            NewItemButton.Tag = dr("IDN")
            DeleteOGroupButton.Tag = dr("IDN")
            NewItemButton.ToolTip = "Neue Zeile"
            DeleteOGroupButton.ToolTip = "Gesamte Gruppe löschen"
            AddHandler NewItemButton.Click, AddressOf OnNewItemClicked
            AddHandler DeleteOGroupButton.Click, AddressOf OnDeleteOGroupClicked

            NewItemButton.Content = New Image()
            DirectCast(NewItemButton.Content, Image).Source = Wpf.Common.ImageUtil.FromImage(My.Resources.Resources.NewItem)
            NewItemButton.Margin = New Thickness(2)
            DockPanel.SetDock(NewItemButton, Dock.Left)

            DeleteOGroupButton.Content = New Image()
            DirectCast(DeleteOGroupButton.Content, Image).Source = Wpf.Common.ImageUtil.FromIcon(My.Resources.Resources.delete_16x)
            DeleteOGroupButton.Margin = New Thickness(2)
            DeleteOGroupButton.Width = 20

            ' Columns 0 and 1 are the two 25-pixel button columns that exist only with write
            ' access.
            Grid.SetColumn(NewItemButton, 0)
            Grid.SetRow(NewItemButton, RowDefinitions.Count - 1)
            Grid.SetColumn(DeleteOGroupButton, 1)
            Grid.SetRow(DeleteOGroupButton, RowDefinitions.Count - 1)

            Me.Children.Add(NewItemButton)
            Me.Children.Add(DeleteOGroupButton)
            ' Kept in the group's list so Refresh can remove them when the group is gone.
            m_ItemsByOGroup(dr("IDN")).Add(NewItemButton)
            m_ItemsByOGroup(dr("IDN")).Add(DeleteOGroupButton)
        End If

        Dim OGroup As TextBox = New TextBox
        OGroup.BorderThickness = New Thickness(1)
        OGroup.BorderBrush = Brushes.Black
        OGroup.Background = Brushes.LightGreen
        OGroup.Padding = New Thickness(11, 1, 1, 1)
        OGroup.VerticalContentAlignment = VerticalAlignment.Center
        SetFont(OGroup, "Arial", 12, FontWeights.Bold)
        ' With write access the name is edited in place; the two-way binding writes each keystroke
        ' into the group object, which marks the group dirty.
        OGroup.IsReadOnly = Not AllowWrite()

        Dim tCatalogGroup As Uwm.CatalogGroup = New Uwm.CatalogGroup(dr("IDN"), CInt(m_Catalog("IDN")), dr("OGroup").ToString())
        OGroup.DataContext = tCatalogGroup
        OGroup.SetBinding(TextBox.TextProperty, GetBinding("Name", BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
        AddHandler tCatalogGroup.PropertyChanged, AddressOf OnGroupPropertyChanged

        Grid.SetRow(OGroup, RowDefinitions.Count - 1)
        ' Starts at the first data column; a span of the full column count reaches past the last
        ' column, and WPF clamps it to the columns that exist.
        Grid.SetColumn(OGroup, m_ColOffset)
        Grid.SetColumnSpan(OGroup, ColumnDefinitions.Count)
        Me.Children.Add(OGroup)
        ' Dictionary.Add throws on a duplicate id; Refresh clears this dictionary before re-adding
        ' groups.
        m_OGroups.Add(dr("IDN"), OGroup)

        ' Must come after the group is registered in m_OGroups, because AddItem looks up the group
        ' row there.
        LoadItems(CInt(m_Catalog("IDN")), dr("IDN"), RowDefinitions.Count - 1)
    End Sub

    ''' <summary>
    ''' Builds one grid row for an item: editing buttons in the leading columns, then one control
    ''' per public instance property, placed at property index plus m_ColOffset in the order
    ''' reflection returns the properties.
    ''' </summary>
    Private Sub AddItem(tItem As Uwm.CatalogItem)
        Dim tObjPeroperties As Reflection.PropertyInfo() = tItem.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)

        If Not m_ItemsByOGroup.ContainsKey(tItem.CatalogGroupId) Then
            m_ItemsByOGroup.Add(tItem.CatalogGroupId, New List(Of UIElement))
        End If

        If Not m_ItemsDomain.ContainsKey(tItem.Id) Then
            m_ItemsDomain.Add(tItem.Id, tItem)
        End If

        ' Example: group at row 3, item Nr 1 goes to row 4, Nr 2 to row 5; later groups and their
        ' items move down as rows are inserted.
        Dim InsertAtRow = Grid.GetRow(m_OGroups(tItem.CatalogGroupId)) + tItem.Nr
        AddRow(0, GridUnitType.Auto, InsertAtRow)
        ' Shifts every existing child at or below the insert row down by one before the new
        ' controls are placed, so the new controls are not shifted themselves.
        MoveContentAtRow(InsertAtRow, True)

        'Buttons einsetzen
        AddItemEditingControls(InsertAtRow, tItem.CatalogGroupId, tItem)

        'Felder einsetzen
        For idx As Integer = 0 To tObjPeroperties.Length - 1

            Dim tElement As UIElement = Nothing
            Dim sType As String = tObjPeroperties(idx).PropertyType.Name
            ' Special fields are chosen by lower-case property name; all other properties get a
            ' control by type, and types not handled get no control.
            Select Case tObjPeroperties(idx).Name.ToLower
                ' Editable ComboBox: the user may pick a value from the shared criterion list
                ' (column "Kriterium") or type a new one, which the two-way Text binding writes
                ' into the item.
                Case "kriterium"
                    Dim tKriterien As ComboBox = New ComboBox()
                    tKriterien.BorderBrush = Brushes.Black
                    tKriterien.BorderThickness = New Thickness(0.5)
                    tKriterien.IsEditable = True

                    Dim tBinding As Binding = New Binding()
                    tBinding.Source = m_Kriterien
                    tBinding.Mode = BindingMode.OneWay
                    tKriterien.DisplayMemberPath = "Kriterium"
                    tKriterien.SetBinding(ComboBox.ItemsSourceProperty, tBinding)

                    tKriterien.DataContext = tItem
                    tKriterien.SetBinding(ComboBox.TextProperty, GetBinding(tObjPeroperties(idx).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    tKriterien.IsReadOnly = IsElemetReadOnly(tObjPeroperties(idx).Name, tItem)
                    tElement = tKriterien
                ' The property value (a ';'-separated PNR list) lives in the button's Tag through
                ' a two-way binding, so when OnIPASelect sets Tag the new value flows back into
                ' the item.
                Case "massnahmenfrei", "verantwortung"
                    Dim IPAPanel As DockPanel = New DockPanel()
                    Dim IPAInput As TextBox = New TextBox()
                    Dim IPASelector As Button = New Button()
                    IPASelector.Width = 20
                    IPASelector.Height = 20
                    Dim Content As Image = New Image()
                    Content.Stretch = Media.Stretch.Uniform
                    Content.Source = Wpf.Common.ImageUtil.FromIcon(My.Resources.Resources.search4people)
                    IPASelector.Content = Content
                    FormatTextBox(IPAInput)
                    IPAInput.IsReadOnly = True
                    IPAInput.Background = SystemColors.InfoBrush
                    IPAPanel.LastChildFill = True
                    ' Button first and TextBox last: LastChildFill lets the box take the remaining
                    ' width, and OnIPASelect finds it as Children(1).
                    IPAPanel.Children.Add(IPASelector)
                    IPAPanel.Children.Add(IPAInput)
                    IPASelector.SetBinding(Windows.FrameworkElement.TagProperty, GetBinding(tObjPeroperties(idx).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    IPASelector.DataContext = tItem
                    ' Display names are computed once here, not bound; afterwards only OnIPASelect
                    ' updates this text.
                    IPAInput.Text = FMPerson.PNRs2Names(m_ds, CStr(tObjPeroperties(idx).GetValue(tItem, Nothing)), ";")
                    IPASelector.IsEnabled = AllowWrite()
                    AddHandler IPASelector.Click, AddressOf OnIPASelect
                    tElement = IPAPanel
                'Quittierte Verantwortung
                Case "quittiertverantwortung"
                    Dim strItemId As String = tItem.DbId
                    Dim VerantwortungInput As TextBox = New TextBox()
                    FormatTextBox(VerantwortungInput)
                    Dim querystring As String = "select verantwortung from t_umw_items where autoid=" & strItemId
                    Dim tablequeryItems As DataTable = m_ds.RunQuery(querystring)
                    If tablequeryItems.Rows.Count > 0 Then
                        Dim verantwortung As String = tablequeryItems.Rows(0)("verantwortung").ToString()
                        Dim verantwortungSplit As String() = verantwortung.Split(";")
                        Dim dt As DataTable = New DataTable()
                        dt.Columns.Add("ident")

                        ' The stored list is taken as ';'-terminated, so the last split element is
                        ' the empty tail. Example: "A;B;" splits into "A", "B", "" and the loop
                        ' covers indices 0 and 1.
                        For i As Integer = 0 To verantwortungSplit.Count() - 2
                            ' Single quotes in the PNR are doubled so the value stays inside the
                            ' SQL string literal; ordering by crdat makes Rows(0) the earliest
                            ' record.
                            querystring = "select pnr,crdat from t_umw_items_quittiert where itemautoid=" & strItemId & " and pnr='" & verantwortungSplit(i).Replace("'", "''") & "' order by crdat"
                            Dim tableVerantwortung As DataTable = m_ds.RunQuery(querystring)
                            Dim tmpRow As DataRow = dt.NewRow()
                            tmpRow("ident") = FMPerson.PNRs2Names(m_ds, (verantwortungSplit(i) + ";"), ";")
                            If tableVerantwortung.Rows.Count > 0 Then
                                If VerantwortungInput.Text = String.Empty Then 'erster Eintrag ohne Zeilenumbruch
                                    VerantwortungInput.Text = tmpRow("ident").ToString() + Format(tableVerantwortung.Rows(0)("crdat"), "dd.MM.yyyy")
                                Else
                                    VerantwortungInput.Text = VerantwortungInput.Text & vbCrLf & tmpRow("ident").ToString() + Format(tableVerantwortung.Rows(0)("crdat"), "dd.MM.yyyy")
                                End If
                            End If
                            dt.Rows.Add(tmpRow)
                        Next
                        VerantwortungInput.IsReadOnly = True
                        ' When the item query returns no rows, tElement stays Nothing and this
                        ' column stays empty for the item.
                        tElement = VerantwortungInput
                    End If
                ' A centred button whose Tag is two-way bound to the property; a click opens the
                ' confirmation dialog for the item and then refreshes the grid.
                Case "quittieren"
                    Dim ButtonPanel As DockPanel = New DockPanel()
                    Dim QuittierButton As Button = New Button()
                    QuittierButton.Width = 20
                    QuittierButton.Height = 20
                    Dim Content As Image = New Image()
                    Content.Stretch = Media.Stretch.Uniform
                    Content.Source = Wpf.Common.ImageUtil.FromImage(My.Resources.Resources.gruppen)
                    Content.ToolTip = "Quittierung"
                    QuittierButton.Content = Content
                    QuittierButton.Margin = New Thickness(4, 2, 4, 4)
                    QuittierButton.SetBinding(Windows.FrameworkElement.TagProperty, GetBinding(tObjPeroperties(idx).Name, BindingMode.TwoWay, UpdateSourceTrigger.PropertyChanged))
                    QuittierButton.DataContext = tItem
                    ButtonPanel.Children.Add(QuittierButton)
                    tElement = ButtonPanel
                    AddHandler QuittierButton.Click, AddressOf OnQuittiertSelect

                    ButtonPanel.HorizontalAlignment = HorizontalAlignment.Center ' Centering panel horizontaly
                    ButtonPanel.VerticalAlignment = VerticalAlignment.Center ' Centering panel vertically
                Case Else
                    ' Strings and integers get a TextBox; the binding is two-way only when the
                    ' property has a setter, and IIf returns Object, hence the CInt.
                    If (sType = GetType(String).Name) OrElse (sType = GetType(Int32).Name) Then
                        Dim tControl As TextBox = New TextBox()
                        FormatTextBox(tControl)
                        tControl.DataContext = tItem
                        tControl.SetBinding(TextBox.TextProperty, GetBinding(tObjPeroperties(idx).Name, CInt(IIf(tObjPeroperties(idx).CanWrite, BindingMode.TwoWay, BindingMode.OneWay)), UpdateSourceTrigger.PropertyChanged))
                        tControl.IsReadOnly = IsElemetReadOnly(tObjPeroperties(idx).Name, tItem)
                        tElement = tControl
                    ElseIf tObjPeroperties(idx).PropertyType.Name = GetType(Nullable(Of DateTime)).Name Then
                        Dim tControl As DatePicker = New DatePicker()
                        tControl.Width = Double.NaN
                        tControl.Height = Double.NaN
                        tControl.BorderBrush = Brushes.Black
                        tControl.BorderThickness = New Thickness(1)
                        ' Makes the date picker show and parse dates with German formatting.
                        tControl.Language = Windows.Markup.XmlLanguage.GetLanguage("de")
                        tControl.DataContext = tItem
                        tControl.SetBinding(DatePicker.SelectedDateProperty, GetBinding(tObjPeroperties(idx).Name, CInt(IIf(tObjPeroperties(idx).CanWrite, BindingMode.TwoWay, BindingMode.OneWay)), UpdateSourceTrigger.PropertyChanged))
                        tControl.IsEnabled = Not IsElemetReadOnly(tObjPeroperties(idx).Name, tItem)
                        ' The completion date is always shown disabled, whatever IsElemetReadOnly
                        ' returns.
                        If tObjPeroperties(idx).Name = "Durchgefuehrt" Then tControl.IsEnabled = False
                        tElement = tControl
                    End If
            End Select
            ' Every placed cell is recorded in the group's list so Refresh can remove it with its
            ' group.
            If tElement IsNot Nothing Then
                Me.Children.Add(tElement)
                m_ItemsByOGroup(tItem.CatalogGroupId).Add(tElement)
                Grid.SetColumn(tElement, idx + m_ColOffset)
                Grid.SetRow(tElement, InsertAtRow)
            End If
        Next

        ' Any later property change of the item, whether from a binding or from code, marks it
        ' dirty.
        AddHandler tItem.PropertyChanged, AddressOf OnItemPropertyChanged

    End Sub

    ''' <summary>
    ''' Adds the per-item buttons, only with write access: a documents button in column 0 and a
    ''' delete button in column 1, joined by a transfer button in a public catalog.
    ''' </summary>
    Private Sub AddItemEditingControls(Row As Integer, OGroupId As Integer, Item As Uwm.CatalogItem)
        If AllowWrite() Then
            Dim ButtonPanel As StackPanel = New StackPanel()
            ButtonPanel.Orientation = Orientation.Horizontal

            ' True only for a public catalog where the user also has write access without the
            ' public flag, i.e. policy write right and group level 500 or below.
            If (m_Public = True) And (AllowWrite(True) = True) Then
                ' öffentlicher Katalog: PWZeile in eigenen Katalog übertragen ermöglichen
                ' Standard Layout anpassen
                ColumnDefinitions(1).Width = New GridLength(43, GridUnitType.Pixel) ' Nr-Column = 43px wide
                ' Control zusätzlich einblenden: Transfer Button für das aktuelle Katalog Item hier 
                Dim Transferbutton As Button = New Button()
                Transferbutton.Width = 20
                Transferbutton.Height = 20
                Dim contentButton As Image = New Image()
                contentButton.Source = Wpf.Common.ImageUtil.FromImage(My.Resources.Resources.TransferItem)
                Transferbutton.Content = contentButton
                Transferbutton.Tag = Item
                Transferbutton.ToolTip = "Zeile in privaten Katalog übertragen."
                AddHandler Transferbutton.Click, AddressOf OnTransferItem
                ButtonPanel.Children.Add(Transferbutton)
            End If
            'delete Button
            Dim RowDeleteButton As Button = New Button()
            RowDeleteButton.Width = 20
            RowDeleteButton.Height = 20
            Dim content As Image = New Image()
            content.Source = Wpf.Common.ImageUtil.FromIcon(My.Resources.Resources.delete)
            RowDeleteButton.Content = content
            RowDeleteButton.Tag = Item
            RowDeleteButton.ToolTip = "Zeile löschen"
            AddHandler RowDeleteButton.Click, AddressOf OnClearRow
            ' Buttons einfügen
            If (m_Public = True) And (AllowWrite(True) = True) Then
                ButtonPanel.Children.Add(RowDeleteButton)
                Grid.SetColumn(ButtonPanel, 1)
                Grid.SetRow(ButtonPanel, Row)
                Me.Children.Add(ButtonPanel)
            Else
                Grid.SetColumn(RowDeleteButton, 1)
                Grid.SetRow(RowDeleteButton, Row)
                Me.Children.Add(RowDeleteButton)
            End If
            m_ItemsByOGroup(OGroupId).Add(RowDeleteButton)

            Dim AddDocsButton As Button = New Button()
            AddDocsButton.Width = 20
            AddDocsButton.Height = 20
            Dim content2 As Image = New Image()
            content2.Source = Wpf.Common.ImageUtil.FromImage(My.Resources.Resources.i_note)
            AddDocsButton.Content = content2
            AddDocsButton.Tag = Item
            AddDocsButton.ToolTip = "Dokumente hinzufügen/entfernen"
            AddHandler AddDocsButton.Click, AddressOf OnAddDocs
            Grid.SetColumn(AddDocsButton, 0)
            Grid.SetRow(AddDocsButton, Row)
            Me.Children.Add(AddDocsButton)
            m_ItemsByOGroup(OGroupId).Add(AddDocsButton)
        End If
    End Sub

    ''' <summary>
    ''' Opens the confirmation dialog for the item's database id, then refreshes so the confirmation
    ''' column is queried again.
    ''' </summary>
    Private Sub OnQuittiertSelect(sender As Object, e As RoutedEventArgs)
        Dim quitButton As Button = DirectCast(sender, Button)
        Dim itemId As Integer = DirectCast(quitButton.DataContext, Uwm.CatalogItem).DbId

        Dim selDlg As FQuittiert = New FQuittiert(m_ds, itemId, False)
        ' The form is disposed before DestroyIcon, so the icon handle stays valid while the form
        ' uses it.
        Dim hIcon As IntPtr = My.Resources.Resources.PlugInIcon.GetHicon
        selDlg.Icon = Icon.FromHandle(hIcon)
        selDlg.StartPosition = Windows.Forms.FormStartPosition.CenterParent

        selDlg.ShowDialog()
        selDlg.Dispose()
        DestroyIcon(hIcon)
        Refresh()
    End Sub

    ''' <summary>
    ''' Each item is reported once: DirtyStateChanged fires only on the first change of each object
    ''' until the list is cleared elsewhere.
    ''' </summary>
    Private Sub OnItemPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If Not m_ChangedItems.Contains(DirectCast(sender, Uwm.CatalogItem)) Then
            m_ChangedItems.Add(DirectCast(sender, Uwm.CatalogItem))
            RaiseEvent DirtyStateChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as for items: one entry and one DirtyStateChanged per changed group.
    ''' </summary>
    Private Sub OnGroupPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If Not m_ChangedGroups.Contains(DirectCast(sender, Uwm.CatalogGroup)) Then
            m_ChangedGroups.Add(DirectCast(sender, Uwm.CatalogGroup))
            RaiseEvent DirtyStateChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' NewItem handlers run synchronously, so anything they write to the data source is picked up
    ''' by the following Refresh.
    ''' </summary>
    Private Sub OnNewItemClicked(sender As Object, e As RoutedEventArgs)
        RaiseEvent NewItem(Me, New NewItemEventArgs(CInt(m_Catalog("IDN")), CInt(DirectCast(sender, FrameworkElement).Tag)))
        Refresh()
    End Sub

    Private Sub OnDeleteOGroupClicked(sender As Object, e As RoutedEventArgs)
        Dim OGroupId As Integer = CInt(DirectCast(sender, FrameworkElement).Tag)
        ' After confirmation the layer deletes the group and its entries, and Refresh drops the
        ' group's row because it is no longer in the group table.
        Dim Result As MsgBoxResult = MsgBox("Wollen Sie diese Gruppe mit allen Einträgen löschen?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Gruppe löschen...")
        If Result = MsgBoxResult.Yes Then
            FMUmweltLayer.DeleteOGroup(CInt(m_Catalog("IDN")), OGroupId, m_ds, m_userid)
            MsgBox("Gruppe wurde erfolgreich gelöscht!", MsgBoxStyle.Information, "Gruppe löschen...")
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Tag holds the current PNR list; the person selector starts from it, and on OK the new PNRs
    ''' go into Tag (reaching the item through the binding) and the names into the TextBox.
    ''' </summary>
    Private Sub OnIPASelect(sender As Object, e As RoutedEventArgs)
        Dim IPASelectButton As Button = DirectCast(sender, Button)
        Dim IPAPanel As DockPanel = DirectCast(IPASelectButton.Parent, DockPanel)
        Dim IPAInput As TextBox = DirectCast(IPAPanel.Children(1), TextBox)

        Dim selDlg As BLL.Persons.PersonSelector = New BLL.Persons.PersonSelector(CStr(IPASelectButton.Tag), 5, m_ds, BLL.Persons.PersonSelector.FormContent.OrgPersons, BLL.Persons.PersonSelector.FormInitialState.TreeView, BLL.Persons.PersonSelector.ExternalActions.None, Nothing)
        selDlg.PNRs = CStr(IPASelectButton.Tag)

        Dim Result As DialogResult = selDlg.ShowSelector(Nothing)

        If Result = Windows.Forms.DialogResult.OK Then
            IPASelectButton.Tag = selDlg.PNRs
            IPAInput.Text = selDlg.Names
        End If
    End Sub

    ''' <summary>
    ''' Finds the row of the clicked button, removes every control in that row, moves all later rows
    ''' up by one and then deletes the item through the layer.
    ''' </summary>
    Private Sub OnClearRow(sender As Object, e As RoutedEventArgs)
        If MsgBox("Wollen Sie diese Zeile wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Zeile löschen...") = MsgBoxResult.Yes Then
            Dim ControlsOGroup As List(Of UIElement) = New List(Of UIElement)
            Dim tControls = LogicalTreeHelper.GetChildren(Me)
            Dim tRow = Grid.GetRow(DirectCast(sender, UIElement))
            ' A button inside the StackPanel reports row 0 (the default), so the panel's row is
            ' used; row 0 is the header, so an item row is never 0.
            If tRow = 0 Then tRow = Grid.GetRow(DirectCast(DirectCast(sender, Control).Parent, UIElement))
            For Each tControl In tControls
                ' Controls are collected first and removed afterwards, because removing children
                ' while enumerating them would break the enumeration.
                If TypeOf tControl Is UIElement AndAlso Grid.GetRow(DirectCast(tControl, UIElement)) = tRow Then ControlsOGroup.Add(DirectCast(tControl, UIElement))
            Next
            For Each tControl As UIElement In ControlsOGroup
                Me.Children.Remove(tControl)
            Next
            ' The RowDefinition itself stays; with Auto height and no content it takes no space.
            MoveContentAtRow(tRow, False)
            FMUmweltLayer.DeleteItem(DirectCast(DirectCast(sender, Button).Tag, Uwm.CatalogItem), m_ds, m_userid)
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the document categories exist, then opens the document dialog for the item with
    ''' the current write access.
    ''' </summary>
    Private Sub OnAddDocs(sender As Object, e As RoutedEventArgs)
        Dim tCatalogItem As Uwm.CatalogItem = DirectCast(DirectCast(sender, FrameworkElement).Tag, Uwm.CatalogItem)
        FMUmweltLayer.AddDocCategories(m_ds)

        Dim tfDoc As New DRARALIO.FDoc(m_ds, _
                                    UwmMain.PManager, _
                                    801, _
                                    10, _
                                    FMUmweltLayer.GetItemDocRKVId(CStr(m_Catalog("IDT")), tCatalogItem), _
                                    AllowWrite())
        With tfDoc
            .DocServerPath = DocServerLib.DocServer.SettingDocServerPath
            .DocServerTimeOut = DocServerLib.DocServer.SettingDocServerTimeOut
            .DocServerVerifyPath = DocServerLib.DocServer.SettingDocServerVerifyPath
            .DocServerUse = DocServerLib.DocServer.SettingUseDocServer
        End With
        If tfDoc.ShowDialog() = Windows.Forms.DialogResult.OK Then
        End If
    End Sub

    ''' <summary>
    ''' Transfer is refused while any item or group has unsaved changes; otherwise a dialog handles
    ''' the transfer.
    ''' </summary>
    Private Sub OnTransferItem(sender As Object, e As RoutedEventArgs)
        Dim tCatalogItem As Uwm.CatalogItem = DirectCast(DirectCast(sender, Button).Tag, Uwm.CatalogItem)

        ' Dialog für Transfer aufrufen
        If m_ChangedItems.Count > 0 OrElse m_ChangedGroups.Count > 0 Then
            MsgBox("Eintrag kann nicht übertragen werden da im aktuellen Katalog Änderungen vorgenommen worden sind." & vbNewLine &
                   "Speichern Sie Bitte den Katalog bevor Sie einen Eintrag übertragen.", MsgBoxStyle.Information, "Eintrag übertragen...")
            Exit Sub
        End If

        Dim tDlg As FTransferCatalogItem = New FTransferCatalogItem(m_ds, tCatalogItem.CatalogId, tCatalogItem.CatalogGroupId, tCatalogItem.Id)
        Dim DiaResult As DialogResult = tDlg.ShowDialog()
        If DiaResult = Windows.Forms.DialogResult.OK Then
            ' When the source is to be deleted, the row's controls are removed and later rows
            ' shift up exactly as in OnClearRow; this button sits in the StackPanel, so the
            ' panel's row is used.
            If tDlg.chkDeleteSrc.Checked = True Then
                ' delete current row
                Dim ControlsOGroup As List(Of UIElement) = New List(Of UIElement)
                Dim tControls = LogicalTreeHelper.GetChildren(Me)
                Dim tRow = Grid.GetRow(DirectCast(sender, UIElement))
                If tRow = 0 Then tRow = Grid.GetRow(DirectCast(DirectCast(sender, Control).Parent, UIElement))
                For Each tControl In tControls
                    If TypeOf tControl Is UIElement AndAlso Grid.GetRow(DirectCast(tControl, UIElement)) = tRow Then ControlsOGroup.Add(DirectCast(tControl, UIElement))
                Next
                For Each tControl As UIElement In ControlsOGroup
                    Me.Children.Remove(tControl)
                Next
                MoveContentAtRow(tRow, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The two 25-pixel button columns are created under the same AllowWrite test that sets
    ''' m_ColOffset to 2; star widths are proportional weights, e.g. 300* gets 300/220 of the width
    ''' of 220*.
    ''' </summary>
    Private Sub AddColumns()
        'Buttons
        If AllowWrite() Then
            AddColumn(25, GridUnitType.Pixel)
            AddColumn(25, GridUnitType.Pixel)
        End If
        AddColumn(35, GridUnitType.Pixel)
        'Kriterium
        AddColumn(220, GridUnitType.Star)
        'Massn
        AddColumn(300, GridUnitType.Star)
        'Vorjahr
        AddColumn(90, GridUnitType.Star)
        'Massnfrei
        AddColumn(180, GridUnitType.Star)
        'VerantwBem
        AddColumn(130, GridUnitType.Star)
        'Verant
        AddColumn(210, GridUnitType.Star)
        'Terminbemerkung
        AddColumn(150, GridUnitType.Star)
        'Termin
        AddColumn(210, GridUnitType.Star)
        'Erinner
        AddColumn(100, GridUnitType.Pixel)
        'Umsetzung
        AddColumn(100, GridUnitType.Pixel)
        'VORKOMM
        AddColumn(270, GridUnitType.Star)
        'DURCHGEF
        AddColumn(100, GridUnitType.Pixel)
        'Formbutton
        AddColumn(200, GridUnitType.Pixel)
        ' A 30-pixel column with no label; its header is one of the empty ones.
        AddColumn(30, GridUnitType.Pixel)
        'Quittierung des Benutzers auf gruenen Leuten
        'quittiert von anderen Benutzer.
        AddColumn(100, GridUnitType.Pixel)
        AddColumn(100, GridUnitType.Pixel)
    End Sub

    Private Sub AddColumn(Width As Double, Mode As GridUnitType)
        Dim tColumnDef As ColumnDefinition = New ColumnDefinition() With {.Width = New GridLength(Width, Mode)}
        Me.ColumnDefinitions.Add(tColumnDef)
    End Sub

    ''' <summary>
    ''' Index -1 appends. Inserting shifts later row definitions but not the children's Grid.Row
    ''' values, which is why MoveContentAtRow follows each insert.
    ''' </summary>
    Private Sub AddRow(Height As Double, Mode As GridUnitType, Optional Index As Integer = -1)
        Dim tRowDef As RowDefinition = New RowDefinition() With {.Height = New GridLength(Height, Mode)}
        If Index >= 0 Then
            Me.RowDefinitions.Insert(Index, tRowDef)
        Else
            Me.RowDefinitions.Add(tRowDef)
        End If

    End Sub

    ''' <summary>
    ''' Moves every child whose row is at or after RowIndex by one. Example: up at 4 moves rows 4
    ''' and 5 to 5 and 6 and leaves row 3; down at 5 moves 5 to 4, so callers remove the row's own
    ''' controls first.
    ''' </summary>
    Private Sub MoveContentAtRow(RowIndex As Integer, Optional DirectionUp As Boolean = True)
        For Each element As UIElement In Me.Children
            If Grid.GetRow(element) >= RowIndex Then
                If DirectionUp Then
                    Grid.SetRow(element, Grid.GetRow(element) + 1)
                Else
                    Grid.SetRow(element, Grid.GetRow(element) - 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Late-bound on Object, so it works for any control with these properties; a missing one fails
    ''' at run time.
    ''' </summary>
    Private Sub SetFont(c As Object, Familiy As String, Size As Double, Weight As FontWeight)
        c.FontFamily = New Windows.Media.FontFamily(Familiy)
        c.FontSize = Size
        c.FontWeight = Weight
    End Sub

    Private Sub FormatTextBox(ByRef tTextBox As TextBox)
        tTextBox.BorderThickness = New Thickness(0.5)
        tTextBox.BorderBrush = Brushes.Black
        tTextBox.VerticalContentAlignment = VerticalAlignment.Center
        tTextBox.TextWrapping = TextWrapping.Wrap
        ' Wrapping and Return allow multi-line text; with Auto row height the row grows to fit.
        tTextBox.AcceptsReturn = True

        tTextBox.Padding = New Thickness(3)
    End Sub

    ''' <summary>
    ''' The path is resolved against the control's DataContext, which callers set to the item or
    ''' group.
    ''' </summary>
    Private Function GetBinding(Path As String, Optional Mode As BindingMode = BindingMode.OneWay, Optional Trigger As UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged) As Binding
        Dim tBinding As Binding = New Binding(Path)
        tBinding.Mode = Mode
        tBinding.UpdateSourceTrigger = Trigger
        Return tBinding
    End Function

    ''' <summary>
    ''' Nr is always read-only. At group level 500 or below a field is editable with write right or
    ''' in a public catalog. Above 500 it is editable only in a private catalog, except Vorkommnisse
    ''' and Durchgefuehrt for users with write right whose PNR occurs in the catalog's responsibles
    ''' or the item's Verantwortung.
    ''' </summary>
    Private Function IsElemetReadOnly(FieldName As String, Item As Uwm.CatalogItem) As Boolean
        If FieldName.ToLower = "nr" Then Return True ' Field -Nr- is always read only.
        If m_SecPol.GroupLevel <= 500 Then
            ' User with lower group level cannot write or be public at the same time.    
            Return Not (m_SecPol.AllowWrite Or m_Public)
        Else
            'If a user with a secure level greater than 500 has Write right and the responsible which he added for the QUITT_DURCHGEFUEHTRT in t_mse_catalog is the current user
            'then all items will be available for him for writing
            If m_SecPol.GroupLevel > 500 AndAlso m_SecPol.AllowWrite AndAlso (FieldName = "Vorkommnisse" OrElse FieldName = "Durchgefuehrt") Then
                Dim document As XmlDocument = New XmlDocument()
                ' The catalog's INFO column is parsed as XML on each call for these two fields;
                ' LoadXml throws on text that is not well-formed.
                document.LoadXml(m_Catalog("INFO").ToString())
                Dim tSelectNode As XmlNode = document.SelectSingleNode("/Catalog/Responsibles")
                If tSelectNode IsNot Nothing AndAlso tSelectNode.InnerText <> String.Empty Then
                    ' A plain substring test on the responsibles text and on Verantwortung, not a
                    ' match per list entry.
                    If tSelectNode.InnerText.Contains(LROOESecurityProvider.CurrentUser.PNR) Then
                        Return False
                    End If
                End If
                If Item.Verantwortung.Contains(LROOESecurityProvider.CurrentUser.PNR) Then
                    Return False
                End If
            End If
            ' User with higher group level but not the super admin -is read only- if the catalog is public.
            Return Not m_Public
            ' OK. He can write in a private catalog. this all that matter.           
        End If
    End Function

    ''' <summary>
    ''' Example: public catalog, group level 700: AllowWrite() is True (button columns shown),
    ''' AllowWrite(True) is False (no transfer button); private catalog, level 300 with write right:
    ''' both True.
    ''' </summary>
    Private Function AllowWrite(Optional IgnorePublic As Boolean = False) As Boolean
        Return (m_SecPol.AllowWrite And (m_SecPol.GroupLevel <= 500)) Or (m_Public And (Not IgnorePublic))
    End Function

End Class
