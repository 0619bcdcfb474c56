<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FItemFaerbung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FItemFaerbung))
        Me.cmbFromDef = New System.Windows.Forms.ComboBox()
        Me.dgZuweisung = New TORTERIO.TORTERIO_DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.colUnterscheidung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colItemNr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colParagraph = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRelVerpf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAutoid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOgrp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUgrp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOgrpID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUgrpID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colColorName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colARGB = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchlagwort = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colDelete = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridFilterBox1 = New TORTERIO.DataGridFilterBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbFromDef
        '
        Me.cmbFromDef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromDef.FormattingEnabled = True
        Me.cmbFromDef.Location = New System.Drawing.Point(134, 15)
        Me.cmbFromDef.Name = "cmbFromDef"
        Me.cmbFromDef.Size = New System.Drawing.Size(419, 21)
        Me.cmbFromDef.TabIndex = 1
        '
        'dgZuweisung
        '
        Me.dgZuweisung.AllowUserToAddRows = False
        Me.dgZuweisung.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.dgZuweisung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgZuweisung.BackgroundColor = System.Drawing.Color.White
        Me.dgZuweisung.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuweisung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgZuweisung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUnterscheidung, Me.colName, Me.colItemNr, Me.colParagraph, Me.colRelVerpf, Me.colAutoid, Me.colOgrp, Me.colUgrp, Me.colOgrpID, Me.colUgrpID, Me.colColorName, Me.colARGB, Me.colSchlagwort, Me.colDelete})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgZuweisung.EnableHeadersVisualStyles = False
        Me.dgZuweisung.Location = New System.Drawing.Point(12, 43)
        Me.dgZuweisung.MultiSelect = False
        Me.dgZuweisung.Name = "dgZuweisung"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuweisung.RowHeadersWidth = 25
        Me.dgZuweisung.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgZuweisung.Size = New System.Drawing.Size(1021, 371)
        Me.dgZuweisung.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "keine Daten gefunden!"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(966, 423)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSpeichern.Enabled = False
        Me.cmdSpeichern.Location = New System.Drawing.Point(885, 423)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(75, 23)
        Me.cmdSpeichern.TabIndex = 7
        Me.cmdSpeichern.Text = "Speichern"
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'colUnterscheidung
        '
        Me.colUnterscheidung.DataPropertyName = "unterscheidung"
        Me.colUnterscheidung.HeaderText = ""
        Me.colUnterscheidung.Name = "colUnterscheidung"
        Me.colUnterscheidung.ReadOnly = True
        Me.colUnterscheidung.Width = 20
        '
        'colName
        '
        Me.colName.DataPropertyName = "name"
        Me.colName.HeaderText = "Gruppenname"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        '
        'colItemNr
        '
        Me.colItemNr.DataPropertyName = "Nr"
        Me.colItemNr.HeaderText = "Nr"
        Me.colItemNr.Name = "colItemNr"
        Me.colItemNr.ReadOnly = True
        Me.colItemNr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colItemNr.Width = 75
        '
        'colParagraph
        '
        Me.colParagraph.DataPropertyName = "paragraph"
        Me.colParagraph.HeaderText = "Paragraph"
        Me.colParagraph.Name = "colParagraph"
        Me.colParagraph.ReadOnly = True
        Me.colParagraph.Width = 150
        '
        'colRelVerpf
        '
        Me.colRelVerpf.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colRelVerpf.DataPropertyName = "relevanteVerpflichtung"
        DataGridViewCellStyle5.Format = "N0"
        DataGridViewCellStyle5.NullValue = "0"
        Me.colRelVerpf.DefaultCellStyle = DataGridViewCellStyle5
        Me.colRelVerpf.HeaderText = "Relevante Verpflichtung"
        Me.colRelVerpf.Name = "colRelVerpf"
        Me.colRelVerpf.ReadOnly = True
        Me.colRelVerpf.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'colAutoid
        '
        Me.colAutoid.DataPropertyName = "autoid"
        Me.colAutoid.HeaderText = "Autoid"
        Me.colAutoid.Name = "colAutoid"
        Me.colAutoid.Visible = False
        '
        'colOgrp
        '
        Me.colOgrp.DataPropertyName = "ogrp"
        Me.colOgrp.HeaderText = "Obergruppe"
        Me.colOgrp.Name = "colOgrp"
        Me.colOgrp.Visible = False
        '
        'colUgrp
        '
        Me.colUgrp.DataPropertyName = "ugrp"
        Me.colUgrp.HeaderText = "Untergruppe"
        Me.colUgrp.Name = "colUgrp"
        Me.colUgrp.Visible = False
        '
        'colOgrpID
        '
        Me.colOgrpID.DataPropertyName = "ogrpid"
        Me.colOgrpID.HeaderText = "OgrpID"
        Me.colOgrpID.Name = "colOgrpID"
        Me.colOgrpID.Visible = False
        '
        'colUgrpID
        '
        Me.colUgrpID.DataPropertyName = "ugrpid"
        Me.colUgrpID.HeaderText = "Ugrpid"
        Me.colUgrpID.Name = "colUgrpID"
        Me.colUgrpID.Visible = False
        '
        'colColorName
        '
        Me.colColorName.DataPropertyName = "itemcolor"
        Me.colColorName.HeaderText = "Farbe"
        Me.colColorName.Name = "colColorName"
        Me.colColorName.ReadOnly = True
        '
        'colARGB
        '
        Me.colARGB.DataPropertyName = "ARGB"
        Me.colARGB.HeaderText = "ARGB"
        Me.colARGB.Name = "colARGB"
        Me.colARGB.Visible = False
        '
        'colSchlagwort
        '
        Me.colSchlagwort.HeaderText = "Schlagwort"
        Me.colSchlagwort.Name = "colSchlagwort"
        Me.colSchlagwort.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSchlagwort.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colDelete
        '
        Me.colDelete.HeaderText = ""
        Me.colDelete.Image = CType(resources.GetObject("colDelete.Image"), System.Drawing.Image)
        Me.colDelete.Name = "colDelete"
        Me.colDelete.ToolTipText = "Zuweisung entfernen"
        Me.colDelete.Width = 25
        '
        'DataGridFilterBox1
        '
        Me.DataGridFilterBox1.Datagrid = Me.dgZuweisung
        Me.DataGridFilterBox1.ExcludeColumns = New String(-1) {}
        Me.DataGridFilterBox1.FilterDelay = 250
        Me.DataGridFilterBox1.FilterLabel = Me.Label1
        Me.DataGridFilterBox1.FilterPrefix = Nothing
        Me.DataGridFilterBox1.FilterPrefixOr = False
        Me.DataGridFilterBox1.Location = New System.Drawing.Point(218, 3)
        Me.DataGridFilterBox1.ManualFilter = Nothing
        Me.DataGridFilterBox1.ManualFilterOr = False
        Me.DataGridFilterBox1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.DataGridFilterBox1.Name = "DataGridFilterBox1"
        Me.DataGridFilterBox1.SetFiltertext = "Suchtext hier eingeben..."
        Me.DataGridFilterBox1.Size = New System.Drawing.Size(197, 22)
        Me.DataGridFilterBox1.TabIndex = 8
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.DataGridFilterBox1)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(615, 12)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(418, 28)
        Me.FlowLayoutPanel1.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(173, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Label1"
        '
        'FItemFaerbung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1045, 448)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgZuweisung)
        Me.Controls.Add(Me.cmbFromDef)
        Me.Name = "FItemFaerbung"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Farbauswahl"
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbFromDef As ComboBox
    Friend WithEvents dgZuweisung As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents Label2 As Label
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSpeichern As Button
    Friend WithEvents colUnterscheidung As DataGridViewTextBoxColumn
    Friend WithEvents colName As DataGridViewTextBoxColumn
    Friend WithEvents colItemNr As DataGridViewTextBoxColumn
    Friend WithEvents colParagraph As DataGridViewTextBoxColumn
    Friend WithEvents colRelVerpf As DataGridViewTextBoxColumn
    Friend WithEvents colAutoid As DataGridViewTextBoxColumn
    Friend WithEvents colOgrp As DataGridViewTextBoxColumn
    Friend WithEvents colUgrp As DataGridViewTextBoxColumn
    Friend WithEvents colOgrpID As DataGridViewTextBoxColumn
    Friend WithEvents colUgrpID As DataGridViewTextBoxColumn
    Friend WithEvents colColorName As DataGridViewTextBoxColumn
    Friend WithEvents colARGB As DataGridViewTextBoxColumn
    Friend WithEvents colSchlagwort As DataGridViewComboBoxColumn
    Friend WithEvents colDelete As DataGridViewImageColumn
    Friend WithEvents DataGridFilterBox1 As TORTERIO.DataGridFilterBox
    Friend WithEvents Label1 As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
End Class
