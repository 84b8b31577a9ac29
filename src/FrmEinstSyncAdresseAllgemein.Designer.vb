<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncAdresseAllgemein
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim TabControlStyle1 As PureComponents.EntrySet.Controls.TabControlStyle = New PureComponents.EntrySet.Controls.TabControlStyle()
        Dim TabButtonStyle1 As PureComponents.EntrySet.Controls.TabButtonStyle = New PureComponents.EntrySet.Controls.TabButtonStyle()
        Dim TabControlStyle2 As PureComponents.EntrySet.Controls.TabControlStyle = New PureComponents.EntrySet.Controls.TabControlStyle()
        Dim TabButtonStyle2 As PureComponents.EntrySet.Controls.TabButtonStyle = New PureComponents.EntrySet.Controls.TabButtonStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstSyncAdresseAllgemein))
        Dim TabControlStyle3 As PureComponents.EntrySet.Controls.TabControlStyle = New PureComponents.EntrySet.Controls.TabControlStyle()
        Dim TabButtonStyle3 As PureComponents.EntrySet.Controls.TabButtonStyle = New PureComponents.EntrySet.Controls.TabButtonStyle()
        Dim TabControlStyle4 As PureComponents.EntrySet.Controls.TabControlStyle = New PureComponents.EntrySet.Controls.TabControlStyle()
        Dim TabButtonStyle4 As PureComponents.EntrySet.Controls.TabButtonStyle = New PureComponents.EntrySet.Controls.TabButtonStyle()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.ChkAdrSyncAll = New System.Windows.Forms.CheckBox()
        Me.LblBPAdrNR_Neu_ab = New System.Windows.Forms.Label()
        Me.TxtBPAdrNR_Neu_ab = New System.Windows.Forms.TextBox()
        Me.ChkADROhneKKUseStdAdrNr = New System.Windows.Forms.CheckBox()
        Me.TxtAdrDummyNrOhneKK = New System.Windows.Forms.TextBox()
        Me.TC_UPorDOWN = New PureComponents.EntrySet.Controls.TabControl()
        Me.TP_Adresse_B2BDown = New PureComponents.EntrySet.Controls.TabPage()
        Me.CmdAdrDwn_B2BDefaultAuthId = New System.Windows.Forms.Button()
        Me.TxtAdrDwn_B2BDefaultAuthId = New System.Windows.Forms.TextBox()
        Me.LblAdresseB2BStandardwert = New System.Windows.Forms.Label()
        Me.LblAdresseB2B_Down_Hinweis = New System.Windows.Forms.Label()
        Me.TP_AdresseUp = New PureComponents.EntrySet.Controls.TabPage()
        Me.ChkAdrUp_Aktiv = New System.Windows.Forms.CheckBox()
        Me.LblAdresse_Up_Hinweis = New System.Windows.Forms.Label()
        Me.TP_AdresseDown = New PureComponents.EntrySet.Controls.TabPage()
        Me.GroupBoxDubletten = New System.Windows.Forms.GroupBox()
        Me.CmdDubletten_PlaySound = New System.Windows.Forms.Button()
        Me.CmdDubletten_OpenFile = New System.Windows.Forms.Button()
        Me.TxtDublettenKlangdatei = New System.Windows.Forms.TextBox()
        Me.ChkDublettenPlaySound = New System.Windows.Forms.CheckBox()
        Me.ChkDublettenSendmail = New System.Windows.Forms.CheckBox()
        Me.ChkDublettenCheckAktiv = New System.Windows.Forms.CheckBox()
        Me.ChkDublettenCheckAspEmail = New System.Windows.Forms.CheckBox()
        Me.ChkNoStdHakenBeiASP = New System.Windows.Forms.CheckBox()
        Me.ChkNoStdHakenBeiAns = New System.Windows.Forms.CheckBox()
        Me.chkNoSyncShippingAddress = New System.Windows.Forms.CheckBox()
        Me.PanelOben.SuspendLayout()
        CType(Me.TC_UPorDOWN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TC_UPorDOWN.SuspendLayout()
        Me.TP_Adresse_B2BDown.SuspendLayout()
        Me.TP_AdresseUp.SuspendLayout()
        Me.TP_AdresseDown.SuspendLayout()
        Me.GroupBoxDubletten.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(813, 46)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(181, 24)
        Me.LblHeadline.TabIndex = 0
        Me.LblHeadline.Text = "Adressen Allgemein"
        '
        'ChkAdrSyncAll
        '
        Me.ChkAdrSyncAll.AutoSize = True
        Me.ChkAdrSyncAll.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkAdrSyncAll.Location = New System.Drawing.Point(18, 59)
        Me.ChkAdrSyncAll.Name = "ChkAdrSyncAll"
        Me.ChkAdrSyncAll.Size = New System.Drawing.Size(473, 17)
        Me.ChkAdrSyncAll.TabIndex = 4
        Me.ChkAdrSyncAll.Text = "alle neuen Adressen vom Shop im büro+ anlegen (und nicht nur die, die eine Bestel" &
    "lung haben)"
        Me.ChkAdrSyncAll.UseVisualStyleBackColor = False
        '
        'LblBPAdrNR_Neu_ab
        '
        Me.LblBPAdrNR_Neu_ab.AutoSize = True
        Me.LblBPAdrNR_Neu_ab.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LblBPAdrNR_Neu_ab.Location = New System.Drawing.Point(15, 13)
        Me.LblBPAdrNR_Neu_ab.Name = "LblBPAdrNR_Neu_ab"
        Me.LblBPAdrNR_Neu_ab.Size = New System.Drawing.Size(158, 13)
        Me.LblBPAdrNR_Neu_ab.TabIndex = 0
        Me.LblBPAdrNR_Neu_ab.Text = "Neue Adressnummer suchen ab"
        '
        'TxtBPAdrNR_Neu_ab
        '
        Me.TxtBPAdrNR_Neu_ab.Location = New System.Drawing.Point(179, 10)
        Me.TxtBPAdrNR_Neu_ab.Name = "TxtBPAdrNR_Neu_ab"
        Me.TxtBPAdrNR_Neu_ab.Size = New System.Drawing.Size(80, 20)
        Me.TxtBPAdrNR_Neu_ab.TabIndex = 1
        '
        'ChkADROhneKKUseStdAdrNr
        '
        Me.ChkADROhneKKUseStdAdrNr.AutoSize = True
        Me.ChkADROhneKKUseStdAdrNr.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkADROhneKKUseStdAdrNr.Location = New System.Drawing.Point(18, 36)
        Me.ChkADROhneKKUseStdAdrNr.Name = "ChkADROhneKKUseStdAdrNr"
        Me.ChkADROhneKKUseStdAdrNr.Size = New System.Drawing.Size(347, 17)
        Me.ChkADROhneKKUseStdAdrNr.TabIndex = 2
        Me.ChkADROhneKKUseStdAdrNr.Text = "Kundenadressen OHNE Kundenkonto auf Standardadresse buchen"
        Me.ChkADROhneKKUseStdAdrNr.UseVisualStyleBackColor = False
        '
        'TxtAdrDummyNrOhneKK
        '
        Me.TxtAdrDummyNrOhneKK.Location = New System.Drawing.Point(378, 34)
        Me.TxtAdrDummyNrOhneKK.Name = "TxtAdrDummyNrOhneKK"
        Me.TxtAdrDummyNrOhneKK.Size = New System.Drawing.Size(80, 20)
        Me.TxtAdrDummyNrOhneKK.TabIndex = 3
        '
        'TC_UPorDOWN
        '
        Me.TC_UPorDOWN.Controls.Add(Me.TP_AdresseDown)
        Me.TC_UPorDOWN.Location = New System.Drawing.Point(16, 52)
        Me.TC_UPorDOWN.Name = "TC_UPorDOWN"
        Me.TC_UPorDOWN.Pages.AddRange(New PureComponents.EntrySet.Controls.TabPage() {Me.TP_AdresseDown, Me.TP_AdresseUp, Me.TP_Adresse_B2BDown})
        Me.TC_UPorDOWN.Size = New System.Drawing.Size(766, 340)
        TabControlStyle1.BackColor = System.Drawing.Color.LightSteelBlue
        TabControlStyle1.TabButtonStyle = TabButtonStyle1
        Me.TC_UPorDOWN.Style = TabControlStyle1
        Me.TC_UPorDOWN.TabIndex = 2
        '
        'TP_Adresse_B2BDown
        '
        Me.TP_Adresse_B2BDown.Controls.Add(Me.CmdAdrDwn_B2BDefaultAuthId)
        Me.TP_Adresse_B2BDown.Controls.Add(Me.TxtAdrDwn_B2BDefaultAuthId)
        Me.TP_Adresse_B2BDown.Controls.Add(Me.LblAdresseB2BStandardwert)
        Me.TP_Adresse_B2BDown.Controls.Add(Me.LblAdresseB2B_Down_Hinweis)
        Me.TP_Adresse_B2BDown.Location = New System.Drawing.Point(1, 22)
        Me.TP_Adresse_B2BDown.Name = "TP_Adresse_B2BDown"
        Me.TP_Adresse_B2BDown.Size = New System.Drawing.Size(744, 317)
        TabControlStyle2.TabButtonStyle = TabButtonStyle2
        Me.TP_Adresse_B2BDown.Style = TabControlStyle2
        Me.TP_Adresse_B2BDown.TabIndex = 2
        Me.TP_Adresse_B2BDown.Text = "B2B Suite"
        '
        'CmdAdrDwn_B2BDefaultAuthId
        '
        Me.CmdAdrDwn_B2BDefaultAuthId.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdAdrDwn_B2BDefaultAuthId.BackColor = System.Drawing.Color.Red
        Me.CmdAdrDwn_B2BDefaultAuthId.ForeColor = System.Drawing.Color.White
        Me.CmdAdrDwn_B2BDefaultAuthId.Location = New System.Drawing.Point(551, 79)
        Me.CmdAdrDwn_B2BDefaultAuthId.Name = "CmdAdrDwn_B2BDefaultAuthId"
        Me.CmdAdrDwn_B2BDefaultAuthId.Size = New System.Drawing.Size(100, 23)
        Me.CmdAdrDwn_B2BDefaultAuthId.TabIndex = 28
        Me.CmdAdrDwn_B2BDefaultAuthId.Text = "Liste..."
        Me.CmdAdrDwn_B2BDefaultAuthId.UseVisualStyleBackColor = False
        '
        'TxtAdrDwn_B2BDefaultAuthId
        '
        Me.TxtAdrDwn_B2BDefaultAuthId.Location = New System.Drawing.Point(551, 44)
        Me.TxtAdrDwn_B2BDefaultAuthId.Name = "TxtAdrDwn_B2BDefaultAuthId"
        Me.TxtAdrDwn_B2BDefaultAuthId.Size = New System.Drawing.Size(64, 20)
        Me.TxtAdrDwn_B2BDefaultAuthId.TabIndex = 5
        '
        'LblAdresseB2BStandardwert
        '
        Me.LblAdresseB2BStandardwert.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LblAdresseB2BStandardwert.Location = New System.Drawing.Point(15, 36)
        Me.LblAdresseB2BStandardwert.Name = "LblAdresseB2BStandardwert"
        Me.LblAdresseB2BStandardwert.Size = New System.Drawing.Size(523, 56)
        Me.LblAdresseB2BStandardwert.TabIndex = 4
        Me.LblAdresseB2BStandardwert.Text = resources.GetString("LblAdresseB2BStandardwert.Text")
        '
        'LblAdresseB2B_Down_Hinweis
        '
        Me.LblAdresseB2B_Down_Hinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblAdresseB2B_Down_Hinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAdresseB2B_Down_Hinweis.Location = New System.Drawing.Point(16, 136)
        Me.LblAdresseB2B_Down_Hinweis.Name = "LblAdresseB2B_Down_Hinweis"
        Me.LblAdresseB2B_Down_Hinweis.Size = New System.Drawing.Size(713, 44)
        Me.LblAdresseB2B_Down_Hinweis.TabIndex = 2
        Me.LblAdresseB2B_Down_Hinweis.Text = "Diese Funktion steht nur mit einer Lizenzerweiterung zur Verfügung"
        Me.LblAdresseB2B_Down_Hinweis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TP_AdresseUp
        '
        Me.TP_AdresseUp.Controls.Add(Me.ChkAdrUp_Aktiv)
        Me.TP_AdresseUp.Controls.Add(Me.LblAdresse_Up_Hinweis)
        Me.TP_AdresseUp.Location = New System.Drawing.Point(1, 22)
        Me.TP_AdresseUp.Name = "TP_AdresseUp"
        Me.TP_AdresseUp.Size = New System.Drawing.Size(744, 317)
        TabControlStyle3.TabButtonStyle = TabButtonStyle3
        Me.TP_AdresseUp.Style = TabControlStyle3
        Me.TP_AdresseUp.TabIndex = 1
        Me.TP_AdresseUp.Text = "Upload (büro+ to shop)"
        '
        'ChkAdrUp_Aktiv
        '
        Me.ChkAdrUp_Aktiv.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkAdrUp_Aktiv.Location = New System.Drawing.Point(24, 17)
        Me.ChkAdrUp_Aktiv.Name = "ChkAdrUp_Aktiv"
        Me.ChkAdrUp_Aktiv.Size = New System.Drawing.Size(704, 36)
        Me.ChkAdrUp_Aktiv.TabIndex = 2
        Me.ChkAdrUp_Aktiv.Text = "Kunden im Shop aktualisieren, wenn sie im büro+ eine Änderung haben (welche Felde" &
    "r wie aktualisiert werden stellt man in der Feldzuweisung bei Adresse ---> büro+" &
    " 2 shopware ein)"
        Me.ChkAdrUp_Aktiv.UseVisualStyleBackColor = False
        '
        'LblAdresse_Up_Hinweis
        '
        Me.LblAdresse_Up_Hinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblAdresse_Up_Hinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAdresse_Up_Hinweis.Location = New System.Drawing.Point(20, 67)
        Me.LblAdresse_Up_Hinweis.Name = "LblAdresse_Up_Hinweis"
        Me.LblAdresse_Up_Hinweis.Size = New System.Drawing.Size(713, 44)
        Me.LblAdresse_Up_Hinweis.TabIndex = 1
        Me.LblAdresse_Up_Hinweis.Text = "Diese Funktion steht nur mit einer Lizenzerweiterung zur Verfügung"
        Me.LblAdresse_Up_Hinweis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TP_AdresseDown
        '
        Me.TP_AdresseDown.Controls.Add(Me.chkNoSyncShippingAddress)
        Me.TP_AdresseDown.Controls.Add(Me.GroupBoxDubletten)
        Me.TP_AdresseDown.Controls.Add(Me.TxtAdrDummyNrOhneKK)
        Me.TP_AdresseDown.Controls.Add(Me.ChkNoStdHakenBeiASP)
        Me.TP_AdresseDown.Controls.Add(Me.ChkNoStdHakenBeiAns)
        Me.TP_AdresseDown.Controls.Add(Me.ChkAdrSyncAll)
        Me.TP_AdresseDown.Controls.Add(Me.ChkADROhneKKUseStdAdrNr)
        Me.TP_AdresseDown.Controls.Add(Me.LblBPAdrNR_Neu_ab)
        Me.TP_AdresseDown.Controls.Add(Me.TxtBPAdrNR_Neu_ab)
        Me.TP_AdresseDown.Location = New System.Drawing.Point(1, 22)
        Me.TP_AdresseDown.Name = "TP_AdresseDown"
        Me.TP_AdresseDown.Size = New System.Drawing.Size(764, 317)
        TabControlStyle4.BackColor = System.Drawing.Color.LightSteelBlue
        TabControlStyle4.TabButtonStyle = TabButtonStyle4
        Me.TP_AdresseDown.Style = TabControlStyle4
        Me.TP_AdresseDown.TabIndex = 0
        Me.TP_AdresseDown.Text = "Download (shop to büro+)"
        '
        'GroupBoxDubletten
        '
        Me.GroupBoxDubletten.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBoxDubletten.Controls.Add(Me.CmdDubletten_PlaySound)
        Me.GroupBoxDubletten.Controls.Add(Me.CmdDubletten_OpenFile)
        Me.GroupBoxDubletten.Controls.Add(Me.TxtDublettenKlangdatei)
        Me.GroupBoxDubletten.Controls.Add(Me.ChkDublettenPlaySound)
        Me.GroupBoxDubletten.Controls.Add(Me.ChkDublettenSendmail)
        Me.GroupBoxDubletten.Controls.Add(Me.ChkDublettenCheckAktiv)
        Me.GroupBoxDubletten.Controls.Add(Me.ChkDublettenCheckAspEmail)
        Me.GroupBoxDubletten.Location = New System.Drawing.Point(18, 116)
        Me.GroupBoxDubletten.Name = "GroupBoxDubletten"
        Me.GroupBoxDubletten.Size = New System.Drawing.Size(597, 127)
        Me.GroupBoxDubletten.TabIndex = 8
        Me.GroupBoxDubletten.TabStop = False
        Me.GroupBoxDubletten.Text = "Dubletten..."
        '
        'CmdDubletten_PlaySound
        '
        Me.CmdDubletten_PlaySound.Image = My.Resources.Resources.sound
        Me.CmdDubletten_PlaySound.Location = New System.Drawing.Point(458, 86)
        Me.CmdDubletten_PlaySound.Name = "CmdDubletten_PlaySound"
        Me.CmdDubletten_PlaySound.Size = New System.Drawing.Size(24, 20)
        Me.CmdDubletten_PlaySound.TabIndex = 6
        Me.CmdDubletten_PlaySound.UseVisualStyleBackColor = True
        '
        'CmdDubletten_OpenFile
        '
        Me.CmdDubletten_OpenFile.Location = New System.Drawing.Point(425, 86)
        Me.CmdDubletten_OpenFile.Name = "CmdDubletten_OpenFile"
        Me.CmdDubletten_OpenFile.Size = New System.Drawing.Size(27, 20)
        Me.CmdDubletten_OpenFile.TabIndex = 5
        Me.CmdDubletten_OpenFile.Text = "..."
        Me.CmdDubletten_OpenFile.UseVisualStyleBackColor = True
        '
        'TxtDublettenKlangdatei
        '
        Me.TxtDublettenKlangdatei.Location = New System.Drawing.Point(217, 86)
        Me.TxtDublettenKlangdatei.Name = "TxtDublettenKlangdatei"
        Me.TxtDublettenKlangdatei.Size = New System.Drawing.Size(202, 20)
        Me.TxtDublettenKlangdatei.TabIndex = 4
        '
        'ChkDublettenPlaySound
        '
        Me.ChkDublettenPlaySound.AutoSize = True
        Me.ChkDublettenPlaySound.Location = New System.Drawing.Point(23, 88)
        Me.ChkDublettenPlaySound.Name = "ChkDublettenPlaySound"
        Me.ChkDublettenPlaySound.Size = New System.Drawing.Size(188, 17)
        Me.ChkDublettenPlaySound.TabIndex = 3
        Me.ChkDublettenPlaySound.Text = "Klang bei Dublettenfund abspielen"
        Me.ChkDublettenPlaySound.UseVisualStyleBackColor = True
        '
        'ChkDublettenSendmail
        '
        Me.ChkDublettenSendmail.AutoSize = True
        Me.ChkDublettenSendmail.Location = New System.Drawing.Point(23, 65)
        Me.ChkDublettenSendmail.Name = "ChkDublettenSendmail"
        Me.ChkDublettenSendmail.Size = New System.Drawing.Size(170, 17)
        Me.ChkDublettenSendmail.TabIndex = 2
        Me.ChkDublettenSendmail.Text = "Mail bei Dublettenfund senden"
        Me.ChkDublettenSendmail.UseVisualStyleBackColor = True
        '
        'ChkDublettenCheckAktiv
        '
        Me.ChkDublettenCheckAktiv.AutoSize = True
        Me.ChkDublettenCheckAktiv.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkDublettenCheckAktiv.Location = New System.Drawing.Point(6, 19)
        Me.ChkDublettenCheckAktiv.Name = "ChkDublettenCheckAktiv"
        Me.ChkDublettenCheckAktiv.Size = New System.Drawing.Size(369, 17)
        Me.ChkDublettenCheckAktiv.TabIndex = 0
        Me.ChkDublettenCheckAktiv.Text = "Beim Download von neuen Adressen eine Dublettenprüfung durchführen"
        Me.ChkDublettenCheckAktiv.UseVisualStyleBackColor = False
        '
        'ChkDublettenCheckAspEmail
        '
        Me.ChkDublettenCheckAspEmail.AutoSize = True
        Me.ChkDublettenCheckAspEmail.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkDublettenCheckAspEmail.Location = New System.Drawing.Point(23, 42)
        Me.ChkDublettenCheckAspEmail.Name = "ChkDublettenCheckAspEmail"
        Me.ChkDublettenCheckAspEmail.Size = New System.Drawing.Size(529, 17)
        Me.ChkDublettenCheckAspEmail.TabIndex = 1
        Me.ChkDublettenCheckAspEmail.Text = "Dublette automatisch zuweisen, wenn mind. 1 Ansprechpartner der Adresse die gleic" &
    "he e-Mail Adresse hat."
        Me.ChkDublettenCheckAspEmail.UseVisualStyleBackColor = False
        '
        'ChkNoStdHakenBeiASP
        '
        Me.ChkNoStdHakenBeiASP.AutoSize = True
        Me.ChkNoStdHakenBeiASP.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkNoStdHakenBeiASP.Location = New System.Drawing.Point(18, 282)
        Me.ChkNoStdHakenBeiASP.Name = "ChkNoStdHakenBeiASP"
        Me.ChkNoStdHakenBeiASP.Size = New System.Drawing.Size(520, 17)
        Me.ChkNoStdHakenBeiASP.TabIndex = 7
        Me.ChkNoStdHakenBeiASP.Text = "Der Standard-Haken für Ansprechpartner einer Anschrift wird NICHT auf den Shop-Be" &
    "steller verschoben!"
        Me.ChkNoStdHakenBeiASP.UseVisualStyleBackColor = False
        '
        'ChkNoStdHakenBeiAns
        '
        Me.ChkNoStdHakenBeiAns.AutoSize = True
        Me.ChkNoStdHakenBeiAns.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ChkNoStdHakenBeiAns.Location = New System.Drawing.Point(18, 259)
        Me.ChkNoStdHakenBeiAns.Name = "ChkNoStdHakenBeiAns"
        Me.ChkNoStdHakenBeiAns.Size = New System.Drawing.Size(544, 17)
        Me.ChkNoStdHakenBeiAns.TabIndex = 6
        Me.ChkNoStdHakenBeiAns.Text = "Der Standard-Haken für Liefer- und Rechnungsanschrift wird NICHT auf die Shop-Bes" &
    "telladresse verschoben!"
        Me.ChkNoStdHakenBeiAns.UseVisualStyleBackColor = False
        '
        'chkNoSyncShippingAddress
        '
        Me.chkNoSyncShippingAddress.AutoSize = True
        Me.chkNoSyncShippingAddress.BackColor = System.Drawing.Color.LightSteelBlue
        Me.chkNoSyncShippingAddress.Location = New System.Drawing.Point(18, 82)
        Me.chkNoSyncShippingAddress.Name = "chkNoSyncShippingAddress"
        Me.chkNoSyncShippingAddress.Size = New System.Drawing.Size(736, 17)
        Me.chkNoSyncShippingAddress.TabIndex = 5
        Me.chkNoSyncShippingAddress.Text = "niemals alle weiteren Adressen des Kunden in die Adress-Stammdaten von büro+ über" &
    "nehmen (für Firmen, die selbst Dropshipping anbieten interessant)"
        Me.chkNoSyncShippingAddress.UseVisualStyleBackColor = False
        '
        'FrmEinstSyncAdresseAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(813, 546)
        Me.Controls.Add(Me.TC_UPorDOWN)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEinstSyncAdresseAllgemein"
        Me.Text = "FrmEinstSyncAdresseAllgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.TC_UPorDOWN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TC_UPorDOWN.ResumeLayout(False)
        Me.TP_Adresse_B2BDown.ResumeLayout(False)
        Me.TP_Adresse_B2BDown.PerformLayout()
        Me.TP_AdresseUp.ResumeLayout(False)
        Me.TP_AdresseDown.ResumeLayout(False)
        Me.TP_AdresseDown.PerformLayout()
        Me.GroupBoxDubletten.ResumeLayout(False)
        Me.GroupBoxDubletten.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents ChkAdrSyncAll As CheckBox
    Friend WithEvents LblBPAdrNR_Neu_ab As Label
    Friend WithEvents TxtBPAdrNR_Neu_ab As TextBox
    Friend WithEvents ChkADROhneKKUseStdAdrNr As CheckBox
    Friend WithEvents TxtAdrDummyNrOhneKK As TextBox
    Friend WithEvents TC_UPorDOWN As PureComponents.EntrySet.Controls.TabControl
    Friend WithEvents TP_AdresseDown As PureComponents.EntrySet.Controls.TabPage
    Friend WithEvents ChkDublettenCheckAktiv As CheckBox
    Friend WithEvents GroupBoxDubletten As GroupBox
    Friend WithEvents ChkDublettenCheckAspEmail As CheckBox
    Friend WithEvents ChkNoStdHakenBeiASP As CheckBox
    Friend WithEvents ChkNoStdHakenBeiAns As CheckBox
    Friend WithEvents ChkDublettenSendmail As CheckBox
    Friend WithEvents CmdDubletten_OpenFile As Button
    Friend WithEvents TxtDublettenKlangdatei As TextBox
    Friend WithEvents ChkDublettenPlaySound As CheckBox
    Friend WithEvents CmdDubletten_PlaySound As Button
    Friend WithEvents TP_AdresseUp As PureComponents.EntrySet.Controls.TabPage
    Friend WithEvents ChkAdrUp_Aktiv As CheckBox
    Friend WithEvents LblAdresse_Up_Hinweis As Label
    Friend WithEvents TP_Adresse_B2BDown As PureComponents.EntrySet.Controls.TabPage
    Friend WithEvents LblAdresseB2B_Down_Hinweis As Label
    Friend WithEvents LblAdresseB2BStandardwert As Label
    Friend WithEvents TxtAdrDwn_B2BDefaultAuthId As TextBox
    Friend WithEvents CmdAdrDwn_B2BDefaultAuthId As Button
    Friend WithEvents chkNoSyncShippingAddress As CheckBox
End Class
