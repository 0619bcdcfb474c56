' Dialog that loads the footnote text of one catalog entry, lets the user edit it and writes it
' back to t_umw_definitionen. The constructor fills the text box from the registry row and chooses
' edit or read-only mode; the save button updates the row whose autoid matches the stored catalog
' ID.
Imports TORTERIO
Imports TORTERIO.XMLStructure

Public Class FFussnote
    Private m_ds As TORTERIODataSource
    Private m_CatalogID As String

    Public Sub New(ByVal ds As TORTERIODataSource, ByVal CatalogID As Integer, ByVal Instanz As Boolean)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        ' Kept as text and used as the autoid filter when saving.
        m_CatalogID = CStr(CatalogID)
        Dim dr As DataRow = BLL.FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(CatalogID, m_ds)
        tbFussnoten.Text = dr("footer").ToString
        ' Instance mode hides saving and locks the text; otherwise the box keeps its designer
        ' setting.
        If Instanz = True Then
            cmdSave.Visible = False
            tbFussnoten.ReadOnly = True
        Else
            cmdSave.Visible = True
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try

            Dim updManager As New BLL.InsertUpateManager(m_ds, "t_umw_definitionen")
            updManager.AddDataParameter("footers", tbFussnoten.Text)
            updManager.AddWhereParameter("autoid", m_CatalogID)
            updManager.PerformUpdate()
            MsgBox("Die Daten wurden erfolgreich gespeichert", MsgBoxStyle.Information)
        Catch ex As Exception
            LogHandler.ShowError(GetType(FFussnote), "Fehler beim Speichern der Fußnote " & vbCrLf & ex.Message, ex)
        End Try
    End Sub

End Class
