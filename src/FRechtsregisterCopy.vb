' Dialog that copies either a legal register definition or, in catalog mode, an environmental
' catalog under a new name. The constructor stores the data source and the mode, sets the
' captions, then fills the combo box from the source that matches the mode. Saving passes the
' selected entry's idn and the new name from the text box to the matching copy routine, then
' closes the dialog. Errors are shown through LogHandler.ShowError instead of being passed to the
' caller.
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure

Public Class FRechtsregisterCopy
    Private m_datasource As TORTERIODataSource
    Private m_uid As Integer
    Private m_RkvId As String
    Private m_CopyCatalog As Boolean

    Sub New(ByVal ds As TORTERIODataSource, ByVal UID As Integer, Optional ByVal CopyCatalog As Boolean = False, Optional RkvId As String = "")

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_datasource = ds
        m_uid = UID
        m_CopyCatalog = CopyCatalog
        m_RkvId = RkvId

        ' This runs before the catalog branch so that, in catalog mode, the register captions it
        ' sets are overwritten.
        LoadIndividuelleTexte()
        If CopyCatalog Then
            Me.Text = "Umweltkatalog kopieren..."
            lblOldCatalog.Text = "Refrenzkatalog"
            lblNewCatalog.Text = "Neuer Katalogname"
        End If
        LoadCombo()

    End Sub

    Private Sub LoadCombo()
        Try
            ' Both branches bind the same Name and idn columns, so the combo's SelectedValue is
            ' always the idn of the chosen row.
            If Not m_CopyCatalog Then
                Dim dt As System.Data.DataTable = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_datasource)
                cbRegister.DisplayMember = "Name"
                cbRegister.ValueMember = "idn"
                cbRegister.DataSource = dt
            Else
                ' Catalogs are selected by the RkvId given to the constructor, which is empty by
                ' default.
                Dim dt As System.Data.DataTable = FMUmweltLayer.SelectCatalogs(m_RkvId, m_datasource)
                cbRegister.DisplayMember = "Name"
                cbRegister.ValueMember = "idn"
                cbRegister.DataSource = dt
            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FRechtsregisterCopy), "Fehler beim Befüllen der Auswahlbox " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadIndividuelleTexte()
        Try
            ' Captions are built from the register name held by UwmMain.
            lblOldCatalog.Text = UwmMain.p_Rechtsregister
            Me.Text = UwmMain.p_Rechtsregister & " kopieren"
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Texte " & ex.Message, ex)
        End Try
    End Sub


    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try
            ' Closes only if saving returns normally; on an exception the error is shown and the
            ' dialog stays open.
            speichern()
            Schliessen()
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FRechtsregisterCopy), "Fehler beim Kopieren " & ex.Message, ex)
        End Try
    End Sub

    Private Sub speichern()
        If Not m_CopyCatalog Then
            ' With nothing selected, SelectedValue is Nothing and CInt turns it into 0. The
            ' checkbox for copying installation data is passed only in register mode.
            FMUmweltRechtsregisterLayer.CopyREGDef(CInt(cbRegister.SelectedValue), tbRegisterNeu.Text, m_datasource, chkCopyAnlagendaten.Checked)
        Else
            FMUmweltLayer.CopyCatalog(CInt(cbRegister.SelectedValue), tbRegisterNeu.Text, m_datasource)
        End If
    End Sub

    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        Schliessen()
    End Sub
    Private Sub Schliessen()
        Try
            ' Every close path, including the exit button, sets the result to OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
