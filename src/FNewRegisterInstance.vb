' Shows a dialog that creates a yearly register instance from a chosen register definition.
' Loading binds the definitions to the combo box, limits the year to ten years around the current
' one and sets captions from UwmMain.p_Rechtsregister. Saving warns if an entry for the year
' exists, inserts the instance, then updates every item that FMUmweltRechtsregisterLayer returns
' for the definition and the new register. The Save and Exit buttons both close the dialog with
' DialogResult.Yes.
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.Publish

Public Class FNewRegisterInstance
    Private m_datasource As TORTERIODataSource
    Private m_rkvID As String
    Private m_uid As Integer

    Public Sub New(ds As TORTERIODataSource, rkvid As String)
        InitializeComponent()
        m_datasource = ds
        m_rkvID = rkvid
        ' The user ID is read once, here, and is used for both the insert and the item updates.
        m_uid = DRARALIOSecurityProvider.CurrentUser.ID
    End Sub

    Private Sub FNewRegisterInstance_Load() Handles MyBase.Load
        Try
            Dim resdt As DataTable

            resdt = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_datasource)

            ' Display and value members are set before DataSource so the combo box binds with the
            ' right columns from the start.
            cbRechtsregisterdef.DisplayMember = "Name"
            cbRechtsregisterdef.ValueMember = "idn"
            cbRechtsregisterdef.DataSource = resdt

            LoadNumericUpdown()
            LoadIndividuelleTexte()

        Catch ex As Exception
            MsgBox("Fehler beim Laden. " & ex.Message)
            Me.Close()
        End Try
    End Sub

    Private Sub LoadNumericUpdown()
        Try
            ' The range is the current year ±10, and Value is set after both bounds, so it always
            ' lies inside them.
            numJahr.Minimum = Now.Year - 10
            numJahr.Maximum = Now.Year + 10
            numJahr.Value = Now.Year
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadIndividuelleTexte()
        Try
            Me.Text = "Neue " & UwmMain.p_Rechtsregister & "definition anlegen"
            Me.Label1.Text = "Übersicht der " & UwmMain.p_Rechtsregister
            Me.Label2.Text = "vorhandene " & UwmMain.p_Rechtsregister
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Texte " & ex.Message, ex)
        End Try
    End Sub

    Private Sub Speichern()
        Dim registerid As Integer

        Try

            registerid = 0
            'Prüfen, ob ein Eintrag für das Jahr bereits vorhanden ist
            If FMUmweltRechtsregisterLayer.RechtsregisterVorhanden(m_datasource, m_rkvID, CStr(numJahr.Value)) Then
                If MsgBox("Eintrag für dieses Jahr bereits vorhanden. Wollen Sie trotzdem erstellen? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    ' The instance name is the definition's displayed name, then " - ", then the
                    ' chosen year.
                    registerid = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & CStr(numJahr.Value), tbBeschreibung.Text, m_rkvID, CInt(cbRechtsregisterdef.SelectedValue), m_uid, m_datasource)
                End If
            Else
                registerid = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & CStr(numJahr.Value), tbBeschreibung.Text, m_rkvID, CInt(cbRechtsregisterdef.SelectedValue), m_uid, m_datasource)
            End If
            ' Zero means the user declined the duplicate warning, so no items are added.
            If registerid = 0 Then Exit Sub

            'Füge die Register Positionen hinzu
            Dim sql As String
            Dim resdt As DataTable

            sql = "select * from t_umw_items where berid=130 and catalogidref=" & CInt(cbRechtsregisterdef.SelectedValue)
            resdt = m_datasource.RunQuery(sql)

            Dim itemsLieg As Object = FMUmweltRechtsregisterLayer.SelectItemsLieg(CInt(cbRechtsregisterdef.SelectedValue), registerid, m_datasource)
            ' Each item for this definition and the new register is updated and stamped with the
            ' current user.
            For Each iRe As TORTERIO.BLL.Uwm.CatalogItemRightsIns In itemsLieg
                FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(iRe, m_uid, m_datasource)
            Next

        Catch ex As Exception
            MsgBox("Fehler beim Speichern. " & ex.Message)
        End Try
    End Sub

    Private Sub chkAlleAnzeigen_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlleAnzeigen.CheckedChanged
        Try
            ' Reruns the whole load, so the combo box is rebound and the year resets to the
            ' current one.
            FNewRegisterInstance_Load()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Schliessen()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Speichern()
        ' Speichern handles its own errors, so the dialog closes even when saving failed or was
        ' declined.
        Schliessen()
    End Sub

    Private Sub Schliessen()
        Try
            Me.DialogResult = DialogResult.Yes
            Me.Close()
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
