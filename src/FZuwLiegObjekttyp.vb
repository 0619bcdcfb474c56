' Lets the user edit the comma-separated list of object types stored in one t_umw_items row. The
' constructor builds the grid columns, loads that row's list into m_dt with one checked row per
' entry, and fills the combo box with types to choose from. Adding from the combo box appends a
' checked row. Saving joins the checked rows back into one comma list, writes it with an UPDATE
' and reloads m_dt, so unchecked rows drop out. cmdSave.Enabled doubles as the unsaved-changes
' flag that cmdExit checks.
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL

Public Class FZuwLiegObjekttyp


    Private m_ds As TORTERIODataSource
    Private m_ItemAutoid As Integer
    ''' <summary>
    ''' Holds one row per listed object type. The grid is bound to it, and cmdSave reads it to build
    ''' the stored list.
    ''' </summary>
    Private m_dt As DataTable


    Sub New(ds As TORTERIODataSource, ItemAutoid As Integer)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        m_ItemAutoid = ItemAutoid
        ' Turned off so that only the two columns LoadStruktur adds appear, bound through their
        ' data property names chk and objekttyp.
        dgZuw.AutoGenerateColumns = False
        LoadStruktur()
        LoadDaten()
        LoadObjekttypen()
    End Sub

    Private Sub LoadObjekttypen()

        Try


            cbObjekttypen.DisplayMember = "objekttyp"
            cbObjekttypen.ValueMember = "objekttyp"
            cbObjekttypen.DataSource = FMLiegenschaftsLayer.GetObjekttypenDistinct(m_ds)

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), "Fehler beim Laden der Objekttypen " & ex.Message, ex)
        End Try

    End Sub
    Private Sub LoadStruktur()

        Try
            FMCommon.AddCheckboxColumnToDG(dgZuw, "colCHK", "", "chk", 25, DataGridViewAutoSizeColumnsMode.None, False, True, False)
            FMCommon.AddTextboxColumnToDG(dgZuw, "colObjekttyp", "Objekttyp", "objekttyp", 10, 120, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), " " & ex.Message, ex)
        End Try


    End Sub

    Private Sub LoadDaten()

        Try
            Dim SQL As String = ""

            ' The "'' as chk" column exists only so the cloned schema has a chk field. The queried
            ' row itself supplies nothing but its objekttyp text.
            SQL = "select autoid,objekttyp,'' as chk from t_umw_items where autoid=" & m_ItemAutoid

            Dim dt As DataTable = m_ds.RunQuery(SQL)
            ' Clone copies only the columns, not the rows. m_dt is then filled with one row per
            ' list entry instead of the single stored row.
            m_dt = dt.Clone()


            If dt.Rows.Count > 0 Then
                ' For example, "A,,B" splits into "A", "", "B". The empty piece is skipped below,
                ' so m_dt gets rows A and B, both checked.
                Dim spl() As String = dt.Rows(0)("objekttyp").ToString().Split(","c)
                For Each sp As String In spl
                    Dim dr As DataRow = m_dt.NewRow
                    dr("objekttyp") = sp
                    dr("chk") = True
                    If sp <> String.Empty Then
                        m_dt.Rows.Add(dr)
                    End If

                Next
            End If

            dgZuw.DataSource = m_dt


        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), " " & ex.Message, ex)
        End Try

    End Sub


    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Try
            If cmdSave.Enabled Then
                If MsgBox("Daten wurden noch nicht gespeichert" & vbNewLine & "Wollen Sie vor dem Schließen speichern?", vbQuestion + vbYesNo) = vbYes Then
                    cmdSave_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), "Fehler beim Schließen " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            Dim SQL As String = ""
            Dim StrObjekttypen As String = ""


            For Each dr As DataRow In m_dt.Rows
                ' A row whose chk is DBNull counts as unchecked and is left out of the list.
                If IsDBNull(dr("chk")) = False Then
                    If dr("chk") = True Then
                        StrObjekttypen &= dr("objekttyp").ToString & ","
                    End If
                End If
            Next

            ' With A and B checked, the loop builds "A,B," and TrimEnd stores "A,B". With none
            ' checked, an empty string is written. Single quotes are doubled so they stay inside
            ' the SQL literal.
            SQL = "update t_umw_items set objekttyp='" & StrObjekttypen.TrimEnd(","c).Replace("'", "''") & "' where autoid=" & m_ItemAutoid

            ' The statement is logged before it runs.
            FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Speichern Objekttypen", SQL)
            m_ds.ExcecuteNonQuery(SQL)
            m_dt.AcceptChanges()
            cmdSave.Enabled = False
            ' Rebuilds m_dt from the stored list, so rows the user unchecked vanish from the grid.
            LoadDaten()
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    Private Sub dgZuw_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgZuw.CellClick
        ' Any cell click marks the data as unsaved, even if no value changed.
        cmdSave.Enabled = True
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Try

            ' Only a non-empty selection is added. It becomes a new checked row that the next save
            ' includes.
            If cbObjekttypen.SelectedValue <> String.Empty Then
                Dim dr As DataRow = m_dt.NewRow()
                dr("chk") = True
                dr("objekttyp") = cbObjekttypen.SelectedValue
                m_dt.Rows.Add(dr)
                cmdSave.Enabled = True

            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FZuwLiegObjekttyp), "Fehler beim Hinzufügen eines Objekttypes " & ex.Message, ex)

        End Try
    End Sub
End Class
