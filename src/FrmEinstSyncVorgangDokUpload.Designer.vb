<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEinstSyncVorgangDokUpload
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
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.LblVorgangDokUpload_OrdnerPDF = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUpload_OrdnerPDF = New System.Windows.Forms.TextBox()
        Me.CmdVorgangDokUpload_OrdnerPDF = New System.Windows.Forms.Button()
        Me.LblVorgangDokUploadGS_RegEx = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUploadGS_RegEx = New System.Windows.Forms.TextBox()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.LblVorgangDokUpload_OrdnerArchivPDF = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUpload_OrdnerArchivPDF = New System.Windows.Forms.TextBox()
        Me.CmdVorgangDokUpload_OrdnerArchivPDF = New System.Windows.Forms.Button()
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF = New System.Windows.Forms.TextBox()
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF = New System.Windows.Forms.Button()
        Me.LblVorschau = New System.Windows.Forms.Label()
        Me.ChkVorgangDokUpload_Aktiv = New System.Windows.Forms.CheckBox()
        Me.LblRegExHinweis = New System.Windows.Forms.Label()
        Me.LblVorgangDokUploadLS_RegEx = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUploadLS_RegEx = New System.Windows.Forms.TextBox()
        Me.LblVorgangDokUploadRE_RegEx = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUploadRE_RegEx = New System.Windows.Forms.TextBox()
        Me.LblVorgangDokUpload_Musterdateiname = New System.Windows.Forms.Label()
        Me.TxtVorgangDokUpload_Musterdateiname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(817, 41)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(343, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Einstellungen für den PDF Belegupload"
        '
        'LblVorgangDokUpload_OrdnerPDF
        '
        Me.LblVorgangDokUpload_OrdnerPDF.AutoSize = True
        Me.LblVorgangDokUpload_OrdnerPDF.Location = New System.Drawing.Point(30, 208)
        Me.LblVorgangDokUpload_OrdnerPDF.Name = "LblVorgangDokUpload_OrdnerPDF"
        Me.LblVorgangDokUpload_OrdnerPDF.Size = New System.Drawing.Size(225, 13)
        Me.LblVorgangDokUpload_OrdnerPDF.TabIndex = 1
        Me.LblVorgangDokUpload_OrdnerPDF.Text = "Ordner, in dem die PDF Dateien zu finden sind"
        '
        'TxtVorgangDokUpload_OrdnerPDF
        '
        Me.TxtVorgangDokUpload_OrdnerPDF.Location = New System.Drawing.Point(261, 205)
        Me.TxtVorgangDokUpload_OrdnerPDF.Name = "TxtVorgangDokUpload_OrdnerPDF"
        Me.TxtVorgangDokUpload_OrdnerPDF.Size = New System.Drawing.Size(378, 20)
        Me.TxtVorgangDokUpload_OrdnerPDF.TabIndex = 1
        '
        'CmdVorgangDokUpload_OrdnerPDF
        '
        Me.CmdVorgangDokUpload_OrdnerPDF.Location = New System.Drawing.Point(645, 205)
        Me.CmdVorgangDokUpload_OrdnerPDF.Name = "CmdVorgangDokUpload_OrdnerPDF"
        Me.CmdVorgangDokUpload_OrdnerPDF.Size = New System.Drawing.Size(28, 20)
        Me.CmdVorgangDokUpload_OrdnerPDF.TabIndex = 2
        Me.CmdVorgangDokUpload_OrdnerPDF.Text = "..."
        Me.CmdVorgangDokUpload_OrdnerPDF.UseVisualStyleBackColor = True
        '
        'LblVorgangDokUploadGS_RegEx
        '
        Me.LblVorgangDokUploadGS_RegEx.AutoSize = True
        Me.LblVorgangDokUploadGS_RegEx.Location = New System.Drawing.Point(120, 402)
        Me.LblVorgangDokUploadGS_RegEx.Name = "LblVorgangDokUploadGS_RegEx"
        Me.LblVorgangDokUploadGS_RegEx.Size = New System.Drawing.Size(135, 13)
        Me.LblVorgangDokUploadGS_RegEx.TabIndex = 4
        Me.LblVorgangDokUploadGS_RegEx.Text = "Gutschrift RegEx Ausdruck"
        '
        'TxtVorgangDokUploadGS_RegEx
        '
        Me.TxtVorgangDokUploadGS_RegEx.Location = New System.Drawing.Point(261, 399)
        Me.TxtVorgangDokUploadGS_RegEx.Name = "TxtVorgangDokUploadGS_RegEx"
        Me.TxtVorgangDokUploadGS_RegEx.Size = New System.Drawing.Size(103, 20)
        Me.TxtVorgangDokUploadGS_RegEx.TabIndex = 0
        '
        'LblHinweis
        '
        Me.LblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblHinweis.Location = New System.Drawing.Point(23, 44)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(728, 128)
        Me.LblHinweis.TabIndex = 6
        Me.LblHinweis.Text = "Hinweis"
        '
        'LblVorgangDokUpload_OrdnerArchivPDF
        '
        Me.LblVorgangDokUpload_OrdnerArchivPDF.Location = New System.Drawing.Point(30, 238)
        Me.LblVorgangDokUpload_OrdnerArchivPDF.Name = "LblVorgangDokUpload_OrdnerArchivPDF"
        Me.LblVorgangDokUpload_OrdnerArchivPDF.Size = New System.Drawing.Size(225, 30)
        Me.LblVorgangDokUpload_OrdnerArchivPDF.TabIndex = 1
        Me.LblVorgangDokUpload_OrdnerArchivPDF.Text = "Archivordner, in den die hochgeladenen PDF Dokumente verschoben werden"
        '
        'TxtVorgangDokUpload_OrdnerArchivPDF
        '
        Me.TxtVorgangDokUpload_OrdnerArchivPDF.Location = New System.Drawing.Point(261, 248)
        Me.TxtVorgangDokUpload_OrdnerArchivPDF.Name = "TxtVorgangDokUpload_OrdnerArchivPDF"
        Me.TxtVorgangDokUpload_OrdnerArchivPDF.Size = New System.Drawing.Size(378, 20)
        Me.TxtVorgangDokUpload_OrdnerArchivPDF.TabIndex = 3
        '
        'CmdVorgangDokUpload_OrdnerArchivPDF
        '
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.Location = New System.Drawing.Point(645, 248)
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.Name = "CmdVorgangDokUpload_OrdnerArchivPDF"
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.Size = New System.Drawing.Size(28, 20)
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.TabIndex = 4
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.Text = "..."
        Me.CmdVorgangDokUpload_OrdnerArchivPDF.UseVisualStyleBackColor = True
        '
        'LblVorgangDokUpload_OrdnerArchivUngültigPDF
        '
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF.Location = New System.Drawing.Point(30, 278)
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF.Name = "LblVorgangDokUpload_OrdnerArchivUngültigPDF"
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF.Size = New System.Drawing.Size(225, 30)
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF.TabIndex = 1
        Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF.Text = "Archivordner, in den die nicht zuweisbaren Belege verschoben werden"
        '
        'TxtVorgangDokUpload_OrdnerArchivUngültigPDF
        '
        Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Location = New System.Drawing.Point(261, 288)
        Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Name = "TxtVorgangDokUpload_OrdnerArchivUngültigPDF"
        Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Size = New System.Drawing.Size(378, 20)
        Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF.TabIndex = 5
        '
        'CmdVorgangDokUpload_OrdnerArchivUngültigPDF
        '
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Location = New System.Drawing.Point(645, 288)
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Name = "CmdVorgangDokUpload_OrdnerArchivUngültigPDF"
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Size = New System.Drawing.Size(28, 20)
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.TabIndex = 6
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Text = "..."
        Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF.UseVisualStyleBackColor = True
        '
        'LblVorschau
        '
        Me.LblVorschau.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblVorschau.Location = New System.Drawing.Point(21, 547)
        Me.LblVorschau.Name = "LblVorschau"
        Me.LblVorschau.Size = New System.Drawing.Size(532, 21)
        Me.LblVorschau.TabIndex = 8
        Me.LblVorschau.Text = "Vorschau"
        Me.LblVorschau.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkVorgangDokUpload_Aktiv
        '
        Me.ChkVorgangDokUpload_Aktiv.AutoSize = True
        Me.ChkVorgangDokUpload_Aktiv.Location = New System.Drawing.Point(24, 175)
        Me.ChkVorgangDokUpload_Aktiv.Name = "ChkVorgangDokUpload_Aktiv"
        Me.ChkVorgangDokUpload_Aktiv.Size = New System.Drawing.Size(158, 17)
        Me.ChkVorgangDokUpload_Aktiv.TabIndex = 0
        Me.ChkVorgangDokUpload_Aktiv.Text = "PDF Belegupload aktivieren"
        Me.ChkVorgangDokUpload_Aktiv.UseVisualStyleBackColor = True
        '
        'LblRegExHinweis
        '
        Me.LblRegExHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblRegExHinweis.Location = New System.Drawing.Point(21, 322)
        Me.LblRegExHinweis.Name = "LblRegExHinweis"
        Me.LblRegExHinweis.Size = New System.Drawing.Size(730, 74)
        Me.LblRegExHinweis.TabIndex = 13
        Me.LblRegExHinweis.Text = "Setzen Sie jeweils den 'Regulären Ausdruck' um aus einem vorhandenen Dateinamen z" &
    "u der Belegnummer zu kommen. "
        '
        'LblVorgangDokUploadLS_RegEx
        '
        Me.LblVorgangDokUploadLS_RegEx.AutoSize = True
        Me.LblVorgangDokUploadLS_RegEx.Location = New System.Drawing.Point(108, 428)
        Me.LblVorgangDokUploadLS_RegEx.Name = "LblVorgangDokUploadLS_RegEx"
        Me.LblVorgangDokUploadLS_RegEx.Size = New System.Drawing.Size(147, 13)
        Me.LblVorgangDokUploadLS_RegEx.TabIndex = 4
        Me.LblVorgangDokUploadLS_RegEx.Text = "Lieferschein RegEx Ausdruck"
        '
        'TxtVorgangDokUploadLS_RegEx
        '
        Me.TxtVorgangDokUploadLS_RegEx.Location = New System.Drawing.Point(261, 425)
        Me.TxtVorgangDokUploadLS_RegEx.Name = "TxtVorgangDokUploadLS_RegEx"
        Me.TxtVorgangDokUploadLS_RegEx.Size = New System.Drawing.Size(103, 20)
        Me.TxtVorgangDokUploadLS_RegEx.TabIndex = 0
        '
        'LblVorgangDokUploadRE_RegEx
        '
        Me.LblVorgangDokUploadRE_RegEx.AutoSize = True
        Me.LblVorgangDokUploadRE_RegEx.Location = New System.Drawing.Point(115, 454)
        Me.LblVorgangDokUploadRE_RegEx.Name = "LblVorgangDokUploadRE_RegEx"
        Me.LblVorgangDokUploadRE_RegEx.Size = New System.Drawing.Size(140, 13)
        Me.LblVorgangDokUploadRE_RegEx.TabIndex = 4
        Me.LblVorgangDokUploadRE_RegEx.Text = "Rechnung RegEx Ausdruck"
        '
        'TxtVorgangDokUploadRE_RegEx
        '
        Me.TxtVorgangDokUploadRE_RegEx.Location = New System.Drawing.Point(261, 451)
        Me.TxtVorgangDokUploadRE_RegEx.Name = "TxtVorgangDokUploadRE_RegEx"
        Me.TxtVorgangDokUploadRE_RegEx.Size = New System.Drawing.Size(103, 20)
        Me.TxtVorgangDokUploadRE_RegEx.TabIndex = 0
        '
        'LblVorgangDokUpload_Musterdateiname
        '
        Me.LblVorgangDokUpload_Musterdateiname.AutoSize = True
        Me.LblVorgangDokUpload_Musterdateiname.Location = New System.Drawing.Point(167, 489)
        Me.LblVorgangDokUpload_Musterdateiname.Name = "LblVorgangDokUpload_Musterdateiname"
        Me.LblVorgangDokUpload_Musterdateiname.Size = New System.Drawing.Size(88, 13)
        Me.LblVorgangDokUpload_Musterdateiname.TabIndex = 14
        Me.LblVorgangDokUpload_Musterdateiname.Text = "Musterdateiname"
        '
        'TxtVorgangDokUpload_Musterdateiname
        '
        Me.TxtVorgangDokUpload_Musterdateiname.Location = New System.Drawing.Point(261, 486)
        Me.TxtVorgangDokUpload_Musterdateiname.Name = "TxtVorgangDokUpload_Musterdateiname"
        Me.TxtVorgangDokUpload_Musterdateiname.Size = New System.Drawing.Size(378, 20)
        Me.TxtVorgangDokUpload_Musterdateiname.TabIndex = 0
        Me.TxtVorgangDokUpload_Musterdateiname.Tag = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 525)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(411, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "erkannte Belegnummer anhand des regulären Ausdrucks und des Musterdateinamens"
        '
        'FrmEinstSyncVorgangDokUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(817, 633)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblVorgangDokUpload_Musterdateiname)
        Me.Controls.Add(Me.LblRegExHinweis)
        Me.Controls.Add(Me.TxtVorgangDokUpload_Musterdateiname)
        Me.Controls.Add(Me.TxtVorgangDokUploadRE_RegEx)
        Me.Controls.Add(Me.TxtVorgangDokUploadLS_RegEx)
        Me.Controls.Add(Me.TxtVorgangDokUploadGS_RegEx)
        Me.Controls.Add(Me.LblVorgangDokUploadRE_RegEx)
        Me.Controls.Add(Me.LblVorgangDokUploadLS_RegEx)
        Me.Controls.Add(Me.LblVorgangDokUploadGS_RegEx)
        Me.Controls.Add(Me.ChkVorgangDokUpload_Aktiv)
        Me.Controls.Add(Me.LblVorschau)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.CmdVorgangDokUpload_OrdnerArchivUngültigPDF)
        Me.Controls.Add(Me.CmdVorgangDokUpload_OrdnerArchivPDF)
        Me.Controls.Add(Me.CmdVorgangDokUpload_OrdnerPDF)
        Me.Controls.Add(Me.TxtVorgangDokUpload_OrdnerArchivUngültigPDF)
        Me.Controls.Add(Me.TxtVorgangDokUpload_OrdnerArchivPDF)
        Me.Controls.Add(Me.LblVorgangDokUpload_OrdnerArchivUngültigPDF)
        Me.Controls.Add(Me.TxtVorgangDokUpload_OrdnerPDF)
        Me.Controls.Add(Me.LblVorgangDokUpload_OrdnerArchivPDF)
        Me.Controls.Add(Me.LblVorgangDokUpload_OrdnerPDF)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncVorgangDokUpload"
        Me.Text = "FrmEinstSyncDokUpload"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents LblVorgangDokUpload_OrdnerPDF As Label
    Friend WithEvents TxtVorgangDokUpload_OrdnerPDF As TextBox
    Friend WithEvents CmdVorgangDokUpload_OrdnerPDF As Button
    Friend WithEvents LblVorgangDokUploadGS_RegEx As Label
    Friend WithEvents TxtVorgangDokUploadGS_RegEx As TextBox
    Friend WithEvents LblHinweis As Label
    Friend WithEvents LblVorgangDokUpload_OrdnerArchivPDF As Label
    Friend WithEvents TxtVorgangDokUpload_OrdnerArchivPDF As TextBox
    Friend WithEvents CmdVorgangDokUpload_OrdnerArchivPDF As Button
    Friend WithEvents LblVorgangDokUpload_OrdnerArchivUngültigPDF As Label
    Friend WithEvents TxtVorgangDokUpload_OrdnerArchivUngültigPDF As TextBox
    Friend WithEvents CmdVorgangDokUpload_OrdnerArchivUngültigPDF As Button
    Friend WithEvents LblVorschau As Label
    Friend WithEvents ChkVorgangDokUpload_Aktiv As CheckBox
    Friend WithEvents LblRegExHinweis As Label
    Friend WithEvents LblVorgangDokUploadLS_RegEx As Label
    Friend WithEvents TxtVorgangDokUploadLS_RegEx As TextBox
    Friend WithEvents LblVorgangDokUploadRE_RegEx As Label
    Friend WithEvents TxtVorgangDokUploadRE_RegEx As TextBox
    Friend WithEvents LblVorgangDokUpload_Musterdateiname As Label
    Friend WithEvents TxtVorgangDokUpload_Musterdateiname As TextBox
    Friend WithEvents Label1 As Label
End Class
