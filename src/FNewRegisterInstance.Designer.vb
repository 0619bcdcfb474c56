<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FNewRegisterInstance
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FNewRegisterInstance))
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbRechtsregisterdef = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbBeschreibung = New System.Windows.Forms.TextBox()
        Me.chkAlleAnzeigen = New System.Windows.Forms.CheckBox()
        Me.numJahr = New System.Windows.Forms.NumericUpDown()
        CType(Me.numJahr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(323, 158)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(77, 23)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "Anlegen"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExit.Location = New System.Drawing.Point(406, 158)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(77, 23)
        Me.cmdExit.TabIndex = 10
        Me.cmdExit.Text = "Abbrechen"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(286, 16)
        Me.Label1.TabIndex = 145
        Me.Label1.Text = "Übersicht der Rechtsregisterdefinitionen"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 13)
        Me.Label2.TabIndex = 146
        Me.Label2.Text = "vorhandene Rechtsregister"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel2.Location = New System.Drawing.Point(12, 44)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(471, 3)
        Me.Panel2.TabIndex = 148
        '
        'cbRechtsregisterdef
        '
        Me.cbRechtsregisterdef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRechtsregisterdef.FormattingEnabled = True
        Me.cbRechtsregisterdef.Location = New System.Drawing.Point(155, 56)
        Me.cbRechtsregisterdef.Name = "cbRechtsregisterdef"
        Me.cbRechtsregisterdef.Size = New System.Drawing.Size(327, 21)
        Me.cbRechtsregisterdef.TabIndex = 149
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 150
        Me.Label3.Text = "für das Jahr"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 152
        Me.Label4.Text = "Beschreibung"
        '
        'tbBeschreibung
        '
        Me.tbBeschreibung.Location = New System.Drawing.Point(155, 118)
        Me.tbBeschreibung.MaxLength = 50
        Me.tbBeschreibung.Name = "tbBeschreibung"
        Me.tbBeschreibung.Size = New System.Drawing.Size(325, 20)
        Me.tbBeschreibung.TabIndex = 153
        '
        'chkAlleAnzeigen
        '
        Me.chkAlleAnzeigen.AutoSize = True
        Me.chkAlleAnzeigen.Location = New System.Drawing.Point(12, 153)
        Me.chkAlleAnzeigen.Name = "chkAlleAnzeigen"
        Me.chkAlleAnzeigen.Size = New System.Drawing.Size(88, 17)
        Me.chkAlleAnzeigen.TabIndex = 154
        Me.chkAlleAnzeigen.Text = "alle anzeigen"
        Me.chkAlleAnzeigen.UseVisualStyleBackColor = True
        Me.chkAlleAnzeigen.Visible = False
        '
        'numJahr
        '
        Me.numJahr.BackColor = System.Drawing.Color.White
        Me.numJahr.Location = New System.Drawing.Point(155, 88)
        Me.numJahr.Name = "numJahr"
        Me.numJahr.ReadOnly = True
        Me.numJahr.Size = New System.Drawing.Size(88, 20)
        Me.numJahr.TabIndex = 156
        '
        'FNewRegisterInstance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(495, 193)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.numJahr)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.chkAlleAnzeigen)
        Me.Controls.Add(Me.tbBeschreibung)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbRechtsregisterdef)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FNewRegisterInstance"
        Me.Text = "Neue Rechtsregisterzuweisung anlegen..."
        CType(Me.numJahr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cbRechtsregisterdef As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbBeschreibung As System.Windows.Forms.TextBox
    Friend WithEvents chkAlleAnzeigen As System.Windows.Forms.CheckBox
    Friend WithEvents numJahr As System.Windows.Forms.NumericUpDown
End Class
