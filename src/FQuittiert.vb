' Shows each person named for one or more t_umw_items records and whether that person has
' acknowledged them, and lets the current user acknowledge those records. The constructor captures
' the user ID, builds the grid columns and then fills them through LoadDaten. The acknowledge
' button inserts rows into t_umw_items_quittiert, closes a record once its acknowledgement count
' matches its person count, and then reloads the grid. The dialog result stays Cancel until the
' user confirms acknowledging, and the close button passes it to the caller.
Imports TORTERIO.BLL

Public Class FQuittiert
    Private m_ds As TORTERIO.XMLStructure.TORTERIODataSource
    Private m_AutoID_Items As Generic.List(Of Integer)
    Private m_uid As Integer
    ''' <summary>
    ''' Chooses the column that holds the semicolon-separated person numbers: bearbeiter when True,
    ''' verantwortung otherwise.
    ''' </summary>
    Private m_Rechtsreg As Boolean
    ''' <summary>
    ''' Returned by cmdClose_Click and switched to OK only after the user answers Yes in
    ''' cmdQuittieren_Click.
    ''' </summary>
    Private m_Result As DialogResult = Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' When True, a user who already acknowledged a record gets a message box; otherwise that case
    ''' is only written to history.
    ''' </summary>
    Private m_SingleQuit As Boolean
    Public Sub New(ByVal ds As TORTERIO.XMLStructure.TORTERIODataSource, ByVal AutoidItems As Generic.List(Of Integer), ByVal Rechtsregister As Boolean, ByVal singleQuit As Boolean)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        m_ds = ds
        m_AutoID_Items = AutoidItems
        ' The user ID is read once here and reused for the pnr lookup and as the creator in
        ' inserts and history entries.
        m_uid = DRARALIOSecurityProvider.CurrentUser.ID
        m_Rechtsreg = Rechtsregister
        m_SingleQuit = singleQuit


        ' With automatic generation off, the grid shows only the columns added by LoadDgStruktur,
        ' so the structure must be built before LoadDaten binds its table.
        With Me.dgQuittiert
            .AutoGenerateColumns = False
            .ReadOnly = True
        End With
        LoadDgStruktur()
        LoadDaten()
        

    End Sub
    Public Sub New(ByVal ds As TORTERIO.XMLStructure.TORTERIODataSource, ByVal AutoidItems As Integer, ByVal Rechtsregister As Boolean)
        ' Wraps the single ID in a one-element list and always turns on the single-record message.
        Me.New(ds, New Generic.List(Of Integer)(New Integer() {AutoidItems}), Rechtsregister, True)


    End Sub
    Private Sub LoadDgStruktur()

        Try
            ' The name column binds to "ident", which LoadDaten fills with display names, and
            ' fills the remaining grid width.
            AddTextboxColumnToDG(Me.dgQuittiert, "colName", "Name", "ident", 10, 140, DataGridViewAutoSizeColumnsMode.Fill, True)
            ' Acknowledgement is shown as "Ja"/"Nein" text, not a checkbox.
            Dim checkColumn As New DataGridViewTextBoxColumn()
            checkColumn.Name = "colCheck"
            checkColumn.DataPropertyName = "checkTxt"
            checkColumn.HeaderText = "ist quittiert"
            checkColumn.ToolTipText = ""
            checkColumn.ReadOnly = True
            Me.dgQuittiert.Columns.Add(checkColumn)


        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FQuittiert), "Fehler beim Laden der Struktur" & vbNewLine & ex.Message, ex)
        End Try

    End Sub
    Private Sub LoadDaten()
        Try
            ' Builds the IN list, e.g. IDs 4 and 7 give "4,7".
            Dim itemsIDs As String = String.Join(",", m_AutoID_Items.ToArray)
            Dim Sql As String = ""
            If m_Rechtsreg Then 'Item aus dem Rechtsregister
                Sql = "select autoid,bearbeiter from t_umw_items where autoid in (" & itemsIDs & ")"
            Else
                Sql = "select autoid,verantwortung as bearbeiter from t_umw_items where autoid in (" & itemsIDs & ")"
            End If


            Dim dtPerson As DataTable = m_ds.RunQuery(Sql)
            ' When no records match, the grid's DataSource is left as it was.
            If dtPerson.Rows.Count > 0 Then
                'Alle Bearbeiter aller Items sammeln
                Dim persons As Generic.Dictionary(Of String, Boolean?) = New Generic.Dictionary(Of String, Boolean?)
                Dim dtGrid As DataTable = New DataTable()
                dtGrid.Columns.Add("ident")
                dtGrid.Columns.Add("Check").DefaultValue = False
                dtGrid.Columns.Add("CheckTxt").DefaultValue = "Nein"

                For Each rDP As Object In dtPerson.Rows
                    ' Empty entries are dropped, so "P1;;P2;" yields two persons.
                    Dim aryPerson As String() = rDP("bearbeiter").ToString.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    For A As Integer = 0 To aryPerson.Count - 1
                        Dim p As String = aryPerson(A)
                        If Not persons.ContainsKey(p) Then
                            persons.Add(p, Nothing)
                        End If
                        ' Once a person is False, later records are not queried, so one missing
                        ' acknowledgement yields "Nein". Example: P1 listed on records 4 and 7 but
                        ' acknowledged only for 4 becomes True after 4 and False after 7; if P1
                        ' had not acknowledged 4, record 7 is never queried.
                        If persons(p) Is Nothing OrElse persons(p) = True Then
                            ' Single quotes in the person number are doubled so the value stays
                            ' inside the SQL string literal.
                            Sql = "select pnr from t_umw_items_quittiert where itemautoid = " & rDP("autoid") & " and pnr='" & p.Replace("'", "''") & "'"
                            Dim dtQ As DataTable = m_ds.RunQuery(Sql)
                            If dtQ.Rows.Count > 0 Then
                                persons(p) = True
                            Else
                                persons(p) = False
                            End If

                        End If

                    Next
                Next
                For Each kvp As Generic.KeyValuePair(Of String, Boolean?) In persons
                    Dim dr As DataRow = dtGrid.NewRow
                    ' The person number plus a trailing separator is passed to
                    ' FMPerson.PNRs2Names, and its result is what the name column displays.
                    dr("ident") = FMPerson.PNRs2Names(m_ds, kvp.Key & ";", ";")
                    ' A value left Nothing falls back to False, i.e. "Nein".
                    dr("Check") = If(kvp.Value Is Nothing, False, kvp.Value)
                    dr("CheckTxt") = If(CBool(dr("Check")), "Ja", "Nein")
                    dtGrid.Rows.Add(dr)
                Next
                Me.dgQuittiert.DataSource = dtGrid
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FQuittiert), "Fehler beim Laden der Daten" & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    Private Sub cmdQuittieren_Click(sender As Object, e As EventArgs) Handles cmdQuittieren.Click
        Try
            'Mitarbeiter überprüfen ob er nicht schon quittiert hat
            'Wenn letzter
            'Datuem+Jahr berechnen aus Datum
            'update auf bearbeitungabgeschlossen=ja und Monat der Durchführung

            'Wollen Sie Ihre Einträge wirklich quittieren
            If MsgBox("Wollen Sie Ihre Einträge wirklich quittieren?. ", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbYes Then

                'Überprüfung ob nicht schon quittiert hat
                Dim sql As String = "select pnr from ixuser where id=" & m_uid
                ' The current user's pnr is later compared as an exact string against the split
                ' person entries.
                Dim dr As DataRow = m_ds.GetFirstRow(sql)
                Dim pnr As String = dr("pnr").ToString()

                Dim itemsIDs As String = String.Join(",", m_AutoID_Items.ToArray)
                Dim SqlGetPersons As String = ""
                If m_Rechtsreg Then 'Item aus dem Rechtsregister
                    SqlGetPersons = "select autoid,bearbeiter from t_umw_items where autoid in(" & itemsIDs & ")"
                Else
                    SqlGetPersons = "select autoid,verantwortung as bearbeiter from t_umw_items where autoid in (" & itemsIDs & ")"
                End If

                ' Uses the same column choice as LoadDaten, so the same person lists are checked
                ' here as are displayed.
                Dim dtPerson As DataTable = m_ds.RunQuery(SqlGetPersons)
                'dieser sichere Benutzer quittiert
                Dim iBearbeiter As Boolean = False

                For Each rDP As Object In dtPerson.Rows
                    Dim aryPerson As String() = rDP("bearbeiter").ToString.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    'ist Quittierer im dtPerson in autoid
                    If Array.IndexOf(aryPerson, pnr) >= 0 Then
                        'Nachsehen ob er schon vorher quittiert hat
                        Dim SqlGetQuittiert As String = "select * from t_umw_items_quittiert where itemautoid  =" & rDP("autoid") & " and pnr='" & pnr.Replace("'", "''") & "'"
                        Dim dtGetQuitiert As DataTable = m_ds.RunQuery(SqlGetQuittiert)
                        ' Set even when the user already acknowledged, so the "not a Bearbeiter"
                        ' message appears only if the user is listed on none of the records.
                        iBearbeiter = True
                        ' A second acknowledgement by the same person for the same record is never
                        ' inserted.
                        If dtGetQuitiert.Rows.Count = 0 Then 'Gleichen Bearbeiter nicht zweimal eintragen (quittieren)

                            'Merken in der Tabelle, dass er einmal quittiert hat
                            Dim Sql2 As String = "insert into t_umw_items_quittiert(pnr,itemautoid,crdat,cruid) values (" & vbNewLine
                            Sql2 &= "'" & pnr.Replace("'", "''") & "'," & rDP("autoid") & ",getdate()," & m_uid & ")"

                            ' The statement is logged before it runs.
                            FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Einfügen items bei fQuittiert", Sql2)
                            m_ds.ExcecuteNonQuery(Sql2)
                            FMCommon.InsertIntoHistory(m_ds, "Umweltmanagement", UwmMain.p_Rechtsregister, "Quittiert", "Der Mitarbeiter(UID:" & m_uid & ") hat quittiert. Die Daten wurden in die Tabelle T_UMW_ITEMS_QUITTIERT geschrieben. ItemAutoID:" & rDP("autoid"), m_uid)

                            'Gibt es ebenso viele Quittierer wie Bearbeiter/Verantwortung?
                            Sql2 = "select * from t_umw_items_quittiert where itemautoid=" & rDP("autoid")
                            Dim dtQuit As DataTable = m_ds.RunQuery(Sql2)
                            ' Completion test: the record's acknowledgement rows, including the
                            ' one just inserted, are compared with its listed persons. E.g.
                            ' "P1;P2" needs two rows, so the second person to acknowledge triggers
                            ' the update.
                            If dtQuit.Rows.Count = aryPerson.Length Then
                                'dann setzen wir den Eintrag auf quittiert=1 , bearbeitungabgeschlossen = Ja

                                Dim monat As String = Strings.Right("00" & Now.Month, 2)
                                Dim tag As String = Strings.Right("00" & Now.Day, 2)

                                'RRO-473 Es ist kein Datum der Durchführung anzugeben, klicken Sie <OK>...
                                Sql2 = "update t_umw_items set quittiert=1,durchgefuehrt='" & DateAndTime.Now.Year & monat & tag & "',ueberpruefungabgeschlossen='Ja' where autoid=" & rDP("autoid")
                                FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Einfügen items bei fQuittiert", Sql2)
                                m_ds.ExcecuteNonQuery(Sql2)
                                FMCommon.InsertIntoHistory(m_ds, "Umweltmanagement", UwmMain.p_Rechtsregister, "Quittiert", "Der letzte Mitarbeiter(UID:" & m_uid & ") hat quittiert. Die Daten für das Rechtsregister wurden gesetzt(ueberpruefungabgeschlossen,durchgefuert,quittiert). ItemAutoID:" & rDP("autoid"), m_uid)
                            End If
                        Else
                            If m_SingleQuit Then
                                MsgBox("Datensatz wurde von Ihnen bereits abgeschlossen ", MsgBoxStyle.Information)
                            End If
                            ' A repeated acknowledgement is still recorded in history, whether or
                            ' not a message was shown.
                            FMCommon.InsertIntoHistory(m_ds, "Umweltmanagement", UwmMain.p_Rechtsregister, "Quittiert", "Der Datensatz wurde vom Mitarbeiter(UID:" & m_uid & ") bereits abgeschlossen. ItemAutoID:" & rDP("autoid"), m_uid)
                        End If
                    End If

                Next

                If Not iBearbeiter Then
                    MsgBox("Sie sind kein Bearbeiter/Verantwortung von diesen Datensätzen.", MsgBoxStyle.Exclamation)
                Else
                    ' The grid is reloaded only when the user was listed on at least one record,
                    ' so new "Ja" values appear.
                    LoadDaten()
                End If
                ' Reached whenever the user confirmed and the loop finished without an exception,
                ' including the case where the user was not listed.
                m_Result = DialogResult.OK
            End If


        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FQuittiert), "Fehler beim Quittieren" & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Gives the caller Cancel unless an acknowledgement was confirmed during this dialog.
        Me.DialogResult = m_Result
        Close()
    End Sub

    ''' <summary>
    ''' Builds and adds one text column; the optional parameters default to no autosizing, editable,
    ''' visible, no format and middle-left alignment.
    ''' </summary>
    Private Sub AddTextboxColumnToDG(ByVal dg As DataGridView, ByVal Spaltenname As String, ByVal Headertext As String, ByVal Datenfeldname As String, ByVal maxlenght As Integer, ByVal Spaltenbreite As Integer, Optional ByVal auffuellen As System.Windows.Forms.DataGridViewAutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.None, Optional ByVal onlyread As Boolean = False, Optional ByVal Visible As Boolean = True, Optional ByVal FormatStyle As String = "", Optional ByVal Ausrichtung As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft)
        Dim textboxColumn As New DataGridViewTextBoxColumn()
        'Nur eine Textbox anzeigen
        textboxColumn.MaxInputLength = maxlenght

        'Breite der Spaltengröße festlegen
        textboxColumn.Width = Spaltenbreite

        'Eigenschaften für die Spalte übergeben
        textboxColumn.Name = Spaltenname
        textboxColumn.HeaderText = Headertext
        textboxColumn.DataPropertyName = Datenfeldname
        'Autoinhalt der Spalte
        textboxColumn.AutoSizeMode = auffuellen

        'Ist die Spalte ReadOnly?
        textboxColumn.ReadOnly = onlyread

        'Soll die Spalte angezeigt werden?
        textboxColumn.Visible = Visible

        'Formatangabe der Anzeige
        If FormatStyle <> String.Empty Then
            textboxColumn.DefaultCellStyle.Format = FormatStyle
        End If

        'Ausrichtung der Anzeige
        textboxColumn.DefaultCellStyle.Alignment = Ausrichtung

        'Spalte hinzufügen
        dg.Columns.Add(textboxColumn)

    End Sub

End Class
