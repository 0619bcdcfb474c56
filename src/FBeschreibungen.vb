Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure

''' <summary>
''' Edits the module captions (t_modul_texte) that UwmMain reads through FMCommon.GetIndividuelleModulText:
''' tab name, header, catalog caption, second catalog column and the name of the legal register.
''' </summary>
Public Class FBeschreibungen
#Region "Deklarationen"
    ''' <summary>
    ''' Data source passed in by the constructor, used both to load the captions and to write them
    ''' back.
    ''' </summary>
    Dim m_ds As TORTERIODataSource
#End Region

#Region "Konstruktoren"
    Public Sub New(ds As TORTERIODataSource)
        InitializeComponent()
        m_ds = ds
    End Sub
#End Region

#Region "Form Handlings"
    Private Sub FBeschreibungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Reads the captions stored for the module named UwmMain.ProvidedName, keyed by
            ' schluessel. A box whose Tag has no entry keeps the text it was designed with.
            Dim dict As Dictionary(Of String, String) = FMCommon.GetIndividuelleModulText(m_ds, UwmMain.ProvidedName)
            For Each tb As TextBox In TextBoxes()
                If dict.ContainsKey(CStr(tb.Tag)) Then tb.Text = dict(CStr(tb.Tag))
            Next
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FBeschreibungen), "Fehler beim Laden der Beschreibungen " + ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            For Each tb As TextBox In TextBoxes()
                ' A lambda rather than an array, so each call builds a new set of parameters: the
                ' update and the insert each get their own.
                Dim values = Function() {m_ds.GetNewParameter("@modul", UwmMain.ProvidedName), m_ds.GetNewParameter("@schluessel", CStr(tb.Tag)),
                                         m_ds.GetNewParameter("@text", tb.Text.Trim())}
                ' Works as an upsert. If the update touches zero rows, the key has no row for this
                ' module yet, so it is inserted. Text is trimmed, and empty text is saved as well.
                ' Boxes are written one at a time, so an error part way leaves the earlier ones
                ' saved and the dialog open.
                If m_ds.ExcecuteNonQuery("update t_modul_texte set text = @text where modul = @modul and schluessel = @schluessel", values()) = 0 Then
                    m_ds.ExcecuteNonQuery("insert into t_modul_texte (modul, schluessel, text) values (@modul, @schluessel, @text)", values())
                End If
            Next
            ' OK is set only after every box has been written.
            Me.DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FBeschreibungen), "Fehler beim Speichern der Beschreibungen " + ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Closes with Cancel and writes nothing.
        Me.DialogResult = DialogResult.Cancel
        Close()
    End Sub
#End Region

    ''' <summary>The text boxes; each one's Tag is its key in t_modul_texte.</summary>
    Private Function TextBoxes() As TextBox()
        ' Only these five boxes are loaded and saved. A new caption box must be added here and
        ' given its key in Tag.
        Return {tbPlugInUeberschrift, tbHeaderUeberschrift, tbKatalogUeberschrift, tbKatalogSpalte2, tbRechtsregister}
    End Function
End Class
