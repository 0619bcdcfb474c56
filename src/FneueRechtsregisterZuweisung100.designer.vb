<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FneueRechtsregisterZuweisung100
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FneueRechtsregisterZuweisung100))
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.numJahr = New System.Windows.Forms.NumericUpDown()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.tbBeschreibung = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbRechtsregisterdef = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbVergleichsregister = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbWie = New System.Windows.Forms.ComboBox()
        Me.cbBemerkung = New System.Windows.Forms.ComboBox()
        Me.cbVorgesetzter = New System.Windows.Forms.ComboBox()
        Me.cbBearbeiter = New System.Windows.Forms.ComboBox()
        Me.cbTermin = New System.Windows.Forms.ComboBox()
        Me.cbErinnerung = New System.Windows.Forms.ComboBox()
        Me.chkAnlagen = New System.Windows.Forms.CheckBox()
        CType(Me.numJahr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(20, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(77, 23)
        Me.cmdSave.TabIndex = 158
        Me.cmdSave.Text = "Anlegen"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'numJahr
        '
        Me.numJahr.BackColor = System.Drawing.Color.White
        Me.numJahr.Location = New System.Drawing.Point(216, 79)
        Me.numJahr.Name = "numJahr"
        Me.numJahr.ReadOnly = True
        Me.numJahr.Size = New System.Drawing.Size(88, 20)
        Me.numJahr.TabIndex = 167
        '
        'cmdExit
        '
        Me.cmdExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExit.Location = New System.Drawing.Point(103, 3)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(77, 23)
        Me.cmdExit.TabIndex = 157
        Me.cmdExit.Text = "Abbrechen"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'tbBeschreibung
        '
        Me.tbBeschreibung.Location = New System.Drawing.Point(216, 107)
        Me.tbBeschreibung.MaxLength = 50
        Me.tbBeschreibung.Name = "tbBeschreibung"
        Me.tbBeschreibung.Size = New System.Drawing.Size(269, 20)
        Me.tbBeschreibung.TabIndex = 165
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 109)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 164
        Me.Label4.Text = "Beschreibung"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 81)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 163
        Me.Label3.Text = "für das Jahr"
        '
        'cbRechtsregisterdef
        '
        Me.cbRechtsregisterdef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRechtsregisterdef.FormattingEnabled = True
        Me.cbRechtsregisterdef.Location = New System.Drawing.Point(216, 51)
        Me.cbRechtsregisterdef.Name = "cbRechtsregisterdef"
        Me.cbRechtsregisterdef.Size = New System.Drawing.Size(269, 21)
        Me.cbRechtsregisterdef.TabIndex = 162
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel2, 2)
        Me.Panel2.Location = New System.Drawing.Point(3, 135)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(570, 3)
        Me.Panel2.TabIndex = 161
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 53)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 13)
        Me.Label2.TabIndex = 160
        Me.Label2.Text = "vorhandene Rechtsregister"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(286, 16)
        Me.Label1.TabIndex = 159
        Me.Label1.Text = "Übersicht der Rechtsregisterdefinitionen"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdExit)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdSave)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(408, 360)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(183, 28)
        Me.FlowLayoutPanel1.TabIndex = 168
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 25)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(194, 13)
        Me.Label5.TabIndex = 169
        Me.Label5.Text = "mit welchem Rechtsregister vergleichen"
        '
        'cmbVergleichsregister
        '
        Me.cmbVergleichsregister.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVergleichsregister.FormattingEnabled = True
        Me.cmbVergleichsregister.Location = New System.Drawing.Point(216, 23)
        Me.cmbVergleichsregister.Name = "cmbVergleichsregister"
        Me.cmbVergleichsregister.Size = New System.Drawing.Size(269, 21)
        Me.cmbVergleichsregister.TabIndex = 170
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 213.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.cbWie, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.cbBemerkung, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.cbVorgesetzter, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.cbBearbeiter, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.cbTermin, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.cbErinnerung, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbVergleichsregister, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.tbBeschreibung, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.numJahr, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cbRechtsregisterdef, 1, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 50)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 12
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(576, 307)
        Me.TableLayoutPanel1.TabIndex = 171
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(570, 3)
        Me.Panel1.TabIndex = 171
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 147)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(164, 13)
        Me.Label6.TabIndex = 169
        Me.Label6.Text = "Wie wird Verpflichtung umgesetzt"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 175)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(140, 13)
        Me.Label7.TabIndex = 164
        Me.Label7.Text = "Verantwortlicher Bemerkung"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 203)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 13)
        Me.Label8.TabIndex = 164
        Me.Label8.Text = "Verantworlticher Vorgesetzter"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 231)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(125, 13)
        Me.Label9.TabIndex = 164
        Me.Label9.Text = "Zuständig für Umsetzung"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 259)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(39, 13)
        Me.Label10.TabIndex = 164
        Me.Label10.Text = "Termin"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 287)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 164
        Me.Label11.Text = "Erinnerung"
        '
        'cbWie
        '
        Me.cbWie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWie.FormattingEnabled = True
        Me.cbWie.Location = New System.Drawing.Point(216, 145)
        Me.cbWie.Name = "cbWie"
        Me.cbWie.Size = New System.Drawing.Size(269, 21)
        Me.cbWie.TabIndex = 172
        '
        'cbBemerkung
        '
        Me.cbBemerkung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBemerkung.FormattingEnabled = True
        Me.cbBemerkung.Location = New System.Drawing.Point(216, 173)
        Me.cbBemerkung.Name = "cbBemerkung"
        Me.cbBemerkung.Size = New System.Drawing.Size(269, 21)
        Me.cbBemerkung.TabIndex = 172
        '
        'cbVorgesetzter
        '
        Me.cbVorgesetzter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVorgesetzter.FormattingEnabled = True
        Me.cbVorgesetzter.Location = New System.Drawing.Point(216, 201)
        Me.cbVorgesetzter.Name = "cbVorgesetzter"
        Me.cbVorgesetzter.Size = New System.Drawing.Size(269, 21)
        Me.cbVorgesetzter.TabIndex = 172
        '
        'cbBearbeiter
        '
        Me.cbBearbeiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBearbeiter.FormattingEnabled = True
        Me.cbBearbeiter.Location = New System.Drawing.Point(216, 229)
        Me.cbBearbeiter.Name = "cbBearbeiter"
        Me.cbBearbeiter.Size = New System.Drawing.Size(269, 21)
        Me.cbBearbeiter.TabIndex = 172
        '
        'cbTermin
        '
        Me.cbTermin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTermin.FormattingEnabled = True
        Me.cbTermin.Location = New System.Drawing.Point(216, 257)
        Me.cbTermin.Name = "cbTermin"
        Me.cbTermin.Size = New System.Drawing.Size(269, 21)
        Me.cbTermin.TabIndex = 173
        '
        'cbErinnerung
        '
        Me.cbErinnerung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbErinnerung.FormattingEnabled = True
        Me.cbErinnerung.Location = New System.Drawing.Point(216, 285)
        Me.cbErinnerung.Name = "cbErinnerung"
        Me.cbErinnerung.Size = New System.Drawing.Size(269, 21)
        Me.cbErinnerung.TabIndex = 173
        '
        'chkAnlagen
        '
        Me.chkAnlagen.AutoSize = True
        Me.chkAnlagen.Location = New System.Drawing.Point(269, 367)
        Me.chkAnlagen.Name = "chkAnlagen"
        Me.chkAnlagen.Size = New System.Drawing.Size(133, 17)
        Me.chkAnlagen.TabIndex = 172
        Me.chkAnlagen.Text = "Anlagendaten anlegen"
        Me.chkAnlagen.UseVisualStyleBackColor = True
        '
        'FneueRechtsregisterZuweisung100
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(601, 392)
        Me.Controls.Add(Me.chkAnlagen)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FneueRechtsregisterZuweisung100"
        Me.Text = "Rechtsregister anlegen"
        CType(Me.numJahr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdSave As Button
    Friend WithEvents numJahr As NumericUpDown
    Friend WithEvents cmdExit As Button
    Friend WithEvents tbBeschreibung As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cbRechtsregisterdef As ComboBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbVergleichsregister As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents cbWie As ComboBox
    Friend WithEvents cbBemerkung As ComboBox
    Friend WithEvents cbVorgesetzter As ComboBox
    Friend WithEvents cbBearbeiter As ComboBox
    Friend WithEvents cbTermin As ComboBox
    Friend WithEvents cbErinnerung As ComboBox
    Friend WithEvents chkAnlagen As CheckBox
End Class
