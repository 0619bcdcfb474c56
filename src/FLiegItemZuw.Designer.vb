<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLiegItemZuw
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbItem = New System.Windows.Forms.Label()
        Me.dgZuw = New TORTERIO.TORTERIO_DataGridView()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdObjekttypen = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel2.SuspendLayout()
        CType(Me.dgZuw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbItem
        '
        Me.lbItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbItem.Location = New System.Drawing.Point(9, 9)
        Me.lbItem.Name = "lbItem"
        Me.lbItem.Size = New System.Drawing.Size(466, 30)
        Me.lbItem.TabIndex = 0
        '
        'dgZuw
        '
        Me.dgZuw.AllowUserToAddRows = False
        Me.dgZuw.AllowUserToDeleteRows = False
        Me.dgZuw.AllowUserToResizeRows = False
        Me.dgZuw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgZuw.BackgroundColor = System.Drawing.Color.White
        Me.dgZuw.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgZuw.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgZuw.Location = New System.Drawing.Point(9, 42)
        Me.dgZuw.MultiSelect = False
        Me.dgZuw.Name = "dgZuw"
        Me.dgZuw.RowHeadersVisible = False
        Me.dgZuw.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgZuw.Size = New System.Drawing.Size(466, 300)
        Me.dgZuw.TabIndex = 1
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdExit)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdSave)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmdObjekttypen)
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(94, 345)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(381, 31)
        Me.FlowLayoutPanel2.TabIndex = 2
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(303, 3)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(75, 22)
        Me.cmdExit.TabIndex = 2
        Me.cmdExit.Text = "Schließen"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Location = New System.Drawing.Point(217, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(80, 22)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Zuweisen"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdObjekttypen
        '
        Me.cmdObjekttypen.Location = New System.Drawing.Point(121, 3)
        Me.cmdObjekttypen.Name = "cmdObjekttypen"
        Me.cmdObjekttypen.Size = New System.Drawing.Size(90, 22)
        Me.cmdObjekttypen.TabIndex = 0
        Me.cmdObjekttypen.Text = "Objekttypen..."
        Me.cmdObjekttypen.UseVisualStyleBackColor = True
        '
        'FLiegItemZuw
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(484, 381)
        Me.Controls.Add(Me.lbItem)
        Me.Controls.Add(Me.dgZuw)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Name = "FLiegItemZuw"
        Me.Text = "Zuweisung Liegenschaften"
        Me.FlowLayoutPanel2.ResumeLayout(False)
        CType(Me.dgZuw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbItem As Label
    Friend WithEvents dgZuw As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents cmdExit As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdObjekttypen As Button
End Class
