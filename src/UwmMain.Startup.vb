' Builds the startup state of the UwmMain plug-in form. The constructor resolves two inherited
' security policies, binds the active project's data source and loads module texts and menu
' rights. The Load handler then prepares the controls and header and hooks project changes. It
' queries the property and object list, fills the catalogue combo, applies rights and pushes the
' loaded texts into the controls. m_datasource is set by CheckDataSource and read by every loader,
' so that check must come first. The header must exist before ApplyRights and
' LoadIndividuelleTexteBeimLaden touch it.
Imports System.IO

Imports TORTERIO.PlugInLib
Imports TORTERIO.RKVView.BLL
Imports TORTERIO.Objectlibrary
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.RKVView
Imports TORTERIO.XMLStructure
Imports System.Xml.Serialization
Imports TORTERIO.Wpf.Common

Partial Public Class UwmMain
    ''' <summary>
    ''' These menu items are declared WithEvents here; ApplyRights enables the DRARALIO clean-up
    ''' item only for users who pass its admin check.
    ''' </summary>
    Friend WithEvents UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DRARALIOBereinigungBearbeiterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LORVEMEXImportRechtsregisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region " Konstruktor "
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' m_SecPolicy governs this module's list and catalogue actions, while
        ' m_SecPolicyRechtsregister governs the register commands; ApplyRights combines the two.
        m_SecPolicy = TORTERIO.RKVView.DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedName)
        m_SecPolicyRechtsregister = TORTERIO.RKVView.DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedNameReg)

        hlp.InitializeHelpNamespaceFromType(GetType(UwmMain))

        m_PManager = PlugInManager
        ' Must run before p_ds is assigned and before LoadIndividuelleTexte, because both read
        ' m_datasource; with no active project it leaves m_datasource untouched.
        Call Me.CheckDataSource()

        p_ds = m_datasource

        ' m_uid is set only when the group level is exactly 100 and write access is granted; any
        ' other combination leaves it unchanged.
        If m_SecPolicy.GroupLevel = 100 Then
            If m_SecPolicy.AllowWrite = True Then
                m_uid = TORTERIO.RKVView.DRARALIOSecurityProvider.CurrentUser.ID
            End If
        End If

        ' The texts are stored in the p_ fields here but shown on controls only in Load, because
        ' m_Header does not exist yet.
        Call Me.LoadIndividuelleTexte()
        Call Me.LoadBerechtigung()

        AddHandler TORTERIO.SessionService.SessionValueChanged, AddressOf OnSessionValueChanged

    End Sub
#End Region


    Public Sub UwmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs first so that the grid uses only its designed columns and the panels are parented
        ' before LoadData fills the list.
        Call Me.InitializeControlState()
        m_PManager = PlugInManager

        ' The form is reached as IPlugIn to get its host ContainerForm; the attached
        ' ContainerFormClosing handler has an empty body.
        AddHandler DirectCast(Me, IPlugIn).ContainerForm.FormClosing, AddressOf ContainerFormClosing

        AddHandler XMLProject.ActiveProjectChanged, AddressOf ActiveProjectChanged

        LoadHeader()

        ' LoadData runs before ApplyRights, so without read rights the rows are still queried and
        ' only the grid is hidden afterwards.
        LoadData()

        LoadComboKataloge()

        ApplyRights()

        LoadIndividuelleTexteBeimLaden()

        RegisterSearchProvider()

    End Sub


    ''' <summary>
    ''' The function has no As clause, so it returns Object and callers must cast. FileMode.Open
    ''' throws if the file is missing. The stream is closed in Finally even when deserialization
    ''' fails, and that exception still reaches the caller.
    ''' </summary>
    Public Function XMLDeSerialize(Of T)(ByVal FileName As String)

        Dim serializer As New XmlSerializer(GetType(T))
        Dim xmlStream As New FileStream(FileName, FileMode.Open)
        Dim result As Object

        Try
            result = serializer.Deserialize(xmlStream)
        Finally
            xmlStream.Close()
        End Try

        Return result

    End Function

    Private Sub LoadHeader()
        m_Header = New ucHeader
        Me.panTop.Controls.Add(m_Header)
        m_Header.ShowReports = False
        m_Header.ShowHelp = True
        AddHandler m_Header.HelpClicked, AddressOf cmdHelp_Click
        m_Header.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Enables the tab and grid only when the active project has the data source named in
    ''' My.Settings.DataSource. If no project is active, neither branch runs and the controls keep
    ''' their state.
    ''' </summary>
    Private Sub CheckDataSource()
        If Not TORTERIO.XMLStructure.XMLProject.ActiveProject Is Nothing Then
            If Not TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource) Is Nothing Then
                Me.tabMain.Enabled = True
                Me.panNoDataSource.Visible = False
                dgInv.Visible = True
                m_datasource = TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)
                If Not TORTERIO.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc Is Nothing Then
                    If Not TORTERIO.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc Is Nothing Then
                        ' Passes the current graph selection on; the override of
                        ' SelectedGraphElementsChanged in this class does nothing with it.
                        Me.SelectedGraphElementsChanged(TORTERIO.XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)
                    End If
                End If

            Else        'Datenquelle existiert nicht
                Me.tabMain.Enabled = False
                Me.panNoDataSource.Visible = True
                dgInv.Visible = False
                m_datasource = Nothing
            End If

        End If
    End Sub


    Private Sub ApplyRights()

        If Not m_SecPolicy.AllowRead Then
            dgInv.Visible = False
            m_Header.ShowHelp = False
        End If

        ' Lower group levels mean wider rights. With write access, level 150 enables the catalogue
        ' menu and level 250 disables it.
        cmnuKU.Enabled = m_SecPolicy.GroupLevel <= 200 And m_SecPolicy.AllowWrite  '= Kataloge ändern = schreiben

        ' Requires register write access and a register group level of 100 or less.
        cmdRechtsregister.Enabled = m_SecPolicyRechtsregister.AllowWrite AndAlso Not m_SecPolicyRechtsregister.GroupLevel > 100
        cmnuAbschließendeNamen.Enabled = m_SecPolicyRechtsregister.AllowWrite ' = Abschliessende Namen = schreiben

        ' The admin branch needs a module group level of 100 or less plus register write access.
        ' The duplicate-check item stays disabled even here.
        If m_SecPolicy.GroupLevel <= 100 AndAlso m_SecPolicyRechtsregister.AllowWrite Then
            cmdVerwaltung.Visible = True

            cmsKorrQuittierung.Enabled = True
            cmsKorrBearbeiter.Enabled = True
            cmsBezeichnungAnpassen.Enabled = True
            cmnuAktivePers.Enabled = True
            cmnuUeberpruefung.Enabled = True
            DRARALIOBereinigungBearbeiterToolStripMenuItem.Enabled = True
            UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem.Enabled = False

            dgInv.Columns("colZuw").Visible = True
            UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.Visible = True
        Else
            ' The else branch only hides the admin button and the assignment column; it does not
            ' disable the context-menu items enabled above.
            cmdVerwaltung.Visible = False
            dgInv.Columns("colZuw").Visible = False
        End If
    End Sub

    Private Sub InitializeControlState()

        ' Layout is suspended while the panels are reparented so that docking is computed once on
        ' ResumeLayout.
        SuspendLayout()

        Me.ContainerFormMenu.Visible = False

        ' The host window's minimum size is kept 10 pixels wider and 30 taller than the plug-in's
        ' own minimum.
        Me.ContainerForm.MinimumSize = New Size(Me.MinimumSize.Width + 10, Me.MinimumSize.Height + 30)
        Me.ContainerForm.Icon = System.Drawing.Icon.FromHandle(My.Resources.PlugInIcon.GetHicon)

        dgInv.AutoGenerateColumns = False
        TORTERIO.RKVView.CommonUIControls.Tools.DataGridViewServiceProvider.Register(dgInv)

        tabMain.Visible = False
        panNoDataSource.Visible = m_datasource Is Nothing
        panMain.Controls.Add(Me.panNoDataSource)
        panMain.Controls.Add(Me.panList)
        panList.Dock = DockStyle.Fill

        ResumeLayout(True)

        ' panMain is stretched to the form's right and bottom edges after layout resumes.
        panMain.Width = Me.Width - panMain.Left
        panMain.Height = Me.Height - panMain.Top
    End Sub

    '
    'Für die Befüllung der Kataloge (bisher nur Abschließende Namen) im Menü
    '
    Private Sub LoadComboKataloge()
        Try
            Dim dtRefRegister As System.Data.DataTable
            ' Binds the reference table, showing "name" and returning "autoid" as the value. On
            ' error the combo stays unbound and only a message is shown.
            dtRefRegister = TORTERIO.BLL.FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_datasource)
            Me.cmbKataloge.ComboBox.BindingContext = Me.BindingContext
            Me.cmbKataloge.ComboBox.DataSource = dtRefRegister
            Me.cmbKataloge.ComboBox.DisplayMember = "name"
            Me.cmbKataloge.ComboBox.ValueMember = "autoid"
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Befüllen der Kataloge " & ControlChars.NewLine & ex.Message, ex)
        End Try
    End Sub
    Private Sub ContainerFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    End Sub
    Private Sub ActiveProjectChanged(ByVal sender As Object, ByVal e As TORTERIO.XMLStructure.ActiveProjectChangedEventArgs)
        ' A project change rechecks the data source but does not reload the list or the
        ' catalogues.
        CheckDataSource()
    End Sub


    Private Sub LoadIndividuelleTexte()
        Try
            Dim dict As Dictionary(Of String, String)
            ' Each indexer throws if its key is absent. The exception is caught, so later fields
            ' and the tab name stay unset.
            dict = TORTERIO.BLL.FMCommon.GetIndividuelleModulText(m_datasource, Me.ProvidedName)

            p_PlugInUeberschrift = dict("PlugInUeberschrift")
            p_HeaderUeberschrift = dict("HeaderUeberschrift")
            p_KatalogUeberschrift = dict("KatalogUeberschrift")
            p_KatalogSpalte2 = dict("KatalogSpalte2")
            p_Rechtsregister = dict("Rechtsregister")

            TORTERIO.PlugInLib.PlugInManager.Instance.PlugIns(GetType(UwmMain).FullName).TabName = p_PlugInUeberschrift

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Texte " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadIndividuelleTexteBeimLaden()
        Try
            m_Header.Title = p_HeaderUeberschrift
            cmsKorrQuittierung.Text = "Korrektur Quittierung (" & p_Rechtsregister & ")"
            chkAnzeige.Text = "Katalog/" & p_Rechtsregister & " vorh."
            dgInv.Columns("colRefRegister").HeaderText = p_Rechtsregister
            ' The width is the measured caption plus 20 pixels of padding.
            cmdRechtsregister.Text = p_Rechtsregister & "definition verwalten"
            cmdRechtsregister.Width = CInt(MeasureString(Me.cmdRechtsregister).Width + 20)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Befüllen der Texte " & ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Measures on a 1x1 bitmap with a font rebuilt from name and size only, so bold or italic
    ''' styles are ignored. The font, bitmap and graphics are disposed before returning.
    ''' </summary>
    Public Shared Function MeasureString(ByVal Control As System.Windows.Forms.Button) As SizeF
        Dim fn As New System.Drawing.Font(Control.Font.Name, Control.Font.Size)
        Dim bmp As New Bitmap(1, 1)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim sf As SizeF = g.MeasureString(Control.Text, fn)

        g.Dispose()
        bmp.Dispose()
        fn.Dispose()
        Return sf
    End Function


    Private Sub LoadBerechtigung()
        Try
            ' The import item is hidden for group levels above 100; levels of 100 or less keep its
            ' designed visibility.
            If m_SecPolicy.GroupLevel > 100 Then
                Me.ImportRechtsregister2017ToolStripMenuItem.Visible = False
            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Berechtigung " & ControlChars.NewLine & ex.Message, ex)
        End Try
    End Sub

    Public Overrides Sub SelectedGraphElementsChanged(ByVal Elements As TORTERIO.TORTERIOCollections.TORTERIOHashArrayList)

    End Sub

    Private Sub UwmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Centres the panel horizontally in panMain and vertically in tpLiegList. For example,
        ' with panMain 800 wide and the panel 300 wide, x is 400 - 150 = 250.
        Me.panNoDataSource.Location = New Point(panMain.Width / 2 - Me.panNoDataSource.Width / 2, tpLiegList.Height / 2 - Me.panNoDataSource.Height / 2)
    End Sub

#Region "Laden Umweltdaten"
    '
    ' Laden der Liegenschaften mit Kopiedaten und Anzahl der eingetragenen Objekte im Umwelt-Berichtszeitraum
    '
    Private Sub LoadData()
        Try
            Dim query As String = ""
            ' Each row starts with an unselected flag and an id. Rows come from the union of
            ' property ids and object ids, which are built as liegid + "-" + objid, for example
            ' "123456-01".
            query &= "select 0 as [selected],uni.rkv_id,liegx.objekttyp," & vbNewLine
            query &= "  case  when LEN(obj.bez) = 0 or obj.BEZ is null then" & vbNewLine
            ' Without an object name, the location is the property's unit name and address. With
            ' one, the object's name, street and house number are used with the property's
            ' postcode and town.
            query &= " liegx.wirtschaftskoerper + ', ' + LTrim(RTrim(IsNull(liegx.strasse,'') + ' ' + IsNull(liegx.hausnr,'') + ', '+ IsNull(liegx.plz,'') + ' ' + IsNull(liegX.Ort,''))) else " & vbNewLine
            query &= "liegx.wirtschaftskoerper + ', '+ obj.bez + ', ' + LTrim(RTrim(IsNull(obj.strasse,'') + ' ' + IsNull(obj.hausnr,'') + ', '+ IsNull(liegx.plz,'') + ' ' + IsNull(liegX.Ort,'')  )) end as standort," & vbNewLine
            ' Counts of non-deleted definitions with berid 2 and 200, with a missing count shown
            ' as 0.
            query &= "case when xx.anz is null then 0 else xx.anz end as anz, "
            query &= " case when yy.anz is null then 0 else yy.anz end as anzRegister"
            query &= " from (" & vbTab & "select liegid as rkv_id from t_liegenschaft" & vbNewLine
            query &= vbTab & vbTab & "union" & vbNewLine
            query &= vbTab & vbTab & "select liegid +'-' + [objid] as rkv_id from t_objekt" & vbNewLine
            query &= ") as uni" & vbNewLine
            query &= "left join t_liegenschaft as lieg on uni.rkv_id=lieg.liegid" & vbNewLine
            ' left(rkv_id,6) maps an object id such as "123456-01" back to its property "123456"
            ' for the unit name, postcode and town.
            query &= "left join t_liegenschaft as liegX on left(uni.rkv_id,6)=liegx.liegid" & vbNewLine
            query &= "left join t_objekt as obj on uni.rkv_id=(obj.liegid + '-' + obj.objid)" & vbNewLine
            query &= "left join" & vbNewLine
            query &= "( select liegid as rkv_id,count(liegid) as anz from T_UMW_DEFINITIONEN where berid=2 and (status is null or status <> 'del') group by LiegID   ) as xx" & vbNewLine
            query &= " on uni.rkv_id=xx.rkv_id " & vbNewLine
            query &= "left join" & vbNewLine
            query &= "( select liegid as rkv_id,count(liegid) as anz from T_UMW_DEFINITIONEN where berid=200 and (status is null or status <> 'del')  group by LiegID ) as yy " & vbNewLine
            query &= " on uni.rkv_id=yy.rkv_id " & vbNewLine
            ' lieg is joined on the full id, so object rows match no lieg row and always pass. The
            ' condition only drops property rows that have Aufgelassen set.
            query &= "  where lieg.Aufgelassen is null" & vbNewLine

            If chkAnzeige.Checked Then
                ' When checked, only rows with at least one definition of either kind remain.
                query &= "  and (xx.anz > 0 or yy.anz > 0) " & vbNewLine
            End If
            query &= "order by standort"

            m_ObjList = m_datasource.RunQuery(query)

            ' Readers at level 100 or lower see every row. Other readers keep only the rows whose
            ' id-specific policy allows reading.
            If m_SecPolicy.AllowRead AndAlso
               Not m_SecPolicy.GroupLevel > 100 Then
                'Nur hier oberste Ebene lesen (Ich darf alles sehen)
            Else
                If m_SecPolicy.AllowRead Then
                    ' Rows are collected first and removed afterwards, because removing while
                    ' iterating the Rows collection would throw.
                    Dim hiddenRows As New ArrayList
                    For Each row As DataRow In m_ObjList.Rows
                        Try
                            Dim secPolicy As DRARALIOSecurityPolicy = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend(ProvidedName, row("RKV_ID"))
                            If secPolicy.AllowRead Then
                            Else
                                hiddenRows.Add(row)
                            End If

                        Catch ex As Exception
                            ' A row whose policy lookup fails is hidden rather than shown.
                            hiddenRows.Add(row)
                        End Try
                    Next
                    For Each row As DataRow In hiddenRows
                        m_ObjList.Rows.Remove(row)
                    Next
                End If
            End If


            FillList(txtFilter.Text, True)

        Catch ex As Exception
            ' After the message box, the full exception text is copied to the clipboard and then
            ' shown again.
            MsgBox("Fehler beim Laden der Umweltdaten!" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Fehler...")
            TORTERIO.Utilites.Clipboard.SetText(ex.ToString)
            MsgBox(ex.ToString)
        End Try

    End Sub

#End Region


End Class
