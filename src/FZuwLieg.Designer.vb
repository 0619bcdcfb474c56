<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FZuwLieg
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FZuwLieg))
        Me.cmbRechtsregisterdef = New System.Windows.Forms.ComboBox()
        Me.dgZuw = New TORTERIO.TORTERIO_DataGridView()
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnAlle = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnKeine = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnUmkehr = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbOgrp = New System.Windows.Forms.ComboBox()
        Me.cmbUgrp = New System.Windows.Forms.ComboBox()
        Me.lbLiegenschaft = New System.Windows.Forms.Label()
        Me.cmsFAlle = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsFKeine = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsFUmkehr = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        CType(Me.dgZuw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cms.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbRechtsregisterdef
        '
        Me.cmbRechtsregisterdef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRechtsregisterdef.FormattingEnabled = True
        Me.cmbRechtsregisterdef.Location = New System.Drawing.Point(94, 3)
        Me.cmbRechtsregisterdef.Name = "cmbRechtsregisterdef"
        Me.cmbRechtsregisterdef.Size = New System.Drawing.Size(527, 21)
        Me.cmbRechtsregisterdef.TabIndex = 0
        '
        'dgZuw
        '
        Me.dgZuw.AllowUserToAddRows = False
        Me.dgZuw.AllowUserToDeleteRows = False
        Me.dgZuw.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Cornsilk
        Me.dgZuw.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgZuw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgZuw.BackgroundColor = System.Drawing.Color.White
        Me.dgZuw.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuw.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgZuw.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgZuw.ContextMenuStrip = Me.cms
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgZuw.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgZuw.EnableHeadersVisualStyles = False
        Me.dgZuw.Location = New System.Drawing.Point(12, 129)
        Me.dgZuw.Margin = New System.Windows.Forms.Padding(0)
        Me.dgZuw.MultiSelect = False
        Me.dgZuw.Name = "dgZuw"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgZuw.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgZuw.RowHeadersVisible = False
        Me.dgZuw.RowHeadersWidth = 25
        Me.dgZuw.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgZuw.ShowEditingIcon = False
        Me.dgZuw.Size = New System.Drawing.Size(1019, 485)
        Me.dgZuw.TabIndex = 111
        '
        'cms
        '
        Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnAlle, Me.cmnKeine, Me.cmnUmkehr, Me.ToolStripSeparator1, Me.cmsFAlle, Me.cmsFKeine, Me.cmsFUmkehr})
        Me.cms.Name = "cms"
        Me.cms.Size = New System.Drawing.Size(221, 164)
        '
        'cmnAlle
        '
        Me.cmnAlle.Name = "cmnAlle"
        Me.cmnAlle.Size = New System.Drawing.Size(220, 22)
        Me.cmnAlle.Text = "Alle auswählen"
        '
        'cmnKeine
        '
        Me.cmnKeine.Name = "cmnKeine"
        Me.cmnKeine.Size = New System.Drawing.Size(220, 22)
        Me.cmnKeine.Text = "Keine auswählen"
        '
        'cmnUmkehr
        '
        Me.cmnUmkehr.Name = "cmnUmkehr"
        Me.cmnUmkehr.Size = New System.Drawing.Size(220, 22)
        Me.cmnUmkehr.Text = "Auswahl umkehren"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(12, 123)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1019, 3)
        Me.TableLayoutPanel3.TabIndex = 112
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdExit)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdSave)
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(653, 617)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(381, 31)
        Me.FlowLayoutPanel2.TabIndex = 113
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(303, 3)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(75, 22)
        Me.cmdExit.TabIndex = 1
        Me.cmdExit.Text = "Schließen"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Enabled = False
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(217, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(80, 22)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "Zuweisen"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 114
        Me.Label1.Text = "Katalog"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 91.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmbRechtsregisterdef, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbOgrp, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbUgrp, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lbLiegenschaft, 0, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 8)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1019, 109)
        Me.TableLayoutPanel1.TabIndex = 115
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 32)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 114
        Me.Label2.Text = "Obergruppe"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 59)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 114
        Me.Label3.Text = "Untergruppe"
        '
        'cmbOgrp
        '
        Me.cmbOgrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOgrp.FormattingEnabled = True
        Me.cmbOgrp.Location = New System.Drawing.Point(94, 30)
        Me.cmbOgrp.Name = "cmbOgrp"
        Me.cmbOgrp.Size = New System.Drawing.Size(527, 21)
        Me.cmbOgrp.TabIndex = 115
        '
        'cmbUgrp
        '
        Me.cmbUgrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUgrp.FormattingEnabled = True
        Me.cmbUgrp.Location = New System.Drawing.Point(94, 57)
        Me.cmbUgrp.Name = "cmbUgrp"
        Me.cmbUgrp.Size = New System.Drawing.Size(527, 21)
        Me.cmbUgrp.TabIndex = 116
        '
        'lbLiegenschaft
        '
        Me.lbLiegenschaft.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbLiegenschaft, 2)
        Me.lbLiegenschaft.Location = New System.Drawing.Point(3, 86)
        Me.lbLiegenschaft.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.lbLiegenschaft.Name = "lbLiegenschaft"
        Me.lbLiegenschaft.Size = New System.Drawing.Size(76, 13)
        Me.lbLiegenschaft.TabIndex = 114
        Me.lbLiegenschaft.Text = "lbLiegenschaft"
        '
        'cmsFAlle
        '
        Me.cmsFAlle.Name = "cmsFAlle"
        Me.cmsFAlle.Size = New System.Drawing.Size(220, 22)
        Me.cmsFAlle.Text = "Freigabe - Alle Auswählen "
        '
        'cmsFKeine
        '
        Me.cmsFKeine.Name = "cmsFKeine"
        Me.cmsFKeine.Size = New System.Drawing.Size(220, 22)
        Me.cmsFKeine.Text = "Freigabe - Keine Auswählen"
        '
        'cmsFUmkehr
        '
        Me.cmsFUmkehr.Name = "cmsFUmkehr"
        Me.cmsFUmkehr.Size = New System.Drawing.Size(220, 22)
        Me.cmsFUmkehr.Text = "Freigabe - Auswahl "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(217, 6)
        '
        'FZuwLieg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1043, 649)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.dgZuw)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FZuwLieg"
        Me.Text = "Zuweisung von Rechtsregisterdefinitionspunkten zu einer Liegenschaft"
        CType(Me.dgZuw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cms.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbRechtsregisterdef As System.Windows.Forms.ComboBox
    Friend WithEvents dgZuw As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbOgrp As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUgrp As System.Windows.Forms.ComboBox
    Friend WithEvents lbLiegenschaft As System.Windows.Forms.Label
    Friend WithEvents cms As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnAlle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnKeine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnUmkehr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsFAlle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsFKeine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsFUmkehr As System.Windows.Forms.ToolStripMenuItem
End Class
