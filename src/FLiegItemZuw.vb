Imports TORTERIO
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.XMLStructure

''' <summary>
''' Assigns sites and objects to one item of a register definition: the ticked rkv ids ("site" or "site-object")
''' make up the item's comma list t_umw_items.liegid. FZuwLieg shows the same list from the site's side.
''' </summary>
Public Class FLiegItemZuw

    Public Enum TableModes
        UmwItems
    End Enum

    Private m_ds As TORTERIODataSource
    ''' <summary>
    ''' The item being edited. Its Liegenschaft holds the comma list and is updated after a save, so
    ''' the caller sees the new value.
    ''' </summary>
    Private m_Item As CatalogItemRightsRef
    Private m_Mode As TableModes
    ''' <summary>
    ''' Table bound to the grid. Its rkv_id column is the set of known ids that cmdSave_Click uses
    ''' to keep foreign entries.
    ''' </summary>
    Private m_dt As DataTable

    ''' <summary>catalogItem is the item of another table mode; UmwItems works on item.</summary>
    Public Sub New(ByVal ds As TORTERIODataSource, ByVal item As CatalogItemRightsRef, ByVal catalogItem As Object, ByVal mode As TableModes)
        InitializeComponent()
        m_ds = ds
        m_Item = item
        m_Mode = mode
        ' Only the columns added in LoadStruktur appear, each bound through its DataPropertyName.
        dgZuw.AutoGenerateColumns = False
        lbItem.Text = item.Nr & " " & item.Paragraph & " - " & item.RelevanteVerpflichtung
        ' The columns must exist before LoadDaten sets the DataSource.
        LoadStruktur()
        LoadDaten()
    End Sub

    Private Sub LoadStruktur()
        Dim chk As New DataGridViewCheckBoxColumn()
        chk.Name = "colCHK"
        chk.DataPropertyName = "chk"
        chk.HeaderText = "Zuw."
        chk.Width = 25
        dgZuw.Columns.Add(chk)
        ' Each triple gives column name, header text and bound field.
        For Each c As String() In {New String() {"colRkvId", "Liegenschaft/Objekt", "rkv_id"}, New String() {"colStandort", "Standort", "standort"}}
            Dim col As New DataGridViewTextBoxColumn()
            col.Name = c(0)
            col.HeaderText = c(1)
            col.DataPropertyName = c(2)
            col.ReadOnly = True
            dgZuw.Columns.Add(col)
        Next
        dgZuw.Columns("colStandort").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    ''' <summary>Every site and every object, ticked where the item's list names it.</summary>
    Private Sub LoadDaten()
        Try
            ' Sites keep their liegid. Objects become "liegid-objid", for example site 12 with
            ' object 3 gives "12-3". Their location is "site, bez", with a null bez shown as
            ' empty. Rows are sorted by the rkv_id text.
            m_dt = m_ds.RunQuery("select 0 as chk, l.liegid as rkv_id, l.wirtschaftskoerper as standort from t_liegenschaft l " &
                                 "union all select 0, o.liegid + '-' + o.objid, l.wirtschaftskoerper + ', ' + coalesce(o.bez, '') " &
                                 "from t_objekt o join t_liegenschaft l on l.liegid = o.liegid order by 2")
            Dim liegs As List(Of String) = AssignedIds()
            For Each row As DataRow In m_dt.Rows
                ' chk comes from the query as 0 and is replaced by a Boolean. It matches only an
                ' exact, trimmed list entry.
                row("chk") = liegs.Contains(row("rkv_id").ToString())
            Next
            ' The ticks set from the stored list are not counted as user edits.
            m_dt.AcceptChanges()
            dgZuw.DataSource = m_dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(FLiegItemZuw), "Fehler beim Laden der Liegenschaften " & ex.Message, ex)
        End Try
    End Sub

    Private Function AssignedIds() As List(Of String)
        ' A null list gives an empty list. Blank entries such as those from ",," are dropped, and
        ' duplicates are kept.
        Return If(m_Item.Liegenschaft, "").Split(","c).Select(Function(x) x.Trim()).Where(Function(x) x <> "").ToList()
    End Function

    Private Sub dgZuw_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgZuw.CellContentClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso dgZuw.Columns(e.ColumnIndex).Name = "colCHK" Then
            ' Pushes the clicked checkbox value into the cell at once, so the save reads the
            ' current state.
            dgZuw.CommitEdit(DataGridViewDataErrorContexts.Commit)
            cmdSave.Enabled = True
        End If
    End Sub

    ''' <summary>Writes the ticked ids (ids of the old list that the table does not know are kept) and closes with OK.</summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            dgZuw.EndEdit()
            Dim known As New HashSet(Of String)(m_dt.Rows.Cast(Of DataRow).Select(Function(r) r("rkv_id").ToString()))
            ' Old ids that the table does not know are kept first, and the ticked ids follow. For
            ' example, the old list "12,99" with the table knowing 12 and 13, and only 13 ticked,
            ' gives "99,13".
            Dim liegs As List(Of String) = AssignedIds().Where(Function(x) Not known.Contains(x)).ToList()
            liegs.AddRange(dgZuw.Rows.Cast(Of DataGridViewRow).Where(Function(r) CBool(r.Cells("colCHK").Value)).Select(Function(r) r.Cells("colRkvId").Value.ToString()))
            Dim newliegid As String = String.Join(",", liegs)

            Dim sql As String = "update t_umw_items set liegid = @liegid where autoid = @autoid"
            ' The statement and its values are logged before the update runs.
            FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Speichern LiegItemZuw", sql & " (" & newliegid & ", " & m_Item.DbId & ")")
            m_ds.ExcecuteNonQuery(sql, {m_ds.GetNewParameter("@liegid", newliegid), m_ds.GetNewParameter("@autoid", m_Item.DbId)})
            ' The in-memory item changes only after the update succeeded.
            m_Item.Liegenschaft = newliegid
            m_dt.AcceptChanges()
            cmdSave.Enabled = False
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogHandler.ShowError(GetType(FLiegItemZuw), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>The object types of the item are edited in FZuwLiegObjekttyp.</summary>
    Private Sub cmdObjekttypen_Click(sender As Object, e As EventArgs) Handles cmdObjekttypen.Click
        Dim frm As New FZuwLiegObjekttyp(m_ds, m_Item.DbId)
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ShowDialog()
        ' Objekttyp is read again however the dialog closed; null becomes "".
        m_Item.Objekttyp = m_ds.GetValue("select coalesce(objekttyp, '') from t_umw_items where autoid = @autoid", {m_ds.GetNewParameter("@autoid", m_Item.DbId)}).ToString()
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ' Closes without setting OK, and unsaved ticks are discarded.
        Me.Close()
    End Sub
End Class
