''' <summary>
''' Dialog that adds one named entry to a catalog's group tree, at the level chosen by the two group
''' ids given to the constructor. The constructor stores the ids and data source and sets the
''' heading with the same id tests that cmdAdd_Click uses to pick its insert call. The close button
''' hands back OK only if at least one insert succeeded, so the caller can tell whether anything
''' changed.
''' </summary>
Public Class FAddGruppen

    Private m_ds As TORTERIO.XMLStructure.TORTERIODataSource
    Private m_CatalogIDRef As Integer
    Private m_OgrpId As Integer
    Private m_UgrpId As Integer

    ''' <summary>
    ''' Stays Cancel until the first successful add. Several entries can be added before closing,
    ''' because the text box is cleared after each one.
    ''' </summary>
    Dim m_DialogResult As DialogResult = DialogResult.Cancel

    Public Sub New(ByVal ds As TORTERIO.XMLStructure.TORTERIODataSource, ByVal CatalogIDRef As Integer, ByVal OgrpId As Integer, ByVal UgrpID As Integer)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        m_CatalogIDRef = CatalogIDRef
        m_OgrpId = OgrpId
        m_UgrpId = UgrpID
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds

        LoadDaten()

    End Sub

    Private Sub LoadDaten()
        Try
            ' The branch order matters: any positive m_UgrpId wins whatever m_OgrpId is, and both
            ' ids zero selects the top level. Negative ids match no branch, so the label keeps its
            ' designer text.
            If m_UgrpId > 0 Then
                Label1.Text = "Element hinzufügen"

            ElseIf m_OgrpId > 0 AndAlso m_UgrpId = 0 Then
                Label1.Text = "Unterkategorie hinzufügen"

            ElseIf m_OgrpId = 0 AndAlso m_UgrpId = 0 Then
                Label1.Text = "Oberkategorie hinzufügen"

            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FAddGruppen), "Fehler " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged


    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Try
            ' An empty text box does nothing and leaves the dialog result unchanged.
            If TextBox1.Text <> String.Empty Then
                If m_UgrpId > 0 Then
                    ' The next item number is fetched right before the insert. The typed text
                    ' fills only the third constructor argument; every other field starts empty.
                    Dim nextItemNumber As Integer = TORTERIO.BLL.FMUmweltRechtsregisterLayer.GetNextItemNumberRights(m_CatalogIDRef, m_OgrpId, m_UgrpId, m_ds)
                    TORTERIO.BLL.FMUmweltRechtsregisterLayer.InsertItemRights(m_CatalogIDRef, m_OgrpId, m_UgrpId, "", New TORTERIO.BLL.Uwm.CatalogItemRightsRef(nextItemNumber, "", TextBox1.Text, "", "", "", "", "", "", "", "", "", "", "", ""), m_ds)

                ElseIf m_OgrpId > 0 AndAlso m_UgrpId = 0 Then
                    TORTERIO.BLL.FMUmweltRechtsregisterLayer.InsertUGroup(m_CatalogIDRef, m_OgrpId, TextBox1.Text, m_ds)

                ElseIf m_OgrpId = 0 AndAlso m_UgrpId = 0 Then
                    TORTERIO.BLL.FMUmweltRechtsregisterLayer.InsertOGroup(m_CatalogIDRef, TextBox1.Text, m_ds)
                End If
                MsgBox("Der Eintrag wurde hinzugefügt", MsgBoxStyle.Information)
                TextBox1.Text = ""
                m_DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FAddGruppen), "Fehler beim Hinzufügen einer Gruppe " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.DialogResult = m_DialogResult
        Me.Close()
    End Sub

End Class
