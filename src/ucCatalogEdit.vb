' Hosts a WPF catalog editor (a header with a logo, a footer text and a grid of groups and items)
' inside a WinForms control, and writes edits back through FMUmweltLayer. The constructor loads
' the catalog row, gets the security policy from its IDT value, builds the header and the
' CatalogGrid, and wires grid and footer change events so that they enable the save button. Saving
' checks every changed item before writing anything, then writes the items, the groups and the
' catalog's own fields. Closing offers to save and raises Closed only once the save button is
' disabled again or the user declines.
Imports System.ComponentModel
Imports TORTERIO
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.Wpf.Common
Imports TORTERIO.XMLStructure

Public Class ucCatalogEdit
    Private m_ds As TORTERIODataSource
    Private m_SecPol As DRARALIOSecurityPolicy
    Private m_CatalogId As Integer
    Private m_Public As Boolean
    Private m_CatalogGrid As CatalogGrid
    Private m_DomCatalog As Uwm.Catalog
    Private m_RkvID As String
    ''' <summary>
    ''' Set to True only after a successful save and never reset, so it records that something was
    ''' saved, not that edits are pending.
    ''' </summary>
    Private m_Dirty As Boolean = False

    Public Event Closed(ByVal sender As Object, ByVal e As EventArgs)

    Public ReadOnly Property Dirty As Boolean
        Get
            Return m_Dirty
        End Get
    End Property

    Public Sub New(ByVal ds As TORTERIODataSource, ByVal CatalogId As Integer, ByVal [Public] As Boolean)
        InitializeComponent()
        m_ds = ds
        m_CatalogId = CatalogId
        m_Public = [Public]

        Dim liegBez As String
        Dim rowCatalog As DataRow = FMUmweltLayer.SelectCatalog(CatalogId, ds)
        m_RkvID = rowCatalog("IDT").ToString
        ' The policy is keyed by the same IDT value that m_RkvID keeps for the document key.
        m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("Umweltmanagement", rowCatalog("IDT").ToString)
        liegBez = FMLiegenschaftsLayer.GetLiegDaten(m_ds, rowCatalog("IDT"), True, True)

        Dim grid As New ucCatalogHeader
        grid.Width = Double.NaN
        grid.Height = Double.NaN
        LoadImages(grid)
        grid.txtHeaderLine1.Text = UwmMain.p_KatalogUeberschrift
        grid.txtHeaderLine2.Text = liegBez
        ' VB's And binds tighter than Or, so this reads (AllowWrite And GroupLevel <= 500) Or
        ' m_Public. With AllowWrite True, GroupLevel 600 and a private catalog, the result is
        ' Collapsed; a public catalog always shows the links. The same condition sets footer write
        ' access and document edit rights.
        grid.lnkNewOG.Visibility = IIf(m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500 Or m_Public, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        grid.lnkDoc.Visibility = grid.lnkNewOG.Visibility

        ' Holds the catalog fields that the footer box edits; every save writes all of them back
        ' through UpdateCatalog.
        m_DomCatalog = New Uwm.Catalog(CInt(rowCatalog("IDN")), rowCatalog("Name"), CBool(rowCatalog("Public")), rowCatalog("Description"), rowCatalog("Administrators").ToString(), rowCatalog("Responsibles").ToString(), rowCatalog("Footer").ToString)
        grid.txtFooter.DataContext = m_DomCatalog
        grid.txtFooter.IsReadOnly = Not (m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500 Or m_Public)
        AddHandler m_DomCatalog.PropertyChanged, AddressOf OnFooterChanged
        ' The expander starts open only when the footer box already shows text at this point.
        grid.expFooter.IsExpanded = grid.txtFooter.Text <> String.Empty

        grid.txtHeaderLine1.HorizontalAlignment = Windows.HorizontalAlignment.Center
        grid.txtHeaderLine2.HorizontalAlignment = Windows.HorizontalAlignment.Center
        m_CatalogGrid = New CatalogGrid(m_SecPol, m_Public)
        m_CatalogGrid.Fill(CatalogId, ds)
        m_CatalogGrid.Width = 2000 'bei Breite NaN wird displayWidth nicht auf maximal sondern auf AverageWidth gesetzt 
        grid.srvGrid.Content = m_CatalogGrid
        AddHandler m_CatalogGrid.NewItem, AddressOf OnNewItemClicked
        ' Both this event and the footer's PropertyChanged only enable saving; only a successful
        ' save disables it again.
        AddHandler m_CatalogGrid.DirtyStateChanged, AddressOf OnDirtyChanged

        AddHandler grid.hylNewOG.Click, AddressOf OnNewOGClicked
        AddHandler grid.hylDoc.Click, AddressOf OnShowDocuments
        Host.Child = grid
        grid.tbGueltigBis.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub OnNewOGClicked(sender As Object, e As Windows.RoutedEventArgs)
        Dim edit As New FInput
        edit.Text = "Gruppe anlegen..."
        edit.Caption = "Name:"
        edit.Value = "Neue Gruppe 1"

        If edit.ShowDialog = DialogResult.OK Then
            ' A name of only spaces counts as empty; the dialog is not reopened, so the user must
            ' click the link again.
            If edit.Value.Trim = String.Empty Then
                MsgBox("Name der Gruppe darf nicht leer sein!", MsgBoxStyle.Exclamation, "Gruppe anlegen...")
            Else
                FMUmweltLayer.InsertCatalogOGroup(m_CatalogId, edit.Value, m_ds)
                m_CatalogGrid.Refresh()
            End If
        End If
    End Sub

    Private Sub OnShowDocuments(sender As Object, e As Windows.RoutedEventArgs)
        ' The document key joins IDT and catalog id, for example IDT "R12" and catalog 7 give
        ' "R12-C7"; edit rights use the same condition as the header links.
        Dim frm As New Bll.DRARALIO.FDoc(m_ds, UwmMain.PManager, 801, 10, m_RkvID & "-C" & m_CatalogId, m_SecPol.AllowWrite And m_SecPol.GroupLevel <= 500 Or m_Public)

        frm.DocServerPath = DocServerLib.DocServer.SettingDocServerPath
        frm.DocServerTimeOut = DocServerLib.DocServer.SettingDocServerTimeOut
        frm.DocServerVerifyPath = DocServerLib.DocServer.SettingDocServerVerifyPath
        frm.DocServerUse = DocServerLib.DocServer.SettingUseDocServer
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
        End If
    End Sub

    Private Sub OnNewItemClicked(sender As Object, e As NewItemEventArgs)
        ' The number comes from the data layer for this catalog and group, and the new row gets
        ' placeholder text with all other fields empty.
        Dim i As Integer = FMUmweltLayer.GetNextItemNumber(e.CatalogId, e.CatalogGroupId, m_ds)
        FMUmweltLayer.InsertItem(e.CatalogId, e.CatalogGroupId, New CatalogItem(i, "", "Neuer Eintrag", "", "", "", "", "", "", "", "", "", ""), m_ds)
    End Sub

    Private Sub OnDirtyChanged(sender As Object, e As EventArgs)
        cmdSave.Enabled = True
    End Sub

    Private Sub OnFooterChanged(sender As Object, e As PropertyChangedEventArgs)
        cmdSave.Enabled = True
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' If the save stops on a validation message or an error, the save button stays enabled
        ' and the control stays open.
        If cmdSave.Enabled AndAlso MsgBox("Wollen Sie die Änderungen speichern?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Speichern...") = MsgBoxResult.Yes Then
            cmdSave.PerformClick()
            If cmdSave.Enabled Then Exit Sub
        End If
        ' Reached when nothing was pending, when the user answered No (unsaved edits are dropped),
        ' or when the save cleared the button.
        RaiseEvent Closed(Me, EventArgs.Empty)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim item As CatalogItem
        Dim grp As CatalogGroup
        Try
            ' Every changed item is checked before any write, so a single bad item stops the whole
            ' save, including groups and catalog fields.
            If m_CatalogGrid.ChangedItems IsNot Nothing AndAlso m_CatalogGrid.ChangedItems.Count > 0 Then
                For Each item In m_CatalogGrid.ChangedItems
                    If Not FMUmweltLayer.DatuemerPruefen(item.Erinnerung, item.Termin) Then
                        MsgBox("Termin und Erinnerung müssen entweder beide gesetzt oder beide leer sein!", MsgBoxStyle.Exclamation, "Speichern")
                        Exit Sub
                    End If

                    ' A reminder after the due date is rejected; for a due date on the 10th, a
                    ' reminder on the 12th fails, while a reminder on the same day passes.
                    If item.Termin IsNot Nothing AndAlso item.Erinnerung IsNot Nothing AndAlso item.Erinnerung > item.Termin Then
                        MsgBox("Erinnerung darf nicht nach dem Termin liegen", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                Next

                For Each item In m_CatalogGrid.ChangedItems
                    FMUmweltLayer.UpdateItem(item, m_ds)
                Next
                ' Clearing the list after writing keeps a later save from writing these items
                ' again.
                m_CatalogGrid.ChangedItems.Clear()
                m_CatalogGrid.FillStaticViews()   'damit die Verdopplung der Bereiche anders als hier nicht bei Privaten Katalogen wieder vorkommt; nach den lokalen Änderungen vom Systemstand ausgehen...
            End If

            If m_CatalogGrid.ChangedGroups.Count > 0 Then
                For Each grp In m_CatalogGrid.ChangedGroups
                    FMUmweltLayer.UpdateCatalogGroup(grp, m_ds)
                Next
                m_CatalogGrid.ChangedGroups.Clear()
            End If
            ' Written on every save, even when only items or groups changed.
            FMUmweltLayer.UpdateCatalog(m_DomCatalog.Id, m_DomCatalog.Name, m_DomCatalog.Description, m_DomCatalog.Public, m_DomCatalog.Responsibles, m_DomCatalog.Administrators, m_DomCatalog.Footer, m_ds)
            m_Dirty = True
            cmdSave.Enabled = False
            MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information, "Speichern...")
        Catch ex As Exception
            MsgBox("Fehler beim Speichern. " & ex.Message, MsgBoxStyle.Critical)
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes every item in ItemsDomain, but only when no changed items are pending. Items that
    ''' fail the date check are skipped without a message, and the success message appears even if
    ''' nothing was written.
    ''' </summary>
    Private Sub cmdSaveAll_Click(sender As Object, e As EventArgs) Handles cmdSaveAll.Click
        Try
            If (m_CatalogGrid.ItemsDomain IsNot Nothing) AndAlso (m_CatalogGrid.ItemsDomain.Count > 0) Then
                If (m_CatalogGrid.ChangedItems Is Nothing) OrElse (m_CatalogGrid.ChangedItems.Count <= 0) Then
                    For Each item As CatalogItem In m_CatalogGrid.ItemsDomain.Values
                        If FMUmweltLayer.DatuemerPruefen(item.Erinnerung, item.Termin) Then
                            FMUmweltLayer.UpdateItem(item, m_ds)
                        End If
                    Next
                End If
            End If
            MsgBox("Speichern der Daten war erfolgreich!", MsgBoxStyle.Information, "Speichern...")
        Catch ex As Exception
            MsgBox("Fehler beim Speichern. " & ex.Message, MsgBoxStyle.Critical)
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub OnPrintClicked(sender As Object, e As EventArgs)
        Dim dlg = New System.Windows.Controls.PrintDialog()

        ' PrintDialog.ShowDialog returns a nullable Boolean; Nothing counts as False here.
        If dlg.ShowDialog() Then
            dlg.PrintVisual(Host.Child, "Test")
        End If
    End Sub

    ''' <summary>
    ''' Only the right header image is set. The file name is lowercased and must match "logoright"
    ''' plus a three-character extension, so "LogoRight.PNG" matches and "logoright.jpeg" does not.
    ''' If several files match, the last one found wins. A missing folder leaves the image unset.
    ''' </summary>
    Private Sub LoadImages(tGridContainer As ucCatalogHeader)
        Dim dir As String = System.IO.Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "HeaderImages")

        If IO.Directory.Exists(dir) Then
            Dim images() As String = System.IO.Directory.GetFiles(dir, "logo*.*")
            For Each image As String In images
                Dim filename As String = System.IO.Path.GetFileName(image)

                If filename.ToLower Like "logoright.???" Then
                    Using img As Drawing.Image = Drawing.Image.FromFile(image)
                        tGridContainer.imgRight.Source = ImageUtil.FromImage(img)
                    End Using
                End If
            Next
        End If
    End Sub
End Class
