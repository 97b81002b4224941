<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxyConfiguration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRemoveSubnet As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAddSubnet As System.Windows.Forms.Button
    Friend WithEvents lbProxyEnabledSubnets As System.Windows.Forms.ListBox
    Friend WithEvents radNetworks As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents radDefaultNetwork As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents chkProxyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents lIP As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents lProxyStatus As System.Windows.Forms.Label
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkRunAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtScript As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseScript As System.Windows.Forms.Button
    Friend WithEvents ofdScript As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkForceUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProxyOverride As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProxyConfiguration))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdBrowseScript = New System.Windows.Forms.Button()
        Me.txtScript = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdMoveUp = New System.Windows.Forms.Button()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.lProxyStatus = New System.Windows.Forms.Label()
        Me.txtProxyOverride = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lIP = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkProxyEnabled = New System.Windows.Forms.CheckBox()
        Me.radDefaultNetwork = New System.Windows.Forms.RadioButton()
        Me.radNetworks = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmdRemoveSubnet = New System.Windows.Forms.Button()
        Me.cmdAddSubnet = New System.Windows.Forms.Button()
        Me.lbProxyEnabledSubnets = New System.Windows.Forms.ListBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.chkEnable = New System.Windows.Forms.CheckBox()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.chkRunAtStartup = New System.Windows.Forms.CheckBox()
        Me.ofdScript = New System.Windows.Forms.OpenFileDialog()
        Me.chkForceUpdates = New System.Windows.Forms.CheckBox()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdBrowseScript, Me.txtScript, Me.Label4, Me.cmdMoveUp, Me.cmdMoveDown, Me.lProxyStatus, Me.txtProxyOverride, Me.Label3, Me.lIP, Me.Label2, Me.txtProxyServer, Me.Label1, Me.chkProxyEnabled, Me.radDefaultNetwork, Me.radNetworks, Me.Label9, Me.Label10, Me.cmdRemoveSubnet, Me.cmdAddSubnet, Me.lbProxyEnabledSubnets})
        Me.GroupBox3.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(568, 224)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Manage LAN Proxy settings for networks..."
        '
        'cmdBrowseScript
        '
        Me.cmdBrowseScript.Location = New System.Drawing.Point(224, 144)
        Me.cmdBrowseScript.Name = "cmdBrowseScript"
        Me.cmdBrowseScript.Size = New System.Drawing.Size(64, 20)
        Me.cmdBrowseScript.TabIndex = 35
        Me.cmdBrowseScript.Text = "Browse..."
        '
        'txtScript
        '
        Me.txtScript.AllowDrop = True
        Me.txtScript.Location = New System.Drawing.Point(288, 144)
        Me.txtScript.Multiline = True
        Me.txtScript.Name = "txtScript"
        Me.txtScript.Size = New System.Drawing.Size(272, 72)
        Me.txtScript.TabIndex = 34
        Me.txtScript.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(288, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 16)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Script: (run this when this subnet is active)"
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Location = New System.Drawing.Point(192, 24)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.Size = New System.Drawing.Size(24, 24)
        Me.cmdMoveUp.TabIndex = 32
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Location = New System.Drawing.Point(192, 48)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.Size = New System.Drawing.Size(24, 24)
        Me.cmdMoveDown.TabIndex = 31
        '
        'lProxyStatus
        '
        Me.lProxyStatus.ForeColor = System.Drawing.Color.Blue
        Me.lProxyStatus.Location = New System.Drawing.Point(104, 184)
        Me.lProxyStatus.Name = "lProxyStatus"
        Me.lProxyStatus.Size = New System.Drawing.Size(184, 32)
        Me.lProxyStatus.TabIndex = 30
        Me.lProxyStatus.Text = "-"
        '
        'txtProxyOverride
        '
        Me.txtProxyOverride.Location = New System.Drawing.Point(376, 64)
        Me.txtProxyOverride.Multiline = True
        Me.txtProxyOverride.Name = "txtProxyOverride"
        Me.txtProxyOverride.Size = New System.Drawing.Size(184, 56)
        Me.txtProxyOverride.TabIndex = 17
        Me.txtProxyOverride.Text = ""
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(8, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Proxy status:"
        '
        'lIP
        '
        Me.lIP.ForeColor = System.Drawing.Color.Blue
        Me.lIP.Location = New System.Drawing.Point(104, 168)
        Me.lIP.Name = "lIP"
        Me.lIP.Size = New System.Drawing.Size(176, 16)
        Me.lIP.TabIndex = 28
        Me.lIP.Text = "-"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(8, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Current IP-address:"
        '
        'txtProxyServer
        '
        Me.txtProxyServer.Location = New System.Drawing.Point(376, 40)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.Size = New System.Drawing.Size(184, 20)
        Me.txtProxyServer.TabIndex = 16
        Me.txtProxyServer.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(288, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Proxy enabled:"
        '
        'chkProxyEnabled
        '
        Me.chkProxyEnabled.Location = New System.Drawing.Point(376, 16)
        Me.chkProxyEnabled.Name = "chkProxyEnabled"
        Me.chkProxyEnabled.Size = New System.Drawing.Size(16, 16)
        Me.chkProxyEnabled.TabIndex = 25
        '
        'radDefaultNetwork
        '
        Me.radDefaultNetwork.Location = New System.Drawing.Point(8, 128)
        Me.radDefaultNetwork.Name = "radDefaultNetwork"
        Me.radDefaultNetwork.Size = New System.Drawing.Size(144, 24)
        Me.radDefaultNetwork.TabIndex = 24
        Me.radDefaultNetwork.Text = "Default proxy settings"
        '
        'radNetworks
        '
        Me.radNetworks.Checked = True
        Me.radNetworks.Location = New System.Drawing.Point(8, 24)
        Me.radNetworks.Name = "radNetworks"
        Me.radNetworks.Size = New System.Drawing.Size(16, 24)
        Me.radNetworks.TabIndex = 23
        Me.radNetworks.TabStop = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(288, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 32)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Proxy override:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(288, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 16)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Proxy server:port"
        '
        'cmdRemoveSubnet
        '
        Me.cmdRemoveSubnet.Enabled = False
        Me.cmdRemoveSubnet.Location = New System.Drawing.Point(224, 56)
        Me.cmdRemoveSubnet.Name = "cmdRemoveSubnet"
        Me.cmdRemoveSubnet.Size = New System.Drawing.Size(56, 23)
        Me.cmdRemoveSubnet.TabIndex = 3
        Me.cmdRemoveSubnet.Text = "Remove"
        '
        'cmdAddSubnet
        '
        Me.cmdAddSubnet.Location = New System.Drawing.Point(224, 24)
        Me.cmdAddSubnet.Name = "cmdAddSubnet"
        Me.cmdAddSubnet.Size = New System.Drawing.Size(56, 23)
        Me.cmdAddSubnet.TabIndex = 2
        Me.cmdAddSubnet.Text = "Add..."
        '
        'lbProxyEnabledSubnets
        '
        Me.lbProxyEnabledSubnets.Location = New System.Drawing.Point(24, 24)
        Me.lbProxyEnabledSubnets.Name = "lbProxyEnabledSubnets"
        Me.lbProxyEnabledSubnets.Size = New System.Drawing.Size(168, 95)
        Me.lbProxyEnabledSubnets.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(504, 256)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 23)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(424, 256)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(344, 256)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(72, 23)
        Me.cmdApply.TabIndex = 23
        Me.cmdApply.Text = "Apply"
        '
        'chkEnable
        '
        Me.chkEnable.Location = New System.Drawing.Point(16, 256)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(216, 16)
        Me.chkEnable.TabIndex = 26
        Me.chkEnable.Text = "Enable automatic proxy configuration"
        '
        'tmrStatus
        '
        Me.tmrStatus.Enabled = True
        Me.tmrStatus.Interval = 500
        '
        'chkRunAtStartup
        '
        Me.chkRunAtStartup.Location = New System.Drawing.Point(240, 256)
        Me.chkRunAtStartup.Name = "chkRunAtStartup"
        Me.chkRunAtStartup.Size = New System.Drawing.Size(96, 16)
        Me.chkRunAtStartup.TabIndex = 27
        Me.chkRunAtStartup.Text = "Run at Startup"
        '
        'ofdScript
        '
        Me.ofdScript.Filter = "Program (*.exe)|*.exe|Batchfile (*.cmd)|*.cmd|VBScript (*.vbs)|*.vbs|All files (*" & _
        ".*)|*.*"
        Me.ofdScript.Title = "Select executable or script"
        '
        'chkForceUpdates
        '
        Me.chkForceUpdates.Location = New System.Drawing.Point(16, 272)
        Me.chkForceUpdates.Name = "chkForceUpdates"
        Me.chkForceUpdates.Size = New System.Drawing.Size(224, 16)
        Me.chkForceUpdates.TabIndex = 28
        Me.chkForceUpdates.Text = "Force updates when detecting changes"
        '
        'frmProxyConfiguration
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(584, 288)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkForceUpdates, Me.chkRunAtStartup, Me.GroupBox3, Me.chkEnable, Me.cmdOK, Me.cmdCancel, Me.cmdApply})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmProxyConfiguration"
        Me.Text = "Proxy configuration"
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
