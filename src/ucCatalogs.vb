Imports System.Data.Common
Imports TORTERIO.XMLStructure

''' <summary>
''' Lists the catalogs (berid 2) and registers (berid 200) of one site, or, in definitions mode,
''' the register definitions (berid 100). The edit link opens the row's editor in the parent's
''' panel; the buttons and links open the dialogs that create, copy and prepare registers.
''' </summary>
Public Class ucCatalogs
    Private m_ds As TORTERIODataSource
    Private m_RkvID As String
    Private m_RegisterDefMode As Boolean
    Private m_SecPol As DRARALIOSecurityPolicy
    Private m_uid As Integer
    Private m_Dirty As Boolean = False

    Public Event Close(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' True once something was saved or created from this view, so the caller reloads its list.
    ''' </summary>
    Public ReadOnly Property Dirty As Boolean
        Get
            Return m_Dirty
        End Get
    End Property

    Public Sub New(ByVal ds As TORTERIODataSource, ByVal rkvId As String, ByVal registerDefMode As Boolean, ByVal standort As String)
        InitializeComponent()
        m_ds = ds
        m_RkvID = rkvId
        m_RegisterDefMode = registerDefMode
        m_uid = DRARALIOSecurityProvider.CurrentUser.ID

        If registerDefMode Then
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicy("UmweltmanagementRechtsregister")
            lblTitle.Text = RegisterText() & "definitionen"
            lblStandort.Visible = False
            colArt.Visible = False
        Else
            m_SecPol = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("UmweltmanagementRechtsregister", rkvId)
            lblTitle.Text = "Kataloge und " & RegisterText()
            lblStandort.Text = standort
        End If
        ' Site mode creates registers and copies catalogs; definitions mode adds groups, copies
        ' definitions and prepares their items.
        cmdNewRegister.Visible = Not registerDefMode
        cmdNewRegisterVergleich.Visible = Not registerDefMode
        cmdFaerbung.Visible = registerDefMode
        cmdZuweisung.Visible = registerDefMode
        colGruppe.Visible = registerDefMode AndAlso m_SecPol.AllowWrite
        cmdNewRegister.Enabled = m_SecPol.AllowWrite
        cmdNewRegisterVergleich.Enabled = m_SecPol.AllowWrite
        cmdCopy.Enabled = m_SecPol.AllowWrite
        cmdFaerbung.Enabled = m_SecPol.AllowWrite
        cmdZuweisung.Enabled = m_SecPol.AllowWrite

        LoadData()
    End Sub

    Private Shared Function RegisterText() As String
        Return If(String.IsNullOrEmpty(UwmMain.p_Rechtsregister), "Rechtsregister", UwmMain.p_Rechtsregister)
    End Function

    Private Sub LoadData()
        Try
            Dim sql As String
            Dim params As New List(Of DbParameter)
            If m_RegisterDefMode Then
                sql = "select autoid, berid, name, beschreibung, catalogidref, oeffentlich, jahr," & vbNewLine
                sql &= " 'Bearbeiten' as bearbeiten, 'Fußnote' as fussnote, 'Gruppe hinzufügen' as gruppe" & vbNewLine
                sql &= " from t_umw_definitionen where berid = 100 and (status is null or status <> 'del') order by name"
            Else
                sql = "select autoid, berid, name, beschreibung, catalogidref, oeffentlich, jahr, 'Bearbeiten' as bearbeiten," & vbNewLine
                sql &= " case when berid = 2 then 'Katalog' else @register end as art," & vbNewLine
                sql &= " case when berid = 2 then null else 'Fußnote' end as fussnote" & vbNewLine
                sql &= " from t_umw_definitionen where liegid = @liegid and berid in (2, 200) and (status is null or status <> 'del')" & vbNewLine
                sql &= " order by berid, name"
                params.Add(m_ds.GetNewParameter("@register", RegisterText()))
                params.Add(m_ds.GetNewParameter("@liegid", m_RkvID))
            End If
            dgRegister.DataSource = m_ds.RunQuery(sql, params.ToArray)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler beim Laden der Liste " & ex.Message, ex)
        End Try
    End Sub

    Public Sub dgRegister_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgRegister.CellContentClick
        ' Header clicks carry a negative index.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim row As DataRow = CType(dgRegister.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
        Try
            If e.ColumnIndex = colEdit.Index Then
                ShowEditor(CreateEditor(row))
            ElseIf e.ColumnIndex = colFussnote.Index AndAlso CInt(row("berid")) <> 2 Then
                ' A site's register shows its definition's footnote read-only; a definition's
                ' footnote is edited.
                If m_RegisterDefMode Then
                    ShowDialogAndReload(New FFussnote(m_ds, CInt(row("autoid")), False))
                Else
                    ShowDialogAndReload(New FFussnote(m_ds, CInt(row("catalogidref")), True))
                End If
            ElseIf e.ColumnIndex = colGruppe.Index AndAlso m_RegisterDefMode Then
                ShowDialogAndReload(New FAddGruppen(m_ds, CInt(row("autoid")), 0, 0), DialogResult.OK)
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler beim Öffnen " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the editor of a row: a catalog in the catalog editor, a site's register or a
    ''' definition in the register editor. Each editor is created in a method of its own, apart
    ''' from the callers, because the editors need WPF; where it is missing, the call fails and
    ''' the caller reports it.
    ''' </summary>
    Private Function CreateEditor(ByVal row As DataRow) As Control
        If CInt(row("berid")) = 2 Then Return CreateCatalogEditor(row)
        Return CreateRegisterEditor(row)
    End Function

    Private Function CreateCatalogEditor(ByVal row As DataRow) As Control
        Dim uc As New ucCatalogEdit(m_ds, CInt(row("autoid")), row("oeffentlich").ToString = "1")
        AddHandler uc.Closed, AddressOf EditorClosed
        Return uc
    End Function

    Private Function CreateRegisterEditor(ByVal row As DataRow) As Control
        Dim uc As ucCatalogRightsEdit
        If CInt(row("berid")) = 200 Then
            ' The year is the register's own, else the suffix of its name "<definition> - <year>".
            Dim jahr As String = row("jahr").ToString
            Dim name As String = row("name").ToString
            If jahr = String.Empty AndAlso name.Contains(" - ") Then jahr = name.Substring(name.LastIndexOf(" - ") + 3)
            uc = New ucCatalogRightsEdit(m_ds, CInt(row("catalogidref")), row("autoid").ToString, True, jahr, Nothing)
        Else
            uc = New ucCatalogRightsEdit(m_ds, CInt(row("autoid")), "0", False, "", Nothing)
        End If
        AddHandler uc.Closed, AddressOf EditorClosed
        Return uc
    End Function

    ''' <summary>
    ''' Puts the editor in place of this list, in the panel that holds the list.
    ''' </summary>
    Private Sub ShowEditor(ByVal editor As Control)
        Me.Parent.Controls.Add(editor)
        editor.Dock = DockStyle.Fill
        editor.BringToFront()
        Me.Visible = False
    End Sub

    Private Sub EditorClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim editor As Control = CType(sender, Control)
        ' Both editors have Dirty; it is read late-bound so that no WPF type is named here.
        If sender.Dirty Then m_Dirty = True
        If editor.Parent IsNot Nothing Then editor.Parent.Controls.Remove(editor)
        Me.Visible = True
        LoadData()
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' Shows a dialog and reloads the list after it. The dialog's result tells whether it changed
    ''' data; changedResult None means it gives no such sign.
    ''' </summary>
    Private Sub ShowDialogAndReload(ByVal frm As Form, Optional ByVal changedResult As DialogResult = DialogResult.None)
        frm.StartPosition = FormStartPosition.CenterParent
        Dim result As DialogResult = frm.ShowDialog(Me)
        If changedResult <> DialogResult.None AndAlso result = changedResult Then m_Dirty = True
        frm.Dispose()
        LoadData()
    End Sub

    Private Function SelectedRow() As DataRow
        If dgRegister.CurrentRow Is Nothing Then Return Nothing
        Return CType(dgRegister.CurrentRow.DataBoundItem, DataRowView).Row
    End Function

    Private Sub cmdNewRegister_Click(sender As Object, e As EventArgs) Handles cmdNewRegister.Click
        Try
            ' The dialog closes with Yes after saving and after cancelling alike.
            ShowDialogAndReload(New FNewRegisterInstance(m_ds, m_RkvID), DialogResult.Yes)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler beim Anlegen " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdNewRegisterVergleich_Click(sender As Object, e As EventArgs) Handles cmdNewRegisterVergleich.Click
        Try
            ' A selected register of the site is offered as the comparison register.
            Dim row As DataRow = SelectedRow()
            Dim compareId As Integer = 0
            Dim defId As Integer = 0
            If row IsNot Nothing AndAlso CInt(row("berid")) = 200 Then
                compareId = CInt(row("autoid"))
                defId = CInt(row("catalogidref"))
            End If
            ShowDialogAndReload(New FneueRechtsregisterZuweisung100(m_ds, m_RkvID, compareId, defId, m_SecPol), DialogResult.Yes)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler beim Anlegen " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdCopy_Click(sender As Object, e As EventArgs) Handles cmdCopy.Click
        Try
            ' Definitions mode copies a definition; site mode copies one of the site's catalogs.
            If m_RegisterDefMode Then
                ShowDialogAndReload(New FRechtsregisterCopy(m_ds, m_uid), DialogResult.OK)
            Else
                ShowDialogAndReload(New FRechtsregisterCopy(m_ds, m_uid, True, m_RkvID), DialogResult.OK)
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler beim Kopieren " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdFaerbung_Click(sender As Object, e As EventArgs) Handles cmdFaerbung.Click
        Try
            ShowDialogAndReload(New FItemFaerbung(m_ds))
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdZuweisung_Click(sender As Object, e As EventArgs) Handles cmdZuweisung.Click
        Try
            ShowDialogAndReload(New FZuweisung(m_ds))
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(ucCatalogs), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        CloseControl()
    End Sub

    Private Sub ucCatalogs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caller adds this view behind the controls already in its panel.
        Me.BringToFront()
    End Sub

    Public Sub CloseControl()
        RaiseEvent Close(Me, EventArgs.Empty)
    End Sub

End Class
