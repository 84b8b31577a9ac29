<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncAllgemein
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstSyncAllgemein))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.LblIDCrypto = New System.Windows.Forms.Label()
        Me.GroupBoxCryptoID = New System.Windows.Forms.GroupBox()
        Me.CmdCryptoGenerieren = New System.Windows.Forms.Button()
        Me.TxtIDCrypto = New System.Windows.Forms.TextBox()
        Me.GroupBoxHauptspracheID = New System.Windows.Forms.GroupBox()
        Me.CmdHauptspracheIDändern = New System.Windows.Forms.Button()
        Me.ComboHauptspracheID = New System.Windows.Forms.ComboBox()
        Me.TxtHauptspracheID = New System.Windows.Forms.TextBox()
        Me.LblHauptspracheID = New System.Windows.Forms.Label()
        Me.LblShopwareversion = New System.Windows.Forms.Label()
        Me.TxtSWVersion_1 = New System.Windows.Forms.TextBox()
        Me.TxtSWVersion_2 = New System.Windows.Forms.TextBox()
        Me.TxtSWVersion_3 = New System.Windows.Forms.TextBox()
        Me.TxtSWVersion_4 = New System.Windows.Forms.TextBox()
        Me.LblShopwareversion_1 = New System.Windows.Forms.Label()
        Me.LblShopwareversion_2 = New System.Windows.Forms.Label()
        Me.LblShopwareversion_3 = New System.Windows.Forms.Label()
        Me.CmdSWVersionsetzen = New System.Windows.Forms.Button()
        Me.LblSWVersionHinweis = New System.Windows.Forms.Label()
        Me.GrpBoxHauptWaehrungID = New System.Windows.Forms.GroupBox()
        Me.CmdHauptwaehrungIDändern = New System.Windows.Forms.Button()
        Me.ComboHauptWaehrungID = New System.Windows.Forms.ComboBox()
        Me.TxtHauptWaehrungID = New System.Windows.Forms.TextBox()
        Me.LblHauptwaehrungID = New System.Windows.Forms.Label()
        Me.CmdChangeCrypto = New System.Windows.Forms.Button()
        Me.PanelOben.SuspendLayout()
        Me.GroupBoxCryptoID.SuspendLayout()
        Me.GroupBoxHauptspracheID.SuspendLayout()
        Me.GrpBoxHauptWaehrungID.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 41)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(558, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Allgemeingültige Einstellungen für alle Synchronisationsaufgaben"
        '
        'LblIDCrypto
        '
        Me.LblIDCrypto.BackColor = System.Drawing.Color.LemonChiffon
        Me.LblIDCrypto.Location = New System.Drawing.Point(6, 29)
        Me.LblIDCrypto.Name = "LblIDCrypto"
        Me.LblIDCrypto.Size = New System.Drawing.Size(736, 106)
        Me.LblIDCrypto.TabIndex = 1
        Me.LblIDCrypto.Text = "Die eindeutigen ID's, die der Shop erfordert werden aus den ID's von büro+ gebilde" &
    "t. Damit das funktioniert wird eine kryptische Zahlen- / Buchstabenkombination v" &
    "or die ID gesetzt."
        '
        'GroupBoxCryptoID
        '
        Me.GroupBoxCryptoID.Controls.Add(Me.CmdChangeCrypto)
        Me.GroupBoxCryptoID.Controls.Add(Me.CmdCryptoGenerieren)
        Me.GroupBoxCryptoID.Controls.Add(Me.TxtIDCrypto)
        Me.GroupBoxCryptoID.Controls.Add(Me.LblIDCrypto)
        Me.GroupBoxCryptoID.Location = New System.Drawing.Point(16, 106)
        Me.GroupBoxCryptoID.Name = "GroupBoxCryptoID"
        Me.GroupBoxCryptoID.Size = New System.Drawing.Size(773, 170)
        Me.GroupBoxCryptoID.TabIndex = 3
        Me.GroupBoxCryptoID.TabStop = False
        Me.GroupBoxCryptoID.Text = "Crypto ID"
        '
        'CmdCryptoGenerieren
        '
        Me.CmdCryptoGenerieren.Location = New System.Drawing.Point(407, 138)
        Me.CmdCryptoGenerieren.Name = "CmdCryptoGenerieren"
        Me.CmdCryptoGenerieren.Size = New System.Drawing.Size(163, 21)
        Me.CmdCryptoGenerieren.TabIndex = 1
        Me.CmdCryptoGenerieren.Text = "Crypto-ID neu generieren"
        Me.CmdCryptoGenerieren.UseVisualStyleBackColor = True
        '
        'TxtIDCrypto
        '
        Me.TxtIDCrypto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIDCrypto.Location = New System.Drawing.Point(6, 138)
        Me.TxtIDCrypto.Name = "TxtIDCrypto"
        Me.TxtIDCrypto.Size = New System.Drawing.Size(395, 22)
        Me.TxtIDCrypto.TabIndex = 0
        '
        'GroupBoxHauptspracheID
        '
        Me.GroupBoxHauptspracheID.Controls.Add(Me.CmdHauptspracheIDändern)
        Me.GroupBoxHauptspracheID.Controls.Add(Me.ComboHauptspracheID)
        Me.GroupBoxHauptspracheID.Controls.Add(Me.TxtHauptspracheID)
        Me.GroupBoxHauptspracheID.Controls.Add(Me.LblHauptspracheID)
        Me.GroupBoxHauptspracheID.Location = New System.Drawing.Point(16, 282)
        Me.GroupBoxHauptspracheID.Name = "GroupBoxHauptspracheID"
        Me.GroupBoxHauptspracheID.Size = New System.Drawing.Size(773, 145)
        Me.GroupBoxHauptspracheID.TabIndex = 4
        Me.GroupBoxHauptspracheID.TabStop = False
        Me.GroupBoxHauptspracheID.Text = "Hauptsprache festlegen"
        '
        'CmdHauptspracheIDändern
        '
        Me.CmdHauptspracheIDändern.Location = New System.Drawing.Point(407, 112)
        Me.CmdHauptspracheIDändern.Name = "CmdHauptspracheIDändern"
        Me.CmdHauptspracheIDändern.Size = New System.Drawing.Size(76, 21)
        Me.CmdHauptspracheIDändern.TabIndex = 1
        Me.CmdHauptspracheIDändern.Text = "ändern..."
        Me.CmdHauptspracheIDändern.UseVisualStyleBackColor = True
        '
        'ComboHauptspracheID
        '
        Me.ComboHauptspracheID.FormattingEnabled = True
        Me.ComboHauptspracheID.Location = New System.Drawing.Point(6, 112)
        Me.ComboHauptspracheID.Name = "ComboHauptspracheID"
        Me.ComboHauptspracheID.Size = New System.Drawing.Size(395, 21)
        Me.ComboHauptspracheID.TabIndex = 0
        Me.ComboHauptspracheID.Tag = "INDIREKT"
        '
        'TxtHauptspracheID
        '
        Me.TxtHauptspracheID.Location = New System.Drawing.Point(593, 110)
        Me.TxtHauptspracheID.Name = "TxtHauptspracheID"
        Me.TxtHauptspracheID.Size = New System.Drawing.Size(63, 20)
        Me.TxtHauptspracheID.TabIndex = 2
        '
        'LblHauptspracheID
        '
        Me.LblHauptspracheID.BackColor = System.Drawing.Color.LemonChiffon
        Me.LblHauptspracheID.Location = New System.Drawing.Point(6, 16)
        Me.LblHauptspracheID.Name = "LblHauptspracheID"
        Me.LblHauptspracheID.Size = New System.Drawing.Size(736, 93)
        Me.LblHauptspracheID.TabIndex = 1
        Me.LblHauptspracheID.Text = resources.GetString("LblHauptspracheID.Text")
        '
        'LblShopwareversion
        '
        Me.LblShopwareversion.AutoSize = True
        Me.LblShopwareversion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShopwareversion.Location = New System.Drawing.Point(21, 55)
        Me.LblShopwareversion.Name = "LblShopwareversion"
        Me.LblShopwareversion.Size = New System.Drawing.Size(131, 20)
        Me.LblShopwareversion.TabIndex = 5
        Me.LblShopwareversion.Text = "Shopwareversion"
        '
        'TxtSWVersion_1
        '
        Me.TxtSWVersion_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSWVersion_1.Location = New System.Drawing.Point(158, 52)
        Me.TxtSWVersion_1.Name = "TxtSWVersion_1"
        Me.TxtSWVersion_1.Size = New System.Drawing.Size(27, 26)
        Me.TxtSWVersion_1.TabIndex = 0
        Me.TxtSWVersion_1.Tag = "indirekt"
        Me.TxtSWVersion_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtSWVersion_2
        '
        Me.TxtSWVersion_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSWVersion_2.Location = New System.Drawing.Point(211, 52)
        Me.TxtSWVersion_2.Name = "TxtSWVersion_2"
        Me.TxtSWVersion_2.Size = New System.Drawing.Size(27, 26)
        Me.TxtSWVersion_2.TabIndex = 1
        Me.TxtSWVersion_2.Tag = "indirekt"
        Me.TxtSWVersion_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtSWVersion_3
        '
        Me.TxtSWVersion_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSWVersion_3.Location = New System.Drawing.Point(264, 52)
        Me.TxtSWVersion_3.Name = "TxtSWVersion_3"
        Me.TxtSWVersion_3.Size = New System.Drawing.Size(27, 26)
        Me.TxtSWVersion_3.TabIndex = 2
        Me.TxtSWVersion_3.Tag = "indirekt"
        Me.TxtSWVersion_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtSWVersion_4
        '
        Me.TxtSWVersion_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSWVersion_4.Location = New System.Drawing.Point(317, 52)
        Me.TxtSWVersion_4.Name = "TxtSWVersion_4"
        Me.TxtSWVersion_4.Size = New System.Drawing.Size(27, 26)
        Me.TxtSWVersion_4.TabIndex = 3
        Me.TxtSWVersion_4.Tag = "indirekt"
        Me.TxtSWVersion_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblShopwareversion_1
        '
        Me.LblShopwareversion_1.AutoSize = True
        Me.LblShopwareversion_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShopwareversion_1.Location = New System.Drawing.Point(191, 58)
        Me.LblShopwareversion_1.Name = "LblShopwareversion_1"
        Me.LblShopwareversion_1.Size = New System.Drawing.Size(14, 20)
        Me.LblShopwareversion_1.TabIndex = 10
        Me.LblShopwareversion_1.Text = "."
        '
        'LblShopwareversion_2
        '
        Me.LblShopwareversion_2.AutoSize = True
        Me.LblShopwareversion_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShopwareversion_2.Location = New System.Drawing.Point(244, 58)
        Me.LblShopwareversion_2.Name = "LblShopwareversion_2"
        Me.LblShopwareversion_2.Size = New System.Drawing.Size(14, 20)
        Me.LblShopwareversion_2.TabIndex = 11
        Me.LblShopwareversion_2.Text = "."
        '
        'LblShopwareversion_3
        '
        Me.LblShopwareversion_3.AutoSize = True
        Me.LblShopwareversion_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShopwareversion_3.Location = New System.Drawing.Point(297, 58)
        Me.LblShopwareversion_3.Name = "LblShopwareversion_3"
        Me.LblShopwareversion_3.Size = New System.Drawing.Size(14, 20)
        Me.LblShopwareversion_3.TabIndex = 12
        Me.LblShopwareversion_3.Text = "."
        '
        'CmdSWVersionsetzen
        '
        Me.CmdSWVersionsetzen.Location = New System.Drawing.Point(350, 55)
        Me.CmdSWVersionsetzen.Name = "CmdSWVersionsetzen"
        Me.CmdSWVersionsetzen.Size = New System.Drawing.Size(110, 23)
        Me.CmdSWVersionsetzen.TabIndex = 4
        Me.CmdSWVersionsetzen.Text = "Version setzen"
        Me.CmdSWVersionsetzen.UseVisualStyleBackColor = True
        '
        'LblSWVersionHinweis
        '
        Me.LblSWVersionHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblSWVersionHinweis.Location = New System.Drawing.Point(466, 44)
        Me.LblSWVersionHinweis.Name = "LblSWVersionHinweis"
        Me.LblSWVersionHinweis.Size = New System.Drawing.Size(322, 59)
        Me.LblSWVersionHinweis.TabIndex = 14
        Me.LblSWVersionHinweis.Text = "Shopwareversion Hinweis"
        '
        'GrpBoxHauptWaehrungID
        '
        Me.GrpBoxHauptWaehrungID.Controls.Add(Me.CmdHauptwaehrungIDändern)
        Me.GrpBoxHauptWaehrungID.Controls.Add(Me.ComboHauptWaehrungID)
        Me.GrpBoxHauptWaehrungID.Controls.Add(Me.TxtHauptWaehrungID)
        Me.GrpBoxHauptWaehrungID.Controls.Add(Me.LblHauptwaehrungID)
        Me.GrpBoxHauptWaehrungID.Location = New System.Drawing.Point(16, 433)
        Me.GrpBoxHauptWaehrungID.Name = "GrpBoxHauptWaehrungID"
        Me.GrpBoxHauptWaehrungID.Size = New System.Drawing.Size(773, 73)
        Me.GrpBoxHauptWaehrungID.TabIndex = 4
        Me.GrpBoxHauptWaehrungID.TabStop = False
        Me.GrpBoxHauptWaehrungID.Text = "Hauptwährung festlegen"
        '
        'CmdHauptwaehrungIDändern
        '
        Me.CmdHauptwaehrungIDändern.Location = New System.Drawing.Point(407, 41)
        Me.CmdHauptwaehrungIDändern.Name = "CmdHauptwaehrungIDändern"
        Me.CmdHauptwaehrungIDändern.Size = New System.Drawing.Size(76, 21)
        Me.CmdHauptwaehrungIDändern.TabIndex = 1
        Me.CmdHauptwaehrungIDändern.Text = "ändern..."
        Me.CmdHauptwaehrungIDändern.UseVisualStyleBackColor = True
        '
        'ComboHauptWaehrungID
        '
        Me.ComboHauptWaehrungID.FormattingEnabled = True
        Me.ComboHauptWaehrungID.Location = New System.Drawing.Point(6, 41)
        Me.ComboHauptWaehrungID.Name = "ComboHauptWaehrungID"
        Me.ComboHauptWaehrungID.Size = New System.Drawing.Size(395, 21)
        Me.ComboHauptWaehrungID.TabIndex = 0
        Me.ComboHauptWaehrungID.Tag = "INDIREKT"
        '
        'TxtHauptWaehrungID
        '
        Me.TxtHauptWaehrungID.Location = New System.Drawing.Point(593, 39)
        Me.TxtHauptWaehrungID.Name = "TxtHauptWaehrungID"
        Me.TxtHauptWaehrungID.Size = New System.Drawing.Size(63, 20)
        Me.TxtHauptWaehrungID.TabIndex = 2
        '
        'LblHauptwaehrungID
        '
        Me.LblHauptwaehrungID.BackColor = System.Drawing.Color.LemonChiffon
        Me.LblHauptwaehrungID.Location = New System.Drawing.Point(6, 16)
        Me.LblHauptwaehrungID.Name = "LblHauptwaehrungID"
        Me.LblHauptwaehrungID.Size = New System.Drawing.Size(736, 22)
        Me.LblHauptwaehrungID.TabIndex = 1
        Me.LblHauptwaehrungID.Text = "Eine Währung aus dem Shop muss die Hauptwährung sein."
        Me.LblHauptwaehrungID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdChangeCrypto
        '
        Me.CmdChangeCrypto.Location = New System.Drawing.Point(636, 138)
        Me.CmdChangeCrypto.Name = "CmdChangeCrypto"
        Me.CmdChangeCrypto.Size = New System.Drawing.Size(106, 21)
        Me.CmdChangeCrypto.TabIndex = 2
        Me.CmdChangeCrypto.Text = "Crypto im Shop ändern"
        Me.CmdChangeCrypto.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(800, 530)
        Me.Controls.Add(Me.LblSWVersionHinweis)
        Me.Controls.Add(Me.CmdSWVersionsetzen)
        Me.Controls.Add(Me.LblShopwareversion_3)
        Me.Controls.Add(Me.LblShopwareversion_2)
        Me.Controls.Add(Me.LblShopwareversion_1)
        Me.Controls.Add(Me.TxtSWVersion_4)
        Me.Controls.Add(Me.TxtSWVersion_3)
        Me.Controls.Add(Me.TxtSWVersion_2)
        Me.Controls.Add(Me.TxtSWVersion_1)
        Me.Controls.Add(Me.LblShopwareversion)
        Me.Controls.Add(Me.GrpBoxHauptWaehrungID)
        Me.Controls.Add(Me.GroupBoxHauptspracheID)
        Me.Controls.Add(Me.GroupBoxCryptoID)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncAllgemein"
        Me.Text = "FrmEinstSyncAllgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.GroupBoxCryptoID.ResumeLayout(False)
        Me.GroupBoxCryptoID.PerformLayout()
        Me.GroupBoxHauptspracheID.ResumeLayout(False)
        Me.GroupBoxHauptspracheID.PerformLayout()
        Me.GrpBoxHauptWaehrungID.ResumeLayout(False)
        Me.GrpBoxHauptWaehrungID.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents LblIDCrypto As Label
    Friend WithEvents GroupBoxCryptoID As GroupBox
    Friend WithEvents TxtIDCrypto As TextBox
    Friend WithEvents GroupBoxHauptspracheID As GroupBox
    Friend WithEvents LblHauptspracheID As Label
    Friend WithEvents TxtHauptspracheID As TextBox
    Friend WithEvents ComboHauptspracheID As ComboBox
    Friend WithEvents CmdHauptspracheIDändern As Button
    Friend WithEvents CmdCryptoGenerieren As Button
    Friend WithEvents LblShopwareversion As Label
    Friend WithEvents TxtSWVersion_1 As TextBox
    Friend WithEvents TxtSWVersion_2 As TextBox
    Friend WithEvents TxtSWVersion_3 As TextBox
    Friend WithEvents TxtSWVersion_4 As TextBox
    Friend WithEvents LblShopwareversion_1 As Label
    Friend WithEvents LblShopwareversion_2 As Label
    Friend WithEvents LblShopwareversion_3 As Label
    Friend WithEvents CmdSWVersionsetzen As Button
    Friend WithEvents LblSWVersionHinweis As Label
    Friend WithEvents GrpBoxHauptWaehrungID As GroupBox
    Friend WithEvents CmdHauptwaehrungIDändern As Button
    Friend WithEvents ComboHauptWaehrungID As ComboBox
    Friend WithEvents TxtHauptWaehrungID As TextBox
    Friend WithEvents LblHauptwaehrungID As Label
    Friend WithEvents CmdChangeCrypto As Button
End Class
