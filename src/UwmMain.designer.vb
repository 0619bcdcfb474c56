Partial Class UwmMain
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    'Hinweis: Die folgende Prozedur ist für den Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UwmMain))
        Dim TORTERIO_AlternatingRowsDefaultCellStyleDG1 As TORTERIO.TORTERIO_AlternatingRowsDefaultCellStyleDG = New TORTERIO.TORTERIO_AlternatingRowsDefaultCellStyleDG()
        Dim TORTERIO_ColumnHeadersDefaultCellStyleDG1 As TORTERIO.TORTERIO_ColumnHeadersDefaultCellStyleDG = New TORTERIO.TORTERIO_ColumnHeadersDefaultCellStyleDG()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim TORTERIO_RowHeadersDefaultCellStyleDG1 As TORTERIO.TORTERIO_RowHeadersDefaultCellStyleDG = New TORTERIO.TORTERIO_RowHeadersDefaultCellStyleDG()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.toolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.picFilter = New System.Windows.Forms.PictureBox()
        Me.errPro = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.panMain = New System.Windows.Forms.Panel()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tpLiegList = New System.Windows.Forms.TabPage()
        Me.panList = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.cmdRechtsregister = New System.Windows.Forms.Button()
        Me.chkAnzeige = New System.Windows.Forms.CheckBox()
        Me.cmdVerwaltung = New System.Windows.Forms.Button()
        Me.cmsVerwaltung = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsBezeichnungAnpassen = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsKorrBearbeiter = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsKorrQuittierung = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAbschließendeNamen = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuQuittiertBereinigen = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnBearbeiterBereinigen = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbKataloge = New System.Windows.Forms.ToolStripComboBox()
        Me.DatenAktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAktivePers = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuUeberpruefung = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsImportRechtsreg2011 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsImportRechtsreg2012 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuImportRechtsregister2013 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuImportRechtsregister2014 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnProzesseNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuImportRechtsregister2015 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuImportRechtsregister2016 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAnlagenSynch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportRechtsregister2017ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportRechtsregister2019ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DRARALIOBereinigungBearbeiterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportRechtsregister2020ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportRechtsregister2021ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdCopyJahr = New System.Windows.Forms.Button()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.dgInv = New TORTERIO.TORTERIO_DataGridView()
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colInventarnr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAnlage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBezeichnung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAnz = New TORTERIO.TORTERIO_LinkColumn()
        Me.colRefRegister = New TORTERIO.TORTERIO_LinkColumn()
        Me.colZuw = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colSpan = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmnuKU = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.tpDesign = New System.Windows.Forms.TabPage()
        Me.panNoDataSource = New System.Windows.Forms.Panel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.hlp = New TORTERIO.BLL.TORTERIOHelpProvider()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewLinkColumn1 = New TORTERIO.TORTERIO_LinkColumn()
        Me.DataGridViewLinkColumn2 = New TORTERIO.TORTERIO_LinkColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.picFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errPro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panMain.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tpLiegList.SuspendLayout()
        Me.panList.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.cmsVerwaltung.SuspendLayout()
        CType(Me.dgInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuKU.SuspendLayout()
        Me.tpDesign.SuspendLayout()
        Me.panNoDataSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolTipMain
        '
        Me.toolTipMain.AutoPopDelay = 5000
        Me.toolTipMain.InitialDelay = 300
        Me.toolTipMain.ReshowDelay = 100
        '
        'picFilter
        '
        Me.picFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picFilter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.picFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFilter.Image = CType(resources.GetObject("picFilter.Image"), System.Drawing.Image)
        Me.picFilter.Location = New System.Drawing.Point(954, 3)
        Me.picFilter.Name = "picFilter"
        Me.picFilter.Size = New System.Drawing.Size(22, 22)
        Me.picFilter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFilter.TabIndex = 18
        Me.picFilter.TabStop = False
        Me.toolTipMain.SetToolTip(Me.picFilter, "Suche wiederholen")
        '
        'errPro
        '
        Me.errPro.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errPro.ContainerControl = Me
        '
        'panMain
        '
        Me.panMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panMain.BackColor = System.Drawing.Color.Transparent
        Me.panMain.Controls.Add(Me.tabMain)
        Me.panMain.Location = New System.Drawing.Point(3, 66)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(1203, 556)
        Me.panMain.TabIndex = 6
        '
        'tabMain
        '
        Me.tabMain.AllowDrop = True
        Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.Add(Me.tpLiegList)
        Me.tabMain.Controls.Add(Me.tpDesign)
        Me.tabMain.Location = New System.Drawing.Point(3, 3)
        Me.tabMain.Multiline = True
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(1197, 550)
        Me.tabMain.TabIndex = 3
        '
        'tpLiegList
        '
        Me.tpLiegList.Controls.Add(Me.panList)
        Me.tpLiegList.Location = New System.Drawing.Point(4, 22)
        Me.tpLiegList.Name = "tpLiegList"
        Me.tpLiegList.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLiegList.Size = New System.Drawing.Size(1189, 524)
        Me.tpLiegList.TabIndex = 0
        Me.tpLiegList.Text = "Liegenschaften"
        Me.tpLiegList.UseVisualStyleBackColor = True
        '
        'panList
        '
        Me.panList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panList.Controls.Add(Me.FlowLayoutPanel1)
        Me.panList.Controls.Add(Me.cmdCopyJahr)
        Me.panList.Controls.Add(Me.cmdImport)
        Me.panList.Controls.Add(Me.lblFilter)
        Me.panList.Controls.Add(Me.dgInv)
        Me.panList.Location = New System.Drawing.Point(6, 6)
        Me.panList.Name = "panList"
        Me.panList.Size = New System.Drawing.Size(1177, 512)
        Me.panList.TabIndex = 19
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.picFilter)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtFilter)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdRechtsregister)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkAnzeige)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdVerwaltung)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(195, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(979, 31)
        Me.FlowLayoutPanel1.TabIndex = 26
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilter.ForeColor = System.Drawing.Color.Gray
        Me.txtFilter.Location = New System.Drawing.Point(766, 3)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(182, 22)
        Me.txtFilter.TabIndex = 16
        Me.txtFilter.Text = "Suchtext hier eingeben..."
        '
        'cmdRechtsregister
        '
        Me.cmdRechtsregister.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRechtsregister.Location = New System.Drawing.Point(583, 3)
        Me.cmdRechtsregister.Name = "cmdRechtsregister"
        Me.cmdRechtsregister.Size = New System.Drawing.Size(177, 23)
        Me.cmdRechtsregister.TabIndex = 19
        Me.cmdRechtsregister.Text = "Rechtsregisterdef. verwalten"
        Me.cmdRechtsregister.UseVisualStyleBackColor = True
        '
        'chkAnzeige
        '
        Me.chkAnzeige.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAnzeige.AutoSize = True
        Me.chkAnzeige.Checked = True
        Me.chkAnzeige.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAnzeige.Location = New System.Drawing.Point(483, 7)
        Me.chkAnzeige.Margin = New System.Windows.Forms.Padding(3, 7, 3, 3)
        Me.chkAnzeige.Name = "chkAnzeige"
        Me.chkAnzeige.Size = New System.Drawing.Size(94, 17)
        Me.chkAnzeige.TabIndex = 22
        Me.chkAnzeige.Text = "Katalog/ vorh."
        Me.chkAnzeige.UseVisualStyleBackColor = True
        '
        'cmdVerwaltung
        '
        Me.cmdVerwaltung.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVerwaltung.ContextMenuStrip = Me.cmsVerwaltung
        Me.cmdVerwaltung.Location = New System.Drawing.Point(402, 3)
        Me.cmdVerwaltung.Name = "cmdVerwaltung"
        Me.cmdVerwaltung.Size = New System.Drawing.Size(75, 23)
        Me.cmdVerwaltung.TabIndex = 25
        Me.cmdVerwaltung.Text = "Verwaltung"
        Me.cmdVerwaltung.UseVisualStyleBackColor = True
        '
        'cmsVerwaltung
        '
        Me.cmsVerwaltung.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsBezeichnungAnpassen, Me.cmsKorrBearbeiter, Me.cmsKorrQuittierung, Me.cmnuAbschließendeNamen, Me.cmnuQuittiertBereinigen, Me.cmnBearbeiterBereinigen, Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem, Me.cmnuAktivePers, Me.cmnuUeberpruefung, Me.cmsImportRechtsreg2011, Me.cmsImportRechtsreg2012, Me.cmnuImportRechtsregister2013, Me.cmnuImportRechtsregister2014, Me.cmnProzesseNeu, Me.cmnuImportRechtsregister2015, Me.cmnuImportRechtsregister2016, Me.cmnuAnlagenSynch, Me.ImportRechtsregister2017ToolStripMenuItem, Me.ImportRechtsregister2019ToolStripMenuItem, Me.ImportToolStripMenuItem, Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem, Me.DRARALIOBereinigungBearbeiterToolStripMenuItem, Me.UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem, Me.LORVEMEXImportRechtsregisterToolStripMenuItem, Me.ImportRechtsregister2020ToolStripMenuItem, Me.ImportRechtsregister2021ToolStripMenuItem})
        Me.cmsVerwaltung.Name = "cmsVerwaltung"
        Me.cmsVerwaltung.Size = New System.Drawing.Size(555, 576)
        '
        'cmsBezeichnungAnpassen
        '
        Me.cmsBezeichnungAnpassen.Enabled = False
        Me.cmsBezeichnungAnpassen.Name = "cmsBezeichnungAnpassen"
        Me.cmsBezeichnungAnpassen.Size = New System.Drawing.Size(554, 22)
        Me.cmsBezeichnungAnpassen.Text = "Bezeichnungen anpassen"
        '
        'cmsKorrBearbeiter
        '
        Me.cmsKorrBearbeiter.Enabled = False
        Me.cmsKorrBearbeiter.Name = "cmsKorrBearbeiter"
        Me.cmsKorrBearbeiter.Size = New System.Drawing.Size(554, 22)
        Me.cmsKorrBearbeiter.Text = "Korrektur Bearbeiter"
        Me.cmsKorrBearbeiter.Visible = False
        '
        'cmsKorrQuittierung
        '
        Me.cmsKorrQuittierung.Enabled = False
        Me.cmsKorrQuittierung.Name = "cmsKorrQuittierung"
        Me.cmsKorrQuittierung.Size = New System.Drawing.Size(554, 22)
        Me.cmsKorrQuittierung.Text = "Korrektur Quittierung (Rechtsregister)"
        '
        'cmnuAbschließendeNamen
        '
        Me.cmnuAbschließendeNamen.Enabled = False
        Me.cmnuAbschließendeNamen.Name = "cmnuAbschließendeNamen"
        Me.cmnuAbschließendeNamen.Size = New System.Drawing.Size(554, 22)
        Me.cmnuAbschließendeNamen.Text = "Abschließen fehlende Namen (DRARALIO)"
        Me.cmnuAbschließendeNamen.Visible = False
        '
        'cmnuQuittiertBereinigen
        '
        Me.cmnuQuittiertBereinigen.Name = "cmnuQuittiertBereinigen"
        Me.cmnuQuittiertBereinigen.Size = New System.Drawing.Size(554, 22)
        Me.cmnuQuittiertBereinigen.Text = "Tabelle T_UMW_QUITTIERT bereinigen"
        '
        'cmnBearbeiterBereinigen
        '
        Me.cmnBearbeiterBereinigen.Name = "cmnBearbeiterBereinigen"
        Me.cmnBearbeiterBereinigen.Size = New System.Drawing.Size(554, 22)
        Me.cmnBearbeiterBereinigen.Text = "T_UMW_QUITTIERT bereinigen (Personen die es nicht mehr(als Bearbeiter gibt) rausl" & _
    "öschen)"
        '
        'UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem
        '
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbKataloge, Me.DatenAktualisierenToolStripMenuItem})
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.Name = "UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem"
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.Text = "Virtuelle Personen Autom. Anlage aktualisieren"
        Me.UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem.Visible = False
        '
        'cmbKataloge
        '
        Me.cmbKataloge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKataloge.Name = "cmbKataloge"
        Me.cmbKataloge.Size = New System.Drawing.Size(280, 23)
        '
        'DatenAktualisierenToolStripMenuItem
        '
        Me.DatenAktualisierenToolStripMenuItem.Name = "DatenAktualisierenToolStripMenuItem"
        Me.DatenAktualisierenToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.DatenAktualisierenToolStripMenuItem.Text = "Daten aktualisieren"
        '
        'cmnuAktivePers
        '
        Me.cmnuAktivePers.Enabled = False
        Me.cmnuAktivePers.Name = "cmnuAktivePers"
        Me.cmnuAktivePers.Size = New System.Drawing.Size(554, 22)
        Me.cmnuAktivePers.Text = "Überprüfung - Personenzuweisungen bearbeiten"
        '
        'cmnuUeberpruefung
        '
        Me.cmnuUeberpruefung.Enabled = False
        Me.cmnuUeberpruefung.Name = "cmnuUeberpruefung"
        Me.cmnuUeberpruefung.Size = New System.Drawing.Size(554, 22)
        Me.cmnuUeberpruefung.Text = "Überprüfung - Änderungen Rechtsregisterdefinition"
        '
        'cmsImportRechtsreg2011
        '
        Me.cmsImportRechtsreg2011.Enabled = False
        Me.cmsImportRechtsreg2011.Name = "cmsImportRechtsreg2011"
        Me.cmsImportRechtsreg2011.Size = New System.Drawing.Size(554, 22)
        Me.cmsImportRechtsreg2011.Text = "Import Rechtsregister 2011"
        Me.cmsImportRechtsreg2011.Visible = False
        '
        'cmsImportRechtsreg2012
        '
        Me.cmsImportRechtsreg2012.Enabled = False
        Me.cmsImportRechtsreg2012.Name = "cmsImportRechtsreg2012"
        Me.cmsImportRechtsreg2012.Size = New System.Drawing.Size(554, 22)
        Me.cmsImportRechtsreg2012.Text = "Import Rechtsregister 2012"
        Me.cmsImportRechtsreg2012.Visible = False
        '
        'cmnuImportRechtsregister2013
        '
        Me.cmnuImportRechtsregister2013.Enabled = False
        Me.cmnuImportRechtsregister2013.Name = "cmnuImportRechtsregister2013"
        Me.cmnuImportRechtsregister2013.Size = New System.Drawing.Size(554, 22)
        Me.cmnuImportRechtsregister2013.Text = "Import Rechtsregister 2013"
        Me.cmnuImportRechtsregister2013.Visible = False
        '
        'cmnuImportRechtsregister2014
        '
        Me.cmnuImportRechtsregister2014.Enabled = False
        Me.cmnuImportRechtsregister2014.Name = "cmnuImportRechtsregister2014"
        Me.cmnuImportRechtsregister2014.Size = New System.Drawing.Size(554, 22)
        Me.cmnuImportRechtsregister2014.Text = "Import Rechtsregister 2014"
        Me.cmnuImportRechtsregister2014.Visible = False
        '
        'cmnProzesseNeu
        '
        Me.cmnProzesseNeu.Enabled = False
        Me.cmnProzesseNeu.Name = "cmnProzesseNeu"
        Me.cmnProzesseNeu.Size = New System.Drawing.Size(554, 22)
        Me.cmnProzesseNeu.Text = "Prozesse neu starten"
        Me.cmnProzesseNeu.Visible = False
        '
        'cmnuImportRechtsregister2015
        '
        Me.cmnuImportRechtsregister2015.Enabled = False
        Me.cmnuImportRechtsregister2015.Name = "cmnuImportRechtsregister2015"
        Me.cmnuImportRechtsregister2015.Size = New System.Drawing.Size(554, 22)
        Me.cmnuImportRechtsregister2015.Text = "Import Rechtsregister 2015"
        Me.cmnuImportRechtsregister2015.Visible = False
        '
        'cmnuImportRechtsregister2016
        '
        Me.cmnuImportRechtsregister2016.Enabled = False
        Me.cmnuImportRechtsregister2016.Name = "cmnuImportRechtsregister2016"
        Me.cmnuImportRechtsregister2016.Size = New System.Drawing.Size(554, 22)
        Me.cmnuImportRechtsregister2016.Text = "Import Rechtsregister 2016"
        Me.cmnuImportRechtsregister2016.Visible = False
        '
        'cmnuAnlagenSynch
        '
        Me.cmnuAnlagenSynch.Name = "cmnuAnlagenSynch"
        Me.cmnuAnlagenSynch.Size = New System.Drawing.Size(554, 22)
        Me.cmnuAnlagenSynch.Text = "Punkte aus dem Anlagenmanagement synchronisieren"
        '
        'ImportRechtsregister2017ToolStripMenuItem
        '
        Me.ImportRechtsregister2017ToolStripMenuItem.Enabled = False
        Me.ImportRechtsregister2017ToolStripMenuItem.Name = "ImportRechtsregister2017ToolStripMenuItem"
        Me.ImportRechtsregister2017ToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.ImportRechtsregister2017ToolStripMenuItem.Text = "Import Rechtsregister 2017"
        Me.ImportRechtsregister2017ToolStripMenuItem.Visible = False
        '
        'ImportRechtsregister2019ToolStripMenuItem
        '
        Me.ImportRechtsregister2019ToolStripMenuItem.Enabled = False
        Me.ImportRechtsregister2019ToolStripMenuItem.Name = "ImportRechtsregister2019ToolStripMenuItem"
        Me.ImportRechtsregister2019ToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.ImportRechtsregister2019ToolStripMenuItem.Text = "Import Rechtsregister 2019"
        Me.ImportRechtsregister2019ToolStripMenuItem.Visible = False
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Enabled = False
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.ImportToolStripMenuItem.Text = "Anlegen/Import Objektverantwortliche zu einer Liegenschaft DRARALIO"
        Me.ImportToolStripMenuItem.Visible = False
        '
        'UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem
        '
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Enabled = False
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Name = "UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem"
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Text = "DRARALIO Umwandlung VP auf VPA für die Rechtsregisterdef. 2018"
        Me.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Visible = False
        '
        'DRARALIOBereinigungBearbeiterToolStripMenuItem
        '
        Me.DRARALIOBereinigungBearbeiterToolStripMenuItem.Name = "DRARALIOBereinigungBearbeiterToolStripMenuItem"
        Me.DRARALIOBereinigungBearbeiterToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.DRARALIOBereinigungBearbeiterToolStripMenuItem.Text = "Bereinigung - Bearbeiter/Verantwortung wenn doppelte Einräge"
        '
        'UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem
        '
        Me.UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem.Name = "UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem"
        Me.UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem.Text = "Überprüfung - doppelte Einträge - Bearbeiter und Verantwortung"
        '
        'LORVEMEXImportRechtsregisterToolStripMenuItem
        '
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem.Enabled = False
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem.Name = "LORVEMEXImportRechtsregisterToolStripMenuItem"
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem.Text = "LORVEMEX - ImportRechtsregister"
        Me.LORVEMEXImportRechtsregisterToolStripMenuItem.Visible = False
        '
        'ImportRechtsregister2020ToolStripMenuItem
        '
        Me.ImportRechtsregister2020ToolStripMenuItem.Enabled = False
        Me.ImportRechtsregister2020ToolStripMenuItem.Name = "ImportRechtsregister2020ToolStripMenuItem"
        Me.ImportRechtsregister2020ToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.ImportRechtsregister2020ToolStripMenuItem.Text = "Import Rechtsregister 2020"
        Me.ImportRechtsregister2020ToolStripMenuItem.Visible = False
        '
        'ImportRechtsregister2021ToolStripMenuItem
        '
        Me.ImportRechtsregister2021ToolStripMenuItem.Enabled = False
        Me.ImportRechtsregister2021ToolStripMenuItem.Name = "ImportRechtsregister2021ToolStripMenuItem"
        Me.ImportRechtsregister2021ToolStripMenuItem.Size = New System.Drawing.Size(554, 22)
        Me.ImportRechtsregister2021ToolStripMenuItem.Text = "Import Rechtsregister 2021"
        Me.ImportRechtsregister2021ToolStripMenuItem.Visible = False
        '
        'cmdCopyJahr
        '
        Me.cmdCopyJahr.Location = New System.Drawing.Point(81, 2)
        Me.cmdCopyJahr.Name = "cmdCopyJahr"
        Me.cmdCopyJahr.Size = New System.Drawing.Size(30, 23)
        Me.cmdCopyJahr.TabIndex = 21
        Me.cmdCopyJahr.Text = "Kopieren Musterwerk"
        Me.cmdCopyJahr.UseVisualStyleBackColor = True
        Me.cmdCopyJahr.Visible = False
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.Location = New System.Drawing.Point(164, 3)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(25, 23)
        Me.cmdImport.TabIndex = 20
        Me.cmdImport.Text = "Import neue Struktur"
        Me.cmdImport.UseVisualStyleBackColor = True
        Me.cmdImport.Visible = False
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilter.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblFilter.Location = New System.Drawing.Point(3, 7)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(46, 15)
        Me.lblFilter.TabIndex = 17
        Me.lblFilter.Text = "Anzahl"
        '
        'dgInv
        '
        Me.dgInv.AllowUserToAddRows = False
        Me.dgInv.AllowUserToDeleteRows = False
        TORTERIO_AlternatingRowsDefaultCellStyleDG1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        TORTERIO_AlternatingRowsDefaultCellStyleDG1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(255, Byte), Integer))
        TORTERIO_AlternatingRowsDefaultCellStyleDG1.SelectionForeColor = System.Drawing.Color.White
        Me.dgInv.AlternatingRowsDefaultCellStyle = TORTERIO_AlternatingRowsDefaultCellStyleDG1
        Me.dgInv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgInv.BackgroundColor = System.Drawing.Color.White
        Me.dgInv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgInv.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgInv.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        TORTERIO_ColumnHeadersDefaultCellStyleDG1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgInv.ColumnHeadersDefaultCellStyle = TORTERIO_ColumnHeadersDefaultCellStyleDG1
        Me.dgInv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgInv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.colInventarnr, Me.colAnlage, Me.colBezeichnung, Me.colAnz, Me.colRefRegister, Me.colZuw, Me.colSpan})
        Me.dgInv.ContextMenuStrip = Me.cmnuKU
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgInv.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgInv.EnableHeadersVisualStyles = False
        Me.dgInv.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.dgInv.GridColor = System.Drawing.Color.White
        Me.dgInv.Location = New System.Drawing.Point(0, 36)
        Me.dgInv.MultiSelect = False
        Me.dgInv.Name = "dgInv"
        Me.dgInv.ReadOnly = True
        TORTERIO_RowHeadersDefaultCellStyleDG1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        TORTERIO_RowHeadersDefaultCellStyleDG1.BackColor = System.Drawing.Color.White
        TORTERIO_RowHeadersDefaultCellStyleDG1.Font = New System.Drawing.Font("Arial", 9.0!)
        TORTERIO_RowHeadersDefaultCellStyleDG1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(32, Byte), Integer))
        TORTERIO_RowHeadersDefaultCellStyleDG1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(255, Byte), Integer))
        TORTERIO_RowHeadersDefaultCellStyleDG1.SelectionForeColor = System.Drawing.Color.White
        TORTERIO_RowHeadersDefaultCellStyleDG1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgInv.RowHeadersDefaultCellStyle = TORTERIO_RowHeadersDefaultCellStyleDG1
        Me.dgInv.RowHeadersVisible = False
        Me.dgInv.RowHeadersWidth = 25
        Me.dgInv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgInv.Size = New System.Drawing.Size(1174, 476)
        Me.dgInv.TabIndex = 0
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "SELECTED"
        Me.colSelected.HeaderText = ""
        Me.colSelected.Name = "colSelected"
        Me.colSelected.ReadOnly = True
        Me.colSelected.Width = 30
        '
        'colInventarnr
        '
        Me.colInventarnr.DataPropertyName = "rkv_id"
        Me.colInventarnr.HeaderText = "RKV Id"
        Me.colInventarnr.Name = "colInventarnr"
        Me.colInventarnr.ReadOnly = True
        Me.colInventarnr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colInventarnr.Width = 75
        '
        'colAnlage
        '
        Me.colAnlage.DataPropertyName = "objekttyp"
        Me.colAnlage.HeaderText = "Objekttyp"
        Me.colAnlage.Name = "colAnlage"
        Me.colAnlage.ReadOnly = True
        Me.colAnlage.Width = 150
        '
        'colBezeichnung
        '
        Me.colBezeichnung.DataPropertyName = "standort"
        DataGridViewCellStyle7.Format = "N0"
        DataGridViewCellStyle7.NullValue = "0"
        Me.colBezeichnung.DefaultCellStyle = DataGridViewCellStyle7
        Me.colBezeichnung.HeaderText = "Standort"
        Me.colBezeichnung.Name = "colBezeichnung"
        Me.colBezeichnung.ReadOnly = True
        Me.colBezeichnung.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colBezeichnung.Width = 430
        '
        'colAnz
        '
        Me.colAnz.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.colAnz.DataPropertyName = "ANZ"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colAnz.DefaultCellStyle = DataGridViewCellStyle8
        Me.colAnz.HeaderText = "Kataloge"
        Me.colAnz.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colAnz.Name = "colAnz"
        Me.colAnz.ReadOnly = True
        Me.colAnz.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colAnz.Width = 90
        '
        'colRefRegister
        '
        Me.colRefRegister.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.colRefRegister.DataPropertyName = "anzRegister"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colRefRegister.DefaultCellStyle = DataGridViewCellStyle11
        Me.colRefRegister.HeaderText = "Rechtsregister"
        Me.colRefRegister.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colRefRegister.Name = "colRefRegister"
        Me.colRefRegister.ReadOnly = True
        Me.colRefRegister.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colRefRegister.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colZuw
        '
        Me.colZuw.HeaderText = ""
        Me.colZuw.Image = CType(resources.GetObject("colZuw.Image"), System.Drawing.Image)
        Me.colZuw.Name = "colZuw"
        Me.colZuw.ReadOnly = True
        Me.colZuw.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colZuw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colSpan
        '
        Me.colSpan.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colSpan.HeaderText = ""
        Me.colSpan.Name = "colSpan"
        Me.colSpan.ReadOnly = True
        '
        'cmnuKU
        '
        Me.cmnuKU.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectAll, Me.mnuDeselectAll, Me.mnuInvert})
        Me.cmnuKU.Name = "cmnuKU"
        Me.cmnuKU.Size = New System.Drawing.Size(177, 70)
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Size = New System.Drawing.Size(176, 22)
        Me.mnuSelectAll.Text = "Alle wählen"
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(176, 22)
        Me.mnuDeselectAll.Text = "Keine wählen"
        '
        'mnuInvert
        '
        Me.mnuInvert.Name = "mnuInvert"
        Me.mnuInvert.Size = New System.Drawing.Size(176, 22)
        Me.mnuInvert.Text = "Auswahl umkehren"
        '
        'tpDesign
        '
        Me.tpDesign.Controls.Add(Me.panNoDataSource)
        Me.tpDesign.Location = New System.Drawing.Point(4, 22)
        Me.tpDesign.Name = "tpDesign"
        Me.tpDesign.Size = New System.Drawing.Size(1189, 524)
        Me.tpDesign.TabIndex = 3
        Me.tpDesign.Text = "Design"
        Me.tpDesign.UseVisualStyleBackColor = True
        '
        'panNoDataSource
        '
        Me.panNoDataSource.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panNoDataSource.Controls.Add(Me.Label38)
        Me.panNoDataSource.Location = New System.Drawing.Point(18, 15)
        Me.panNoDataSource.Name = "panNoDataSource"
        Me.panNoDataSource.Size = New System.Drawing.Size(576, 56)
        Me.panNoDataSource.TabIndex = 7
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.Firebrick
        Me.Label38.Location = New System.Drawing.Point(10, 5)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(557, 46)
        Me.Label38.TabIndex = 1
        Me.Label38.Text = "In dem aktivem Projekt konnte leider keine entsprechende " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Datenquelle gefunden werd" & _
    "en! "
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(1217, 60)
        Me.panTop.TabIndex = 7
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "SELECTED"
        Me.DataGridViewCheckBoxColumn1.HeaderText = ""
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Width = 30
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "rkv_id"
        Me.DataGridViewTextBoxColumn1.HeaderText = "RKV Id"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.Width = 75
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "objekttyp"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Objekttyp"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "standort"
        DataGridViewCellStyle12.Format = "N0"
        DataGridViewCellStyle12.NullValue = "0"
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewTextBoxColumn3.HeaderText = "Standort"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.Width = 430
        '
        'DataGridViewLinkColumn1
        '
        Me.DataGridViewLinkColumn1.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DataGridViewLinkColumn1.DataPropertyName = "ANZ"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewLinkColumn1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewLinkColumn1.HeaderText = "Kataloge"
        Me.DataGridViewLinkColumn1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.DataGridViewLinkColumn1.Name = "DataGridViewLinkColumn1"
        Me.DataGridViewLinkColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewLinkColumn1.Width = 90
        '
        'DataGridViewLinkColumn2
        '
        Me.DataGridViewLinkColumn2.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DataGridViewLinkColumn2.DataPropertyName = "anzRegister"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewLinkColumn2.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewLinkColumn2.HeaderText = "Rechtsregister"
        Me.DataGridViewLinkColumn2.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.DataGridViewLinkColumn2.Name = "DataGridViewLinkColumn2"
        Me.DataGridViewLinkColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewLinkColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "Web Link"
        Me.DataGridViewImageColumn1.Image = CType(resources.GetObject("DataGridViewImageColumn1.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.ReadOnly = True
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn4.HeaderText = ""
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'UwmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.panMain)
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "UwmMain"
        Me.Size = New System.Drawing.Size(1217, 625)
        CType(Me.picFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errPro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panMain.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tpLiegList.ResumeLayout(False)
        Me.panList.ResumeLayout(False)
        Me.panList.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.cmsVerwaltung.ResumeLayout(False)
        CType(Me.dgInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuKU.ResumeLayout(False)
        Me.tpDesign.ResumeLayout(False)
        Me.panNoDataSource.ResumeLayout(False)
        Me.panNoDataSource.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
