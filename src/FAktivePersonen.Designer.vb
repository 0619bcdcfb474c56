<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAktivePersonen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FAktivePersonen))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgStammdaten = New ISH.TORTERIO_DataGridView()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmbRechtsregdef = New System.Windows.Forms.ComboBox()
        Me.cmdAuswertung = New System.Windows.Forms.Button()
        Me.chkShowAktive = New System.Windows.Forms.CheckBox()
        Me.chkEintraegeOhnePers = New System.Windows.Forms.CheckBox()
        Me.lbAnzahl = New System.Windows.Forms.Label()
        Me.DataGridFilterBox1 = New ISH.DataGridFilterBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdZuweisungDurchfuehren = New System.Windows.Forms.Button()
        Me.cmbPerstyp = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdObjManInt = New System.Windows.Forms.Button()
        Me.tbErsetzenDurch = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLiegenschaften = New System.Windows.Forms.ComboBox()
        Me.cmbVorh = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbRechtsregisterErsetzen = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgStammdaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.27702!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 87.72298!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.dgStammdaten, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1383, 451)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Rechtsregisterdef."
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = ISH.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel2, 2)
        Me.Panel2.Location = New System.Drawing.Point(3, 33)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1377, 3)
        Me.Panel2.TabIndex = 34
        '
        'dgStammdaten
        '
        Me.dgStammdaten.AllowUserToAddRows = false
        Me.dgStammdaten.AllowUserToDeleteRows = false
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.Cornsilk
        Me.dgStammdaten.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgStammdaten.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgStammdaten.BackgroundColor = System.Drawing.Color.White
        Me.dgStammdaten.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(252,Byte),Integer), CType(CType(185,Byte),Integer), CType(CType(151,Byte),Integer))
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252,Byte),Integer), CType(CType(185,Byte),Integer), CType(CType(151,Byte),Integer))
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgStammdaten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.dgStammdaten, 2)
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgStammdaten.EnableHeadersVisualStyles = false
        Me.dgStammdaten.Location = New System.Drawing.Point(0, 40)
        Me.dgStammdaten.Margin = New System.Windows.Forms.Padding(0)
        Me.dgStammdaten.MultiSelect = false
        Me.dgStammdaten.Name = "dgStammdaten"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgStammdaten.RowHeadersWidth = 25
        Me.dgStammdaten.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgStammdaten.ShowEditingIcon = false
        Me.dgStammdaten.Size = New System.Drawing.Size(1383, 341)
        Me.dgStammdaten.TabIndex = 24
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.cmbRechtsregdef)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdAuswertung)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkShowAktive)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkEintraegeOhnePers)
        Me.FlowLayoutPanel2.Controls.Add(Me.lbAnzahl)
        Me.FlowLayoutPanel2.Controls.Add(Me.DataGridFilterBox1)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(169, 0)
        Me.FlowLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(1214, 30)
        Me.FlowLayoutPanel2.TabIndex = 35
        '
        'cmbRechtsregdef
        '
        Me.cmbRechtsregdef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRechtsregdef.FormattingEnabled = true
        Me.cmbRechtsregdef.Location = New System.Drawing.Point(3, 3)
        Me.cmbRechtsregdef.Name = "cmbRechtsregdef"
        Me.cmbRechtsregdef.Size = New System.Drawing.Size(278, 21)
        Me.cmbRechtsregdef.TabIndex = 0
        '
        'cmdAuswertung
        '
        Me.cmdAuswertung.Location = New System.Drawing.Point(287, 3)
        Me.cmdAuswertung.Name = "cmdAuswertung"
        Me.cmdAuswertung.Size = New System.Drawing.Size(120, 23)
        Me.cmdAuswertung.TabIndex = 1
        Me.cmdAuswertung.Text = "Auswertung starten"
        Me.cmdAuswertung.UseVisualStyleBackColor = true
        '
        'chkShowAktive
        '
        Me.chkShowAktive.AutoSize = true
        Me.chkShowAktive.Location = New System.Drawing.Point(413, 7)
        Me.chkShowAktive.Margin = New System.Windows.Forms.Padding(3, 7, 3, 3)
        Me.chkShowAktive.Name = "chkShowAktive"
        Me.chkShowAktive.Size = New System.Drawing.Size(215, 17)
        Me.chkShowAktive.TabIndex = 58
        Me.chkShowAktive.Text = "Aktive und Inaktive  Personen anzeigen"
        Me.chkShowAktive.UseVisualStyleBackColor = true
        '
        'chkEintraegeOhnePers
        '
        Me.chkEintraegeOhnePers.AutoSize = true
        Me.chkEintraegeOhnePers.Location = New System.Drawing.Point(634, 7)
        Me.chkEintraegeOhnePers.Margin = New System.Windows.Forms.Padding(3, 7, 3, 3)
        Me.chkEintraegeOhnePers.Name = "chkEintraegeOhnePers"
        Me.chkEintraegeOhnePers.Size = New System.Drawing.Size(212, 17)
        Me.chkEintraegeOhnePers.TabIndex = 59
        Me.chkEintraegeOhnePers.Text = "Einträge ohne Perszuweisung anzeigen"
        Me.chkEintraegeOhnePers.UseVisualStyleBackColor = true
        '
        'lbAnzahl
        '
        Me.lbAnzahl.AutoSize = true
        Me.lbAnzahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbAnzahl.Location = New System.Drawing.Point(852, 7)
        Me.lbAnzahl.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lbAnzahl.Name = "lbAnzahl"
        Me.lbAnzahl.Size = New System.Drawing.Size(137, 13)
        Me.lbAnzahl.TabIndex = 57
        Me.lbAnzahl.Text = "keine Daten gefunden!"
        '
        'DataGridFilterBox1
        '
        Me.DataGridFilterBox1.Datagrid = CType(Me.dgStammdaten,System.Windows.Forms.DataGridView)
        Me.DataGridFilterBox1.ExcludeColumns = New String(-1) {}
        Me.DataGridFilterBox1.FilterDelay = 250
        Me.DataGridFilterBox1.FilterLabel = Me.lbAnzahl
        Me.DataGridFilterBox1.FilterPrefix = Nothing
        Me.DataGridFilterBox1.FilterPrefixOr = false
        Me.DataGridFilterBox1.Location = New System.Drawing.Point(995, 3)
        Me.DataGridFilterBox1.ManualFilter = Nothing
        Me.DataGridFilterBox1.ManualFilterOr = false
        Me.DataGridFilterBox1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.DataGridFilterBox1.Name = "DataGridFilterBox1"
        Me.DataGridFilterBox1.SetFiltertext = ""
        Me.DataGridFilterBox1.Size = New System.Drawing.Size(197, 22)
        Me.DataGridFilterBox1.TabIndex = 56
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.FlowLayoutPanel1, 2)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdClose)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdZuweisungDurchfuehren)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbPerstyp)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdObjManInt)
        Me.FlowLayoutPanel1.Controls.Add(Me.tbErsetzenDurch)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label3)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbLiegenschaften)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbVorh)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbRechtsregisterErsetzen)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 384)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(1377, 64)
        Me.FlowLayoutPanel1.TabIndex = 22
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"),System.Drawing.Image)
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClose.Location = New System.Drawing.Point(1298, 3)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(76, 23)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdClose.UseVisualStyleBackColor = true
        '
        'cmdZuweisungDurchfuehren
        '
        Me.cmdZuweisungDurchfuehren.Location = New System.Drawing.Point(1146, 3)
        Me.cmdZuweisungDurchfuehren.Name = "cmdZuweisungDurchfuehren"
        Me.cmdZuweisungDurchfuehren.Size = New System.Drawing.Size(146, 23)
        Me.cmdZuweisungDurchfuehren.TabIndex = 5
        Me.cmdZuweisungDurchfuehren.Text = "Zuweisungen durchführen"
        Me.cmdZuweisungDurchfuehren.UseVisualStyleBackColor = true
        '
        'cmbPerstyp
        '
        Me.cmbPerstyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPerstyp.FormattingEnabled = true
        Me.cmbPerstyp.Location = New System.Drawing.Point(1019, 3)
        Me.cmbPerstyp.Name = "cmbPerstyp"
        Me.cmbPerstyp.Size = New System.Drawing.Size(121, 21)
        Me.cmbPerstyp.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(906, 8)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Welchen Typ ändern"
        '
        'cmdObjManInt
        '
        Me.cmdObjManInt.AutoSize = true
        Me.cmdObjManInt.BackgroundImage = CType(resources.GetObject("cmdObjManInt.BackgroundImage"),System.Drawing.Image)
        Me.cmdObjManInt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdObjManInt.FlatAppearance.BorderSize = 0
        Me.cmdObjManInt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdObjManInt.ImageKey = "(Keine)"
        Me.cmdObjManInt.Location = New System.Drawing.Point(879, 3)
        Me.cmdObjManInt.MinimumSize = New System.Drawing.Size(21, 17)
        Me.cmdObjManInt.Name = "cmdObjManInt"
        Me.cmdObjManInt.Size = New System.Drawing.Size(21, 17)
        Me.cmdObjManInt.TabIndex = 12
        Me.cmdObjManInt.UseVisualStyleBackColor = true
        '
        'tbErsetzenDurch
        '
        Me.tbErsetzenDurch.Location = New System.Drawing.Point(705, 3)
        Me.tbErsetzenDurch.Name = "tbErsetzenDurch"
        Me.tbErsetzenDurch.ReadOnly = true
        Me.tbErsetzenDurch.Size = New System.Drawing.Size(168, 20)
        Me.tbErsetzenDurch.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(586, 8)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "ersetzen durch Person"
        '
        'cmbLiegenschaften
        '
        Me.cmbLiegenschaften.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLiegenschaften.FormattingEnabled = true
        Me.cmbLiegenschaften.Location = New System.Drawing.Point(414, 3)
        Me.cmbLiegenschaften.Name = "cmbLiegenschaften"
        Me.cmbLiegenschaften.Size = New System.Drawing.Size(166, 21)
        Me.cmbLiegenschaften.TabIndex = 16
        '
        'cmbVorh
        '
        Me.cmbVorh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVorh.FormattingEnabled = true
        Me.cmbVorh.Location = New System.Drawing.Point(230, 3)
        Me.cmbVorh.Name = "cmbVorh"
        Me.cmbVorh.Size = New System.Drawing.Size(178, 21)
        Me.cmbVorh.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(145, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "vorh. Personen"
        '
        'cmbRechtsregisterErsetzen
        '
        Me.cmbRechtsregisterErsetzen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRechtsregisterErsetzen.FormattingEnabled = true
        Me.cmbRechtsregisterErsetzen.Location = New System.Drawing.Point(1164, 32)
        Me.cmbRechtsregisterErsetzen.Name = "cmbRechtsregisterErsetzen"
        Me.cmbRechtsregisterErsetzen.Size = New System.Drawing.Size(210, 21)
        Me.cmbRechtsregisterErsetzen.TabIndex = 13
        '
        'FAktivePersonen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1383, 451)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FAktivePersonen"
        Me.Text = "Personenzuweisungen bearbeiten"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.TableLayoutPanel1.PerformLayout
        CType(Me.dgStammdaten,System.ComponentModel.ISupportInitialize).EndInit
        Me.FlowLayoutPanel2.ResumeLayout(false)
        Me.FlowLayoutPanel2.PerformLayout
        Me.FlowLayoutPanel1.ResumeLayout(false)
        Me.FlowLayoutPanel1.PerformLayout
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents cmbRechtsregdef As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdClose As Button
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents dgStammdaten As ISH.TORTERIO_DataGridView
    Friend WithEvents Panel2 As Panel
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents cmdAuswertung As System.Windows.Forms.Button
    Friend WithEvents lbAnzahl As System.Windows.Forms.Label
    Friend WithEvents DataGridFilterBox1 As ISH.DataGridFilterBox
    Friend WithEvents cmdZuweisungDurchfuehren As System.Windows.Forms.Button
    Friend WithEvents tbErsetzenDurch As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbVorh As ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdObjManInt As Button
    Friend WithEvents cmbRechtsregisterErsetzen As ComboBox
    Friend WithEvents chkShowAktive As CheckBox
    Friend WithEvents cmbPerstyp As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents chkEintraegeOhnePers As CheckBox
    Friend WithEvents cmbLiegenschaften As ComboBox
End Class
