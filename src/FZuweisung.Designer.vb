<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FZuweisung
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmbToDef = New System.Windows.Forms.ComboBox()
        Me.cmbFromDef = New System.Windows.Forms.ComboBox()
        Me.dgZuweisung = New ISH.TORTERIO_DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdZuweisen = New System.Windows.Forms.Button()
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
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
        Me.colVerpflichtungWie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVerantwortungBemerkung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVerantwortung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBearbeiter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTermin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colErinnerung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbToDef
        '
        Me.cmbToDef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToDef.FormattingEnabled = True
        Me.cmbToDef.Location = New System.Drawing.Point(270, 43)
        Me.cmbToDef.Name = "cmbToDef"
        Me.cmbToDef.Size = New System.Drawing.Size(319, 21)
        Me.cmbToDef.TabIndex = 0
        '
        'cmbFromDef
        '
        Me.cmbFromDef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromDef.FormattingEnabled = True
        Me.cmbFromDef.Location = New System.Drawing.Point(270, 16)
        Me.cmbFromDef.Name = "cmbFromDef"
        Me.cmbFromDef.Size = New System.Drawing.Size(319, 21)
        Me.cmbFromDef.TabIndex = 1
        '
        'dgZuweisung
        '
        Me.dgZuweisung.AllowUserToAddRows = False
        Me.dgZuweisung.AllowUserToDeleteRows = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.dgZuweisung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgZuweisung.BackgroundColor = System.Drawing.Color.White
        Me.dgZuweisung.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuweisung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgZuweisung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.colUnterscheidung, Me.colName, Me.colItemNr, Me.colParagraph, Me.colRelVerpf, Me.colAutoid, Me.colOgrp, Me.colUgrp, Me.colOgrpID, Me.colUgrpID, Me.colVerpflichtungWie, Me.colVerantwortungBemerkung, Me.colVerantwortung, Me.colBearbeiter, Me.colTermin, Me.colErinnerung})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgZuweisung.EnableHeadersVisualStyles = False
        Me.dgZuweisung.Location = New System.Drawing.Point(12, 70)
        Me.dgZuweisung.MultiSelect = False
        Me.dgZuweisung.Name = "dgZuweisung"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuweisung.RowHeadersWidth = 25
        Me.dgZuweisung.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgZuweisung.Size = New System.Drawing.Size(915, 324)
        Me.dgZuweisung.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(219, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "zu welcher Definition soll hinzugefügt werden"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(223, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "von welcher Definition soll genommen werden"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(860, 403)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdZuweisen
        '
        Me.cmdZuweisen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdZuweisen.Location = New System.Drawing.Point(779, 403)
        Me.cmdZuweisen.Name = "cmdZuweisen"
        Me.cmdZuweisen.Size = New System.Drawing.Size(75, 23)
        Me.cmdZuweisen.TabIndex = 7
        Me.cmdZuweisen.Text = "Zuweisen"
        Me.cmdZuweisen.UseVisualStyleBackColor = True
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "SELECTED"
        Me.colSelected.HeaderText = ""
        Me.colSelected.Name = "colSelected"
        Me.colSelected.Width = 30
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
        DataGridViewCellStyle2.Format = "N0"
        DataGridViewCellStyle2.NullValue = "0"
        Me.colRelVerpf.DefaultCellStyle = DataGridViewCellStyle2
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
        'colVerpflichtungWie
        '
        Me.colVerpflichtungWie.DataPropertyName = "VerpflichtungWie"
        Me.colVerpflichtungWie.HeaderText = "VerpflichtungWie"
        Me.colVerpflichtungWie.Name = "colVerpflichtungWie"
        '
        'colVerantwortungBemerkung
        '
        Me.colVerantwortungBemerkung.DataPropertyName = "VerantwortungsBemerkung"
        Me.colVerantwortungBemerkung.HeaderText = "VerantwortungsBemerkung"
        Me.colVerantwortungBemerkung.Name = "colVerantwortungBemerkung"
        '
        'colVerantwortung
        '
        Me.colVerantwortung.DataPropertyName = "Verantwortung"
        Me.colVerantwortung.HeaderText = "Verantwortung"
        Me.colVerantwortung.Name = "colVerantwortung"
        '
        'colBearbeiter
        '
        Me.colBearbeiter.DataPropertyName = "Bearbeiter"
        Me.colBearbeiter.HeaderText = "Bearbeiter"
        Me.colBearbeiter.Name = "colBearbeiter"
        '
        'colTermin
        '
        Me.colTermin.DataPropertyName = "Termin"
        Me.colTermin.HeaderText = "Termin"
        Me.colTermin.Name = "colTermin"
        '
        'colErinnerung
        '
        Me.colErinnerung.DataPropertyName = "Erinnerung"
        Me.colErinnerung.HeaderText = "Erinnerung"
        Me.colErinnerung.Name = "colErinnerung"
        '
        'FZuweisung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(939, 428)
        Me.Controls.Add(Me.cmdZuweisen)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgZuweisung)
        Me.Controls.Add(Me.cmbFromDef)
        Me.Controls.Add(Me.cmbToDef)
        Me.Name = "FZuweisung"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Paragraphenzuweisung"
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbToDef As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFromDef As System.Windows.Forms.ComboBox
    Friend WithEvents dgZuweisung As ISH.TORTERIO_DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdZuweisen As System.Windows.Forms.Button
    Friend WithEvents colSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colUnterscheidung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colItemNr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colParagraph As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRelVerpf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAutoid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOgrp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUgrp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOgrpID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUgrpID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVerpflichtungWie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVerantwortungBemerkung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVerantwortung As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBearbeiter As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTermin As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colErinnerung As Windows.Forms.DataGridViewTextBoxColumn
End Class
