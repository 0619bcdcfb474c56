<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCatalogs
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblStandort = New System.Windows.Forms.Label()
        Me.dgRegister = New TORTERIO.TORTERIO_DataGridView()
        Me.colEdit = New TORTERIO.TORTERIO_LinkColumn()
        Me.colArt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBeschreibung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFussnote = New TORTERIO.TORTERIO_LinkColumn()
        Me.colGruppe = New TORTERIO.TORTERIO_LinkColumn()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdNewRegister = New System.Windows.Forms.Button()
        Me.cmdNewRegisterVergleich = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdFaerbung = New System.Windows.Forms.Button()
        Me.cmdZuweisung = New System.Windows.Forms.Button()
        CType(Me.dgRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(742, 26)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Kataloge und Rechtsregister"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStandort
        '
        Me.lblStandort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStandort.Location = New System.Drawing.Point(0, 26)
        Me.lblStandort.Name = "lblStandort"
        Me.lblStandort.Size = New System.Drawing.Size(742, 22)
        Me.lblStandort.TabIndex = 1
        Me.lblStandort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgRegister
        '
        Me.dgRegister.AllowUserToAddRows = False
        Me.dgRegister.AllowUserToDeleteRows = False
        Me.dgRegister.AutoGenerateColumns = False
        Me.dgRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colEdit, Me.colArt, Me.colName, Me.colBeschreibung, Me.colFussnote, Me.colGruppe})
        Me.dgRegister.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgRegister.Location = New System.Drawing.Point(0, 48)
        Me.dgRegister.MultiSelect = False
        Me.dgRegister.Name = "dgRegister"
        Me.dgRegister.ReadOnly = True
        Me.dgRegister.RowHeadersVisible = False
        Me.dgRegister.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgRegister.Size = New System.Drawing.Size(742, 316)
        Me.dgRegister.TabIndex = 2
        '
        'colEdit
        '
        Me.colEdit.DataPropertyName = "bearbeiten"
        Me.colEdit.HeaderText = ""
        Me.colEdit.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colEdit.Name = "colEdit"
        Me.colEdit.ReadOnly = True
        Me.colEdit.Width = 80
        '
        'colArt
        '
        Me.colArt.DataPropertyName = "art"
        Me.colArt.HeaderText = "Art"
        Me.colArt.Name = "colArt"
        Me.colArt.ReadOnly = True
        Me.colArt.Width = 110
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.DataPropertyName = "name"
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        '
        'colBeschreibung
        '
        Me.colBeschreibung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colBeschreibung.DataPropertyName = "beschreibung"
        Me.colBeschreibung.HeaderText = "Beschreibung"
        Me.colBeschreibung.Name = "colBeschreibung"
        Me.colBeschreibung.ReadOnly = True
        '
        'colFussnote
        '
        Me.colFussnote.DataPropertyName = "fussnote"
        Me.colFussnote.HeaderText = ""
        Me.colFussnote.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colFussnote.Name = "colFussnote"
        Me.colFussnote.ReadOnly = True
        Me.colFussnote.Width = 80
        '
        'colGruppe
        '
        Me.colGruppe.DataPropertyName = "gruppe"
        Me.colGruppe.HeaderText = ""
        Me.colGruppe.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colGruppe.Name = "colGruppe"
        Me.colGruppe.ReadOnly = True
        Me.colGruppe.Width = 120
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdClose)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdNewRegister)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdNewRegisterVergleich)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCopy)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdFaerbung)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdZuweisung)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 364)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(742, 31)
        Me.FlowLayoutPanel1.TabIndex = 3
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdNewRegister
        '
        Me.cmdNewRegister.AutoSize = True
        Me.cmdNewRegister.Name = "cmdNewRegister"
        Me.cmdNewRegister.Size = New System.Drawing.Size(130, 23)
        Me.cmdNewRegister.TabIndex = 1
        Me.cmdNewRegister.Text = "Neues Rechtsregister"
        Me.cmdNewRegister.UseVisualStyleBackColor = True
        '
        'cmdNewRegisterVergleich
        '
        Me.cmdNewRegisterVergleich.AutoSize = True
        Me.cmdNewRegisterVergleich.Name = "cmdNewRegisterVergleich"
        Me.cmdNewRegisterVergleich.Size = New System.Drawing.Size(150, 23)
        Me.cmdNewRegisterVergleich.TabIndex = 2
        Me.cmdNewRegisterVergleich.Text = "Neues Rechtsregister (erweitert)"
        Me.cmdNewRegisterVergleich.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.AutoSize = True
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(75, 23)
        Me.cmdCopy.TabIndex = 3
        Me.cmdCopy.Text = "Kopieren..."
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdFaerbung
        '
        Me.cmdFaerbung.AutoSize = True
        Me.cmdFaerbung.Name = "cmdFaerbung"
        Me.cmdFaerbung.Size = New System.Drawing.Size(130, 23)
        Me.cmdFaerbung.TabIndex = 4
        Me.cmdFaerbung.Text = "Farben / Schlagworte"
        Me.cmdFaerbung.UseVisualStyleBackColor = True
        '
        'cmdZuweisung
        '
        Me.cmdZuweisung.AutoSize = True
        Me.cmdZuweisung.Name = "cmdZuweisung"
        Me.cmdZuweisung.Size = New System.Drawing.Size(130, 23)
        Me.cmdZuweisung.TabIndex = 5
        Me.cmdZuweisung.Text = "Paragraphenzuweisung"
        Me.cmdZuweisung.UseVisualStyleBackColor = True
        '
        'ucCatalogs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgRegister)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.lblStandort)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "ucCatalogs"
        Me.Size = New System.Drawing.Size(742, 395)
        CType(Me.dgRegister, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblStandort As System.Windows.Forms.Label
    Friend WithEvents dgRegister As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents colEdit As TORTERIO.TORTERIO_LinkColumn
    Friend WithEvents colArt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBeschreibung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFussnote As TORTERIO.TORTERIO_LinkColumn
    Friend WithEvents colGruppe As TORTERIO.TORTERIO_LinkColumn
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdNewRegister As System.Windows.Forms.Button
    Friend WithEvents cmdNewRegisterVergleich As System.Windows.Forms.Button
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdFaerbung As System.Windows.Forms.Button
    Friend WithEvents cmdZuweisung As System.Windows.Forms.Button
End Class
