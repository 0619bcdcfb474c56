' Stand-in for the host's document manager TORTERIO.BLL.DRARALIO.FDoc: a plain dialog that lists the documents
' stored under one key (e.g. "100001-C1" for a catalogue) in one category (801 catalogues, 802 registers), and
' adds, opens and deletes them. They are kept in t_dokumente, or as files under DocServerPath\<category>\<key>
' when DocServerUse is set.
Imports System.Data.Common
Imports System.Diagnostics
Imports System.IO
Imports System.Threading.Tasks
Imports TORTERIO.PlugInLib
Imports TORTERIO.RKVView
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL.DRARALIO
    Public Class FDoc
        Inherits Form

        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_CategoryId As Integer
        Private ReadOnly m_MaxNames As Integer
        Private ReadOnly m_Key As String
        Private ReadOnly m_AllowWrite As Boolean

        Private ReadOnly lvDocs As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
        Private ReadOnly cmdAdd As New Button With {.Text = "Hinzufügen...", .Width = 95}
        Private ReadOnly cmdOpen As New Button With {.Text = "Öffnen", .Width = 80}
        Private ReadOnly cmdDelete As New Button With {.Text = "Löschen", .Width = 80}
        Private ReadOnly cmdClose As New Button With {.Text = "Schließen", .Width = 80, .DialogResult = DialogResult.OK}

        Public Property DocServerPath As String = ""
        Public Property DocServerTimeOut As Integer = 30
        Public Property DocServerVerifyPath As String = ""
        Public Property DocServerUse As Boolean
        Public ReadOnly Property PlugInManager As PlugInManager

        ''' <param name="maxNames">The most documents the key may hold.</param>
        Public Sub New(ByVal ds As TORTERIODataSource, ByVal manager As PlugInManager, ByVal categoryId As Integer, ByVal maxNames As Integer, ByVal key As String, ByVal allowWrite As Boolean)
            m_ds = ds
            PlugInManager = manager
            m_CategoryId = categoryId
            m_MaxNames = maxNames
            m_Key = key
            m_AllowWrite = allowWrite

            Text = "Dokumente - " & key
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(520, 300)
            MinimizeBox = False
            ShowInTaskbar = False
            lvDocs.Columns.Add("Dokument", 320)
            lvDocs.Columns.Add("Datum", 150)
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
            buttons.Controls.AddRange(New Control() {cmdClose, cmdDelete, cmdOpen, cmdAdd})
            Controls.Add(lvDocs)
            Controls.Add(buttons)
            CancelButton = cmdClose
            AddHandler cmdAdd.Click, AddressOf OnAdd
            AddHandler cmdOpen.Click, AddressOf OnOpen
            AddHandler lvDocs.DoubleClick, AddressOf OnOpen
            AddHandler cmdDelete.Click, AddressOf OnDelete
            AddHandler lvDocs.SelectedIndexChanged, Sub() EnableButtons()
        End Sub

        Private ReadOnly Property UseFolder As Boolean
            Get
                Return DocServerUse AndAlso Not String.IsNullOrEmpty(DocServerPath)
            End Get
        End Property

        Private ReadOnly Property Folder As String
            Get
                Return Path.Combine(DocServerPath, CStr(m_CategoryId), String.Join("_", m_Key.Split(Path.GetInvalidFileNameChars())))
            End Get
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            If UseFolder AndAlso Not String.IsNullOrEmpty(DocServerVerifyPath) Then
                Dim check As Task(Of Boolean) = Task.Run(Function() Directory.Exists(DocServerVerifyPath) OrElse File.Exists(DocServerVerifyPath))
                If Not check.Wait(TimeSpan.FromSeconds(Math.Max(1, DocServerTimeOut))) OrElse Not check.Result Then
                    MsgBox("Der Dokumentenserver ist nicht erreichbar (" & DocServerVerifyPath & ").", MsgBoxStyle.Exclamation, Text)
                    lvDocs.Enabled = False
                    cmdAdd.Enabled = False
                    cmdOpen.Enabled = False
                    cmdDelete.Enabled = False
                    Return
                End If
            End If
            LoadDocuments()
        End Sub

        ''' <summary>Each item's Tag is the document's autoid, or its file path in folder mode.</summary>
        Private Sub LoadDocuments()
            lvDocs.Items.Clear()
            If UseFolder Then
                If Directory.Exists(Folder) Then
                    For Each file As String In Directory.GetFiles(Folder).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
                        lvDocs.Items.Add(New ListViewItem(New String() {Path.GetFileName(file), IO.File.GetLastWriteTime(file).ToString("dd.MM.yyyy HH:mm")}) With {.Tag = file})
                    Next
                End If
            Else
                For Each row As DataRow In m_ds.RunQuery("select autoid, dateiname, crdat from t_dokumente where kategorie = @cat and schluessel = @key order by dateiname, autoid",
                                                          New DbParameter() {m_ds.GetNewParameter("@cat", m_CategoryId), m_ds.GetNewParameter("@key", m_Key)}).Rows
                    Dim crdat As String = If(IsDBNull(row("crdat")), "", CDate(row("crdat")).ToString("dd.MM.yyyy HH:mm"))
                    lvDocs.Items.Add(New ListViewItem(New String() {CStr(row("dateiname")), crdat}) With {.Tag = row("autoid")})
                Next
            End If
            EnableButtons()
        End Sub

        Private Sub EnableButtons()
            cmdAdd.Enabled = m_AllowWrite AndAlso lvDocs.Items.Count < m_MaxNames
            cmdOpen.Enabled = lvDocs.SelectedItems.Count > 0
            cmdDelete.Enabled = m_AllowWrite AndAlso lvDocs.SelectedItems.Count > 0
        End Sub

        Private Sub OnAdd(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New OpenFileDialog With {.Title = "Dokument hinzufügen", .Multiselect = False}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                AddDocument(dlg.FileName)
            End Using
            LoadDocuments()
        End Sub

        ''' <summary>Stores a copy of the file under the key.</summary>
        Public Sub AddDocument(ByVal fileName As String)
            If UseFolder Then
                Directory.CreateDirectory(Folder)
                File.Copy(fileName, Path.Combine(Folder, Path.GetFileName(fileName)), True)
            Else
                m_ds.ExcecuteNonQuery("insert into t_dokumente (kategorie, schluessel, dateiname, inhalt, cruid) values (@cat, @key, @name, @data, @uid)",
                                      New DbParameter() {m_ds.GetNewParameter("@cat", m_CategoryId), m_ds.GetNewParameter("@key", m_Key),
                                                                m_ds.GetNewParameter("@name", Path.GetFileName(fileName)), m_ds.GetNewParameter("@data", File.ReadAllBytes(fileName)),
                                                                m_ds.GetNewParameter("@uid", DRARALIOSecurityProvider.CurrentUser.ID)})
            End If
        End Sub

        Private Sub OnOpen(ByVal sender As Object, ByVal e As EventArgs)
            If lvDocs.SelectedItems.Count = 0 Then Return
            Dim item As ListViewItem = lvDocs.SelectedItems(0)
            Dim file As String = CStr(item.Tag)
            If Not UseFolder Then
                ' A copy under the temp folder is opened; changes to it are not stored back.
                Dim dir As String = Path.Combine(Path.GetTempPath(), "FDoc", CStr(item.Tag))
                Directory.CreateDirectory(dir)
                file = Path.Combine(dir, item.Text)
                IO.File.WriteAllBytes(file, CType(m_ds.GetValue("select inhalt from t_dokumente where autoid = @id",
                                                                New DbParameter() {m_ds.GetNewParameter("@id", item.Tag)}), Byte()))
            End If
            Try
                Process.Start(New ProcessStartInfo(file) With {.UseShellExecute = True})
            Catch ex As Exception
                MsgBox("Das Dokument kann nicht geöffnet werden: " & ex.Message & vbNewLine & file, MsgBoxStyle.Exclamation, Text)
            End Try
        End Sub

        Private Sub OnDelete(ByVal sender As Object, ByVal e As EventArgs)
            If lvDocs.SelectedItems.Count = 0 Then Return
            Dim item As ListViewItem = lvDocs.SelectedItems(0)
            If MsgBox("Wollen Sie das Dokument """ & item.Text & """ löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Text) <> MsgBoxResult.Yes Then Return
            If UseFolder Then
                File.Delete(CStr(item.Tag))
            Else
                m_ds.ExcecuteNonQuery("delete from t_dokumente where autoid = @id", New DbParameter() {m_ds.GetNewParameter("@id", item.Tag)})
            End If
            LoadDocuments()
        End Sub
    End Class
End Namespace
