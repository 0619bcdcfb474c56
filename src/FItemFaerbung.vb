' Displays a selected definition's groups and obligation items in one grid, and lets the user
' recolour items and assign them a keyword. The load handler fills the keyword column's choices
' and the definition combo, then builds the grid. LoadDgZuweisung reads the combo's selected
' value, so the combo must be filled first. A change of definition rebuilds the grid from the
' database. Colour double-clicks and keyword edits change grid cells only and enable the save
' button. Saving writes colour and keyword back for every item row.
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports Secure.Interface
Imports GarlaRen.BLL
Imports System.Windows.Forms

Public Class FItemFaerbung
    ''' <summary>
    ''' Data source that every query and the save updates go through.
    ''' </summary>
    Private m_ds As TORTERIO.XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' Flat table bound to the grid; each LoadDgZuweisung replaces it with a new instance.
    ''' </summary>
    Private m_dt As DataTable

    Public Sub New(ds As TORTERIODataSource)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        ' With auto-generation off, only designer columns appear, bound through their
        ' DataPropertyName; table columns that no designer column maps stay hidden.
        dgZuweisung.AutoGenerateColumns = False
    End Sub

    Private Sub FItemFaerbung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try


            Dim Sql As String = "select * from t_doc_schlagwort where unterscheidung='Rechtsregister' order by schlagwort"

            Dim Dt_Reg As DataTable = m_ds.RunQuery(Sql)
            ' Display and value are both the keyword text, so the cell holds the keyword itself,
            ' and that is what save writes to schlagwort.
            colSchlagwort.DataPropertyName = "schlagwort"
            colSchlagwort.DataSource = Dt_Reg
            colSchlagwort.DisplayMember = "schlagwort"
            colSchlagwort.ValueMember = "schlagwort"

            LoadCombos()
            LoadDgZuweisung()

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FItemFaerbung), "Fehler beim Laden " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the definition combo from t_umw_definitionen rows with berid 100 and a null status,
    ''' showing name and keeping autoid as the value.
    ''' </summary>
    Private Sub LoadCombos()
        Try


            Dim sql As String = "select * from t_umw_definitionen where berid = 100 and status is null"
            Dim dt_Def As DataTable = m_ds.RunQuery(sql)
            ' The combo is bound to a copy of the query result rather than to the result itself.
            Dim dt_DefReg As DataTable = dt_Def.Copy
            cmbFromDef.DisplayMember = "name"
            cmbFromDef.ValueMember = "autoid"
            cmbFromDef.DataSource = dt_DefReg


        Catch ex As Exception
            TORTERIO.LogHandler.LogError(GetType(FZuweisung), "Fehler beim Befüllen der Combos", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Flattens the three levels into one table in depth-first order. Example: one top group with
    ''' two subgroups of three items each yields O, U, I, I, I, U, I, I, I, which is nine rows in
    ''' that order.
    ''' </summary>
    Private Sub LoadDgZuweisung()

        Try


            ' The catalog filter is the autoid of the definition selected in cmbFromDef.
            Dim sql As String = "select * from t_umw_gruppen where berid=" & 110 & " and catalogid=" & cmbFromDef.SelectedValue &
                " and (status is null or status <> 'del') "

            ' Columns are added without a type, so each one is String. This is why the formatting
            ' handler converts argb with CInt.
            Dim dt_Gruppen As New DataTable
            dt_Gruppen.Columns.Add("autoid")
            dt_Gruppen.Columns.Add("unterscheidung")
            dt_Gruppen.Columns.Add("ogrp")
            dt_Gruppen.Columns.Add("ugrp")
            dt_Gruppen.Columns.Add("ogrpID")
            dt_Gruppen.Columns.Add("ugrpID")
            dt_Gruppen.Columns.Add("name")
            dt_Gruppen.Columns.Add("sortierung")
            dt_Gruppen.Columns.Add("nr")
            dt_Gruppen.Columns.Add("paragraph")
            dt_Gruppen.Columns.Add("relevanteVerpflichtung")
            dt_Gruppen.Columns.Add("verpflichtungwie")
            dt_Gruppen.Columns.Add("Verantwortungsbemerkung")
            dt_Gruppen.Columns.Add("Verantwortung")
            dt_Gruppen.Columns.Add("Bearbeiter")
            dt_Gruppen.Columns.Add("Termin")
            dt_Gruppen.Columns.Add("Erinnerung")
            dt_Gruppen.Columns.Add("itemcolor")
            dt_Gruppen.Columns.Add("argb")
            dt_Gruppen.Columns.Add("freigegeben")
            dt_Gruppen.Columns.Add("objekttyp")
            dt_Gruppen.Columns.Add("liegid")
            dt_Gruppen.Columns.Add("Schlagwort")

            Dim dt As DataTable = m_ds.RunQuery(sql)
            For Each dr As DataRow In dt.Rows
                'Ogr Einfügen
                Dim drNew As DataRow = dt_Gruppen.NewRow
                drNew("name") = dr("name")
                drNew("sortierung") = dr("sortierung")
                drNew("autoid") = dr("autoid")
                drNew("unterscheidung") = "O"
                drNew("ogrp") = dr("name")
                drNew("ogrpID") = dr("autoid")
                dt_Gruppen.Rows.Add(drNew)
                Dim sqlString As String =
                    "select * from t_umw_gruppen where berid=" & 120 & " and ogrpid=" & dr("autoid") & " and (status is null or status <> 'del') "
                Dim dt2 As DataTable = m_ds.RunQuery(sqlString)
                For Each dr2 As DataRow In dt2.Rows
                    drNew = dt_Gruppen.NewRow
                    drNew("name") = dr2("name")
                    drNew("sortierung") = dr2("sortierung")
                    drNew("autoid") = dr2("autoid")
                    drNew("unterscheidung") = "U"
                    drNew("ogrp") = dr("name")
                    drNew("ugrp") = dr2("name")
                    drNew("OgrpID") = dr("sortierung")
                    drNew("UgrpID") = dr2("sortierung")
                    dt_Gruppen.Rows.Add(drNew)

                    Dim sqlString2 As String =
                        "select t_umw_items.autoid,nr,paragraph,relevanteVerpflichtung,freigegeben,objekttyp,liegid,verpflichtungwie,Verantwortungsbemerkung,Verantwortung,Bearbeiter,Termin,ERinnerung,itemcolor,schlagwort" & vbCrLf
                    sqlString2 &= " from t_umw_items" & vbCrLf
                    sqlString2 &=
                        "where berid = " & 130 & " And catalogidref =" & dr("catalogid") & vbCrLf
                    sqlString2 &=
                        " And catalogoid=" & dr2("ogrpid") & " And cataloguid=" & dr2("autoid") &
                        " And (status Is null Or status <> 'del') "

                    Dim dt3 As DataTable = m_ds.RunQuery(sqlString2)
                    For Each dr3 As DataRow In dt3.Rows
                        drNew = dt_Gruppen.NewRow
                        drNew("autoid") = dr3("autoid")
                        drNew("unterscheidung") = "I"
                        drNew("nr") = dr3("nr")
                        drNew("paragraph") = dr3("paragraph")
                        drNew("relevanteVerpflichtung") = dr3("relevanteVerpflichtung")
                        drNew("verpflichtungwie") = dr3("verpflichtungwie")
                        drNew("Verantwortungsbemerkung") = dr3("Verantwortungsbemerkung")
                        drNew("Verantwortung") = dr3("Verantwortung")
                        drNew("Bearbeiter") = dr3("Bearbeiter")
                        drNew("Termin") = dr3("Termin")
                        drNew("Erinnerung") = dr3("Erinnerung")
                        ' The stored colour integer goes into argb, which the handlers read
                        ' through the colARGB cell. The itemcolor column of this table stays
                        ' empty.
                        drNew("argb") = dr3("itemcolor")

                        drNew("ogrp") = dr("name")
                        drNew("ugrp") = dr2("name")
                        drNew("OgrpID") = dr("sortierung")
                        drNew("UgrpID") = dr2("sortierung")
                        drNew("freigegeben") = dr3("freigegeben")
                        drNew("objekttyp") = dr3("objekttyp")
                        drNew("liegid") = dr3("liegid")
                        drNew("schlagwort") = dr3("schlagwort")
                        dt_Gruppen.Rows.Add(drNew)
                    Next
                Next
            Next

            m_dt = dt_Gruppen
            dgZuweisung.DataSource = m_dt
        Catch ex As Exception
            TORTERIO.LogHandler.LogError(GetType(FZuweisung), "Fehler beim Laden der Tabelle", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the colour cell from the ARGB integer, only for item rows whose value is not null.
    ''' Example: -65536 gives opaque red. Group rows keep the default background.
    ''' </summary>
    Private Sub dgZuweisung_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) _
        Handles dgZuweisung.CellFormatting
        Try
            If dgZuweisung.Columns(e.ColumnIndex).Name = "colColorName" Then
                If dgZuweisung.Rows(e.RowIndex).Cells("colUnterscheidung").Value = "I" _
                    AndAlso Not IsDBNull(dgZuweisung.Rows(e.RowIndex).Cells("colARGB").Value) Then
                    Dim c As Color = Color.FromArgb(CInt(dgZuweisung.Rows(e.RowIndex).Cells("colARGB").Value))
                    dgZuweisung.Rows(e.RowIndex).Cells("colColorName").Style.BackColor = c
                Else
                End If
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.LogError(GetType(FZuweisung), "Fehler beim Formatieren der Tabelle", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Any data cell of the colour column opens the dialog, including group rows. The value lands
    ''' in colARGB there too, but only item rows are painted and saved.
    ''' </summary>
    Private Sub dgZuweisung_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles dgZuweisung.CellMouseDoubleClick
        Try
            If (e.RowIndex >= 0) AndAlso (e.ColumnIndex >= 0) Then
                If dgZuweisung.Columns(e.ColumnIndex).Name = "colColorName" Then
                    Dim dlg As New ColorDialog
                    If dlg.ShowDialog() = DialogResult.OK Then
                        ' ToArgb returns a signed integer that includes alpha. For example, pure
                        ' blue becomes -16776961, which the formatting handler turns back into the
                        ' same colour.
                        dgZuweisung.Rows(e.RowIndex).Cells("colARGB").Value = dlg.Color.ToArgb
                        cmdSpeichern.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FItemFaerbung), "Fehler " & ex.Message, ex)
        End Try

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Issues one update per item row in grid order. Group rows are skipped.
    ''' </summary>
    Private Sub cmdSpeichern_Click(sender As Object, e As EventArgs) Handles cmdSpeichern.Click
        Try

            For Each dr As DataGridViewRow In dgZuweisung.Rows
                If dr.Cells("colUnterscheidung").Value = "I" Then
                    ' One update per obligation row, keyed on autoid. Colour and keyword are always written
                    ' together, so the keyword is rewritten even when only the colour changed.
                    Dim insertUpateManager As New InsertUpateManager(m_ds, "T_UMW_ITEMS")
                    insertUpateManager.AddDataParameter("itemcolor", dr.Cells("colARGB").Value)
                    insertUpateManager.AddDataParameter("schlagwort", dr.Cells("colschlagwort").Value)

                    insertUpateManager.AddWhereParameter("autoid", dr.Cells("colAutoid").Value)
                    insertUpateManager.PerformUpdate()
                End If
            Next
            ' Reached only if every update succeeded. An exception part-way leaves the button
            ' enabled, with earlier rows already written.
            cmdSpeichern.Enabled = False
            MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FItemFaerbung), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmbFromDef_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbFromDef.SelectedIndexChanged
        ' Rebuilds the grid, so unsaved colour and keyword edits from the previous definition are
        ' discarded.
        LoadDgZuweisung()
    End Sub

    Private Sub dgZuweisung_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) _
        Handles dgZuweisung.DataError
        ' Suppresses the grid's default error dialog, for example when a stored keyword is not
        ' among the combo column's choices.
        e.Cancel = True
    End Sub

    Private Sub dgZuweisung_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) _
        Handles dgZuweisung.CellValueChanged
        ' Only keyword edits enable saving here; colour edits enable it in the double-click
        ' handler.
        If (e.RowIndex >= 0) AndAlso (e.ColumnIndex >= 0) Then
            If dgZuweisung.Columns(e.ColumnIndex).Name = "colSchlagwort" Then
                cmdSpeichern.Enabled = True
            End If
        End If

    End Sub

    Private Sub dgZuweisung_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles _
        dgZuweisung.CellContentClick
        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim ColName As String = dgZuweisung.Columns(e.ColumnIndex).Name
                Select Case ColName
                    Case colDelete.Name
                        Dim dr As DataGridViewRow = dgZuweisung.Rows(e.RowIndex)
                        ' Clearing the keyword raises CellValueChanged, which enables save. Saving
                        ' then writes an empty string to schlagwort.
                        dr.Cells("colSchlagwort").Value = ""

                End Select
            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FItemFaerbung), "Fehler beim CellContentclick " & vbCrLf & ex.Message, ex)
        End Try
    End Sub

End Class
