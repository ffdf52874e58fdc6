<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        pnlHeader = New Panel()
        lblSubtitle = New Label()
        lblTitle = New Label()
        PictureBox1 = New PictureBox()
        lblHeaderNote = New Label()
        grpStatus = New GroupBox()
        lblStatusTitle = New Label()
        lblUltraTitle = New Label()
        lblUltraDesc = New Label()
        lblUltraVNC = New Label()
        lblNoVNCTitle = New Label()
        lblNoVNCDesc = New Label()
        lblNoVNC = New Label()
        lblWebsockifyTitle = New Label()
        lblWebsockifyDesc = New Label()
        lblWebsockify = New Label()
        lblFirewallTitle = New Label()
        lblFirewallDesc = New Label()
        lblFirewall = New Label()
        lblGatewayTitle = New Label()
        lblGatewayDesc = New Label()
        lblGateway = New Label()
        btnInstall = New Button()
        btnCheck = New Button()
        btnResetPassword = New Button()
        lblRemoteURL = New Label()
        txtURL = New TextBox()
        btnOpenURL = New Button()
        grpLog = New GroupBox()
        lblActivityTitle = New Label()
        txtLog = New TextBox()
        pnlFooter = New Panel()
        lblFooterBrand = New Label()
        lblFooterServices = New Label()
        lnkWebsite = New LinkLabel()
        lnkGitHub = New LinkLabel()
        lnkAbout = New LinkLabel()
        lblVersion = New Label()
        pnlHeader.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        grpStatus.SuspendLayout()
        grpLog.SuspendLayout()
        pnlFooter.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = Color.White
        pnlHeader.Controls.Add(lblSubtitle)
        pnlHeader.Controls.Add(lblTitle)
        pnlHeader.Controls.Add(PictureBox1)
        pnlHeader.Controls.Add(lblHeaderNote)
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Location = New Point(0, 0)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(1100, 122)
        pnlHeader.TabIndex = 0
        ' 
        ' lblSubtitle
        ' 
        lblSubtitle.AutoSize = True
        lblSubtitle.Font = New Font("Segoe UI", 12F)
        lblSubtitle.ForeColor = Color.FromArgb(CByte(75), CByte(90), CByte(105))
        lblSubtitle.Location = New Point(217, 70)
        lblSubtitle.Name = "lblSubtitle"
        lblSubtitle.Size = New Size(285, 21)
        lblSubtitle.TabIndex = 6
        lblSubtitle.Text = "Browser-based Windows remote access"
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = True
        lblTitle.Font = New Font("Segoe UI", 24F, FontStyle.Bold)
        lblTitle.ForeColor = Color.FromArgb(CByte(15), CByte(70), CByte(125))
        lblTitle.Location = New Point(199, 25)
        lblTitle.Name = "lblTitle"
        lblTitle.Size = New Size(220, 45)
        lblTitle.TabIndex = 5
        lblTitle.Text = "noVNC Setup"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), Image)
        PictureBox1.BackgroundImageLayout = ImageLayout.None
        PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), Image)
        PictureBox1.Location = New Point(44, 27)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(144, 79)
        PictureBox1.TabIndex = 4
        PictureBox1.TabStop = False
        ' 
        ' lblHeaderNote
        ' 
        lblHeaderNote.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblHeaderNote.Font = New Font("Segoe UI", 10F)
        lblHeaderNote.ForeColor = Color.FromArgb(CByte(70), CByte(85), CByte(100))
        lblHeaderNote.Location = New Point(820, 25)
        lblHeaderNote.Name = "lblHeaderNote"
        lblHeaderNote.Size = New Size(245, 60)
        lblHeaderNote.TabIndex = 3
        lblHeaderNote.Text = "Access this computer from any device" & vbCrLf & "with a modern web browser."
        lblHeaderNote.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' grpStatus
        ' 
        grpStatus.BackColor = Color.White
        grpStatus.Controls.Add(lblStatusTitle)
        grpStatus.Controls.Add(lblUltraTitle)
        grpStatus.Controls.Add(lblUltraDesc)
        grpStatus.Controls.Add(lblUltraVNC)
        grpStatus.Controls.Add(lblNoVNCTitle)
        grpStatus.Controls.Add(lblNoVNCDesc)
        grpStatus.Controls.Add(lblNoVNC)
        grpStatus.Controls.Add(lblWebsockifyTitle)
        grpStatus.Controls.Add(lblWebsockifyDesc)
        grpStatus.Controls.Add(lblWebsockify)
        grpStatus.Controls.Add(lblFirewallTitle)
        grpStatus.Controls.Add(lblFirewallDesc)
        grpStatus.Controls.Add(lblFirewall)
        grpStatus.Controls.Add(lblGatewayTitle)
        grpStatus.Controls.Add(lblGatewayDesc)
        grpStatus.Controls.Add(lblGateway)
        grpStatus.Controls.Add(btnInstall)
        grpStatus.Controls.Add(btnCheck)
        grpStatus.Controls.Add(btnResetPassword)
        grpStatus.Controls.Add(lblRemoteURL)
        grpStatus.Controls.Add(txtURL)
        grpStatus.Controls.Add(btnOpenURL)
        grpStatus.Location = New Point(22, 140)
        grpStatus.Name = "grpStatus"
        grpStatus.Size = New Size(515, 500)
        grpStatus.TabIndex = 1
        grpStatus.TabStop = False
        ' 
        ' lblStatusTitle
        ' 
        lblStatusTitle.AutoSize = True
        lblStatusTitle.Font = New Font("Segoe UI", 16F, FontStyle.Bold)
        lblStatusTitle.Location = New Point(20, 18)
        lblStatusTitle.Name = "lblStatusTitle"
        lblStatusTitle.Size = New Size(157, 30)
        lblStatusTitle.TabIndex = 0
        lblStatusTitle.Text = "System Status"
        ' 
        ' lblUltraTitle
        ' 
        lblUltraTitle.AutoSize = True
        lblUltraTitle.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblUltraTitle.Location = New Point(28, 70)
        lblUltraTitle.Name = "lblUltraTitle"
        lblUltraTitle.Size = New Size(75, 20)
        lblUltraTitle.TabIndex = 1
        lblUltraTitle.Text = "UltraVNC"
        ' 
        ' lblUltraDesc
        ' 
        lblUltraDesc.AutoSize = True
        lblUltraDesc.ForeColor = Color.DimGray
        lblUltraDesc.Location = New Point(28, 93)
        lblUltraDesc.Name = "lblUltraDesc"
        lblUltraDesc.Size = New Size(127, 15)
        lblUltraDesc.TabIndex = 2
        lblUltraDesc.Text = "Remote desktop server"
        ' 
        ' lblUltraVNC
        ' 
        lblUltraVNC.AutoSize = True
        lblUltraVNC.Font = New Font("Segoe UI", 10.5F, FontStyle.Bold)
        lblUltraVNC.Location = New Point(365, 78)
        lblUltraVNC.Name = "lblUltraVNC"
        lblUltraVNC.Size = New Size(82, 19)
        lblUltraVNC.TabIndex = 3
        lblUltraVNC.Text = "Checking..."
        ' 
        ' lblNoVNCTitle
        ' 
        lblNoVNCTitle.AutoSize = True
        lblNoVNCTitle.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblNoVNCTitle.Location = New Point(28, 125)
        lblNoVNCTitle.Name = "lblNoVNCTitle"
        lblNoVNCTitle.Size = New Size(58, 20)
        lblNoVNCTitle.TabIndex = 4
        lblNoVNCTitle.Text = "noVNC"
        ' 
        ' lblNoVNCDesc
        ' 
        lblNoVNCDesc.AutoSize = True
        lblNoVNCDesc.ForeColor = Color.DimGray
        lblNoVNCDesc.Location = New Point(28, 148)
        lblNoVNCDesc.Name = "lblNoVNCDesc"
        lblNoVNCDesc.Size = New Size(126, 15)
        lblNoVNCDesc.TabIndex = 5
        lblNoVNCDesc.Text = "Web-based VNC client"
        ' 
        ' lblNoVNC
        ' 
        lblNoVNC.AutoSize = True
        lblNoVNC.Font = New Font("Segoe UI", 10.5F, FontStyle.Bold)
        lblNoVNC.Location = New Point(365, 133)
        lblNoVNC.Name = "lblNoVNC"
        lblNoVNC.Size = New Size(82, 19)
        lblNoVNC.TabIndex = 6
        lblNoVNC.Text = "Checking..."
        ' 
        ' lblWebsockifyTitle
        ' 
        lblWebsockifyTitle.AutoSize = True
        lblWebsockifyTitle.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblWebsockifyTitle.Location = New Point(28, 180)
        lblWebsockifyTitle.Name = "lblWebsockifyTitle"
        lblWebsockifyTitle.Size = New Size(87, 20)
        lblWebsockifyTitle.TabIndex = 7
        lblWebsockifyTitle.Text = "websockify"
        ' 
        ' lblWebsockifyDesc
        ' 
        lblWebsockifyDesc.AutoSize = True
        lblWebsockifyDesc.ForeColor = Color.DimGray
        lblWebsockifyDesc.Location = New Point(28, 203)
        lblWebsockifyDesc.Name = "lblWebsockifyDesc"
        lblWebsockifyDesc.Size = New Size(143, 15)
        lblWebsockifyDesc.TabIndex = 8
        lblWebsockifyDesc.Text = "WebSocket-to-VNC proxy"
        ' 
        ' lblWebsockify
        ' 
        lblWebsockify.AutoSize = True
        lblWebsockify.Font = New Font("Segoe UI", 10.5F, FontStyle.Bold)
        lblWebsockify.Location = New Point(365, 188)
        lblWebsockify.Name = "lblWebsockify"
        lblWebsockify.Size = New Size(82, 19)
        lblWebsockify.TabIndex = 9
        lblWebsockify.Text = "Checking..."
        ' 
        ' lblFirewallTitle
        ' 
        lblFirewallTitle.AutoSize = True
        lblFirewallTitle.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblFirewallTitle.Location = New Point(28, 235)
        lblFirewallTitle.Name = "lblFirewallTitle"
        lblFirewallTitle.Size = New Size(132, 20)
        lblFirewallTitle.TabIndex = 10
        lblFirewallTitle.Text = "Windows Firewall"
        ' 
        ' lblFirewallDesc
        ' 
        lblFirewallDesc.AutoSize = True
        lblFirewallDesc.ForeColor = Color.DimGray
        lblFirewallDesc.Location = New Point(28, 258)
        lblFirewallDesc.Name = "lblFirewallDesc"
        lblFirewallDesc.Size = New Size(184, 15)
        lblFirewallDesc.TabIndex = 11
        lblFirewallDesc.Text = "Required inbound rule (TCP 6080)"
        ' 
        ' lblFirewall
        ' 
        lblFirewall.AutoSize = True
        lblFirewall.Font = New Font("Segoe UI", 10.5F, FontStyle.Bold)
        lblFirewall.Location = New Point(365, 243)
        lblFirewall.Name = "lblFirewall"
        lblFirewall.Size = New Size(82, 19)
        lblFirewall.TabIndex = 12
        lblFirewall.Text = "Checking..."
        ' 
        ' lblGatewayTitle
        ' 
        lblGatewayTitle.AutoSize = True
        lblGatewayTitle.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblGatewayTitle.Location = New Point(28, 290)
        lblGatewayTitle.Name = "lblGatewayTitle"
        lblGatewayTitle.Size = New Size(106, 20)
        lblGatewayTitle.TabIndex = 13
        lblGatewayTitle.Text = "Web Gateway"
        ' 
        ' lblGatewayDesc
        ' 
        lblGatewayDesc.AutoSize = True
        lblGatewayDesc.ForeColor = Color.DimGray
        lblGatewayDesc.Location = New Point(28, 313)
        lblGatewayDesc.Name = "lblGatewayDesc"
        lblGatewayDesc.Size = New Size(137, 15)
        lblGatewayDesc.TabIndex = 14
        lblGatewayDesc.Text = "noVNC browser gateway"
        ' 
        ' lblGateway
        ' 
        lblGateway.AutoSize = True
        lblGateway.Font = New Font("Segoe UI", 10.5F, FontStyle.Bold)
        lblGateway.Location = New Point(365, 298)
        lblGateway.Name = "lblGateway"
        lblGateway.Size = New Size(82, 19)
        lblGateway.TabIndex = 15
        lblGateway.Text = "Checking..."
        ' 
        ' btnInstall
        ' 
        btnInstall.BackColor = Color.FromArgb(CByte(0), CByte(120), CByte(215))
        btnInstall.FlatAppearance.BorderSize = 0
        btnInstall.FlatStyle = FlatStyle.Flat
        btnInstall.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnInstall.ForeColor = Color.White
        btnInstall.Location = New Point(25, 350)
        btnInstall.Name = "btnInstall"
        btnInstall.Size = New Size(220, 40)
        btnInstall.TabIndex = 6
        btnInstall.Text = "Install / Repair"
        btnInstall.UseVisualStyleBackColor = False
        ' 
        ' btnCheck
        ' 
        btnCheck.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnCheck.Location = New Point(260, 350)
        btnCheck.Name = "btnCheck"
        btnCheck.Size = New Size(220, 40)
        btnCheck.TabIndex = 7
        btnCheck.Text = "Run Diagnostic"
        btnCheck.UseVisualStyleBackColor = True
        ' 
        ' btnResetPassword
        ' 
        btnResetPassword.Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        btnResetPassword.Location = New Point(25, 400)
        btnResetPassword.Name = "btnResetPassword"
        btnResetPassword.Size = New Size(220, 36)
        btnResetPassword.TabIndex = 8
        btnResetPassword.Text = "Reset uVNC Password"
        btnResetPassword.UseVisualStyleBackColor = True
        ' 
        ' lblRemoteURL
        ' 
        lblRemoteURL.AutoSize = True
        lblRemoteURL.Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        lblRemoteURL.Location = New Point(25, 451)
        lblRemoteURL.Name = "lblRemoteURL"
        lblRemoteURL.Size = New Size(127, 17)
        lblRemoteURL.TabIndex = 16
        lblRemoteURL.Text = "Remote Access URL"
        ' 
        ' txtURL
        ' 
        txtURL.ForeColor = Color.FromArgb(CByte(0), CByte(90), CByte(190))
        txtURL.Location = New Point(25, 472)
        txtURL.Name = "txtURL"
        txtURL.ReadOnly = True
        txtURL.Size = New Size(350, 23)
        txtURL.TabIndex = 10
        ' 
        ' btnOpenURL
        ' 
        btnOpenURL.Location = New Point(385, 470)
        btnOpenURL.Name = "btnOpenURL"
        btnOpenURL.Size = New Size(95, 27)
        btnOpenURL.TabIndex = 16
        btnOpenURL.Text = "Open"
        btnOpenURL.UseVisualStyleBackColor = True
        ' 
        ' grpLog
        ' 
        grpLog.BackColor = Color.White
        grpLog.Controls.Add(lblActivityTitle)
        grpLog.Controls.Add(txtLog)
        grpLog.Location = New Point(553, 140)
        grpLog.Name = "grpLog"
        grpLog.Size = New Size(525, 500)
        grpLog.TabIndex = 2
        grpLog.TabStop = False
        ' 
        ' lblActivityTitle
        ' 
        lblActivityTitle.AutoSize = True
        lblActivityTitle.Font = New Font("Segoe UI", 16F, FontStyle.Bold)
        lblActivityTitle.Location = New Point(20, 18)
        lblActivityTitle.Name = "lblActivityTitle"
        lblActivityTitle.Size = New Size(137, 30)
        lblActivityTitle.TabIndex = 0
        lblActivityTitle.Text = "Activity Log"
        ' 
        ' txtLog
        ' 
        txtLog.BackColor = Color.White
        txtLog.BorderStyle = BorderStyle.FixedSingle
        txtLog.Font = New Font("Consolas", 9.5F)
        txtLog.ForeColor = Color.FromArgb(CByte(35), CByte(75), CByte(115))
        txtLog.Location = New Point(22, 60)
        txtLog.Multiline = True
        txtLog.Name = "txtLog"
        txtLog.ReadOnly = True
        txtLog.ScrollBars = ScrollBars.Vertical
        txtLog.Size = New Size(480, 415)
        txtLog.TabIndex = 11
        ' 
        ' pnlFooter
        ' 
        pnlFooter.BackColor = Color.White
        pnlFooter.Controls.Add(lblFooterBrand)
        pnlFooter.Controls.Add(lblFooterServices)
        pnlFooter.Controls.Add(lnkWebsite)
        pnlFooter.Controls.Add(lnkGitHub)
        pnlFooter.Controls.Add(lnkAbout)
        pnlFooter.Controls.Add(lblVersion)
        pnlFooter.Dock = DockStyle.Bottom
        pnlFooter.Location = New Point(0, 660)
        pnlFooter.Name = "pnlFooter"
        pnlFooter.Size = New Size(1100, 72)
        pnlFooter.TabIndex = 3
        ' 
        ' lblFooterBrand
        ' 
        lblFooterBrand.AutoSize = True
        lblFooterBrand.Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        lblFooterBrand.ForeColor = Color.FromArgb(CByte(15), CByte(70), CByte(125))
        lblFooterBrand.Location = New Point(28, 14)
        lblFooterBrand.Name = "lblFooterBrand"
        lblFooterBrand.Size = New Size(235, 17)
        lblFooterBrand.TabIndex = 0
        lblFooterBrand.Text = "Freeware by Northwind Labs, LLC"
        ' 
        ' lblFooterServices
        ' 
        lblFooterServices.AutoSize = True
        lblFooterServices.ForeColor = Color.DimGray
        lblFooterServices.Location = New Point(28, 38)
        lblFooterServices.Name = "lblFooterServices"
        lblFooterServices.Size = New Size(304, 15)
        lblFooterServices.TabIndex = 1
        lblFooterServices.Text = "Custom software  •  Integrations  •  Business automation"
        ' 
        ' lnkWebsite
        ' 
        lnkWebsite.AutoSize = True
        lnkWebsite.Location = New Point(650, 27)
        lnkWebsite.Name = "lnkWebsite"
        lnkWebsite.Size = New Size(124, 15)
        lnkWebsite.TabIndex = 0
        lnkWebsite.TabStop = True
        lnkWebsite.Text = "northwindlabs.example"
        ' 
        ' lnkGitHub
        ' 
        lnkGitHub.AutoSize = True
        lnkGitHub.Location = New Point(800, 27)
        lnkGitHub.Name = "lnkGitHub"
        lnkGitHub.Size = New Size(90, 15)
        lnkGitHub.TabIndex = 1
        lnkGitHub.TabStop = True
        lnkGitHub.Text = "View on GitHub"
        ' 
        ' lnkAbout
        ' 
        lnkAbout.AutoSize = True
        lnkAbout.Location = New Point(910, 27)
        lnkAbout.Name = "lnkAbout"
        lnkAbout.Size = New Size(40, 15)
        lnkAbout.TabIndex = 2
        lnkAbout.TabStop = True
        lnkAbout.Text = "About"
        ' 
        ' lblVersion
        ' 
        lblVersion.AutoSize = True
        lblVersion.ForeColor = Color.DimGray
        lblVersion.Location = New Point(1015, 27)
        lblVersion.Name = "lblVersion"
        lblVersion.Size = New Size(37, 15)
        lblVersion.TabIndex = 3
        lblVersion.Text = "v1.2.0"
        ' 
        ' frmMain
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(242), CByte(246), CByte(250))
        ClientSize = New Size(1100, 732)
        Controls.Add(grpLog)
        Controls.Add(grpStatus)
        Controls.Add(pnlFooter)
        Controls.Add(pnlHeader)
        Font = New Font("Segoe UI", 9F)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        Name = "frmMain"
        StartPosition = FormStartPosition.CenterScreen
        Text = "SYTERIA noVNC Server Setup"
        pnlHeader.ResumeLayout(False)
        pnlHeader.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        grpStatus.ResumeLayout(False)
        grpStatus.PerformLayout()
        grpLog.ResumeLayout(False)
        grpLog.PerformLayout()
        pnlFooter.ResumeLayout(False)
        pnlFooter.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblHeaderNote As Label
    Friend WithEvents grpStatus As GroupBox
    Friend WithEvents lblStatusTitle As Label
    Friend WithEvents lblUltraVNC As Label
    Friend WithEvents lblNoVNC As Label
    Friend WithEvents lblWebsockify As Label
    Friend WithEvents lblFirewall As Label
    Friend WithEvents lblGateway As Label
    Friend WithEvents btnInstall As Button
    Friend WithEvents btnCheck As Button
    Friend WithEvents btnResetPassword As Button
    Friend WithEvents txtURL As TextBox
    Friend WithEvents txtLog As TextBox
    Friend WithEvents lblUltraTitle As Label
    Friend WithEvents lblNoVNCTitle As Label
    Friend WithEvents lblWebsockifyTitle As Label
    Friend WithEvents lblFirewallTitle As Label
    Friend WithEvents lblGatewayTitle As Label
    Friend WithEvents btnOpenURL As Button
    Friend WithEvents lblUltraDesc As Label
    Friend WithEvents lblNoVNCDesc As Label
    Friend WithEvents lblWebsockifyDesc As Label
    Friend WithEvents lblFirewallDesc As Label
    Friend WithEvents lblGatewayDesc As Label
    Friend WithEvents lblRemoteURL As Label
    Friend WithEvents grpLog As GroupBox
    Friend WithEvents lblActivityTitle As Label
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents lblFooterBrand As Label
    Friend WithEvents lblFooterServices As Label
    Friend WithEvents lnkWebsite As LinkLabel
    Friend WithEvents lnkGitHub As LinkLabel
    Friend WithEvents lnkAbout As LinkLabel
    Friend WithEvents lblVersion As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents lblTitle As Label
End Class
