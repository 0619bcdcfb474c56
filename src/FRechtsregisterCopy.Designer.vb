<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRechtsregisterCopy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRechtsregisterCopy))
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.tbRegisterNeu = New System.Windows.Forms.TextBox()
        Me.lblNewCatalog = New System.Windows.Forms.Label()
        Me.lblOldCatalog = New System.Windows.Forms.Label()
        Me.cbRegister = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkCopyAnlagendaten = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(238, 89)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(83, 24)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "Speichern"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExit.Location = New System.Drawing.Point(327, 89)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(85, 24)
        Me.cmdExit.TabIndex = 10
        Me.cmdExit.Text = "Schließen"
        Me.cmdExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'tbRegisterNeu
        '
        Me.tbRegisterNeu.Location = New System.Drawing.Point(164, 41)
        Me.tbRegisterNeu.MaxLength = 50
        Me.tbRegisterNeu.Name = "tbRegisterNeu"
        Me.tbRegisterNeu.Size = New System.Drawing.Size(244, 20)
        Me.tbRegisterNeu.TabIndex = 145
        '
        'lblNewCatalog
        '
        Me.lblNewCatalog.AutoSize = True
        Me.lblNewCatalog.Location = New System.Drawing.Point(19, 44)
        Me.lblNewCatalog.Name = "lblNewCatalog"
        Me.lblNewCatalog.Size = New System.Drawing.Size(139, 13)
        Me.lblNewCatalog.TabIndex = 146
        Me.lblNewCatalog.Text = "Name für das neue Register"
        '
        'lblOldCatalog
        '
        Me.lblOldCatalog.AutoSize = True
        Me.lblOldCatalog.Location = New System.Drawing.Point(19, 15)
        Me.lblOldCatalog.Name = "lblOldCatalog"
        Me.lblOldCatalog.Size = New System.Drawing.Size(75, 13)
        Me.lblOldCatalog.TabIndex = 147
        Me.lblOldCatalog.Text = "Rechtsregister"
        '
        'cbRegister
        '
        Me.cbRegister.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRegister.FormattingEnabled = True
        Me.cbRegister.Location = New System.Drawing.Point(164, 12)
        Me.cbRegister.Name = "cbRegister"
        Me.cbRegister.Size = New System.Drawing.Size(244, 21)
        Me.cbRegister.TabIndex = 148
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel2.Location = New System.Drawing.Point(12, 72)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(410, 3)
        Me.Panel2.TabIndex = 149
        '
        'chkCopyAnlagendaten
        '
        Me.chkCopyAnlagendaten.AutoSize = True
        Me.chkCopyAnlagendaten.Location = New System.Drawing.Point(12, 94)
        Me.chkCopyAnlagendaten.Name = "chkCopyAnlagendaten"
        Me.chkCopyAnlagendaten.Size = New System.Drawing.Size(207, 17)
        Me.chkCopyAnlagendaten.TabIndex = 150
        Me.chkCopyAnlagendaten.Text = "Anlagedaten mitkopieren/übernehmen"
        Me.chkCopyAnlagendaten.UseVisualStyleBackColor = True
        '
        'FRechtsregisterCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 121)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkCopyAnlagendaten)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cbRegister)
        Me.Controls.Add(Me.lblOldCatalog)
        Me.Controls.Add(Me.lblNewCatalog)
        Me.Controls.Add(Me.tbRegisterNeu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRechtsregisterCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rechtsregister kopieren "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents tbRegisterNeu As System.Windows.Forms.TextBox
    Friend WithEvents lblNewCatalog As System.Windows.Forms.Label
    Friend WithEvents lblOldCatalog As System.Windows.Forms.Label
    Friend WithEvents cbRegister As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkCopyAnlagendaten As System.Windows.Forms.CheckBox
End Class
