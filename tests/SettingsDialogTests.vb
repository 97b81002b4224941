''' <summary>
''' The settings dialog, opened from the tray icon on its own thread; each step runs on that thread.
''' </summary>
Public Class SettingsDialogTests

    ''' <summary>
    ''' Three subnets with orders 1 to 3, each with a server of its own address plus ":80" so they
    ''' can be told apart after moves.
    ''' </summary>
    Public Sub New()
        Program.Start()
        bEnabled = False
        bForceUpdates = False
        nliDefNetwork = Network("", "", False, "")
        nliNetworks = {Subnet("10.1.0.0", 1), Subnet("10.2.0.0", 2), Subnet("10.3.0.0", 3)}
    End Sub

    Private Function Subnet(ByVal sAddress As String, ByVal iLoadOrder As Integer) As NetworkListItem
        Subnet = Network(sAddress, "255.255.0.0", False, sAddress & ":80")
        Subnet.LoadOrder = iLoadOrder
    End Function

    Private Function Listed() As String
        ' Each entry is listed as "address (mask)=LoadOrder".
        Return String.Join(", ", nliNetworks.Select(Function(n) n.ToString() & "=" & n.LoadOrder))
    End Function

    <Fact>
    Sub ApplyCopiesTheListAndTheSelectedOrDefaultFields()
        Dim frm As frmProxyConfiguration = OpenSettings()
        ' All the steps run in one Invoke on the dialog's thread, in the order a user would click.
        OnForm(frm, Sub()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 1
                        frm.chkProxyEnabled.Checked = True
                        frm.txtProxyServer.Text = "proxy.example:8080"
                        frm.txtScript.Text = "run.sh"
                        frm.chkEnable.Checked = True
                        ' The first Apply stores the edited fields into the selected subnet, index
                        ' 1.
                        frm.cmdApply.PerformClick()
                        ' Choosing the default network makes the override and force-update fields
                        ' apply to nliDefNetwork; the second Apply stores them.
                        frm.radDefaultNetwork.Checked = True
                        frm.txtProxyOverride.Text = "<local>"
                        frm.chkForceUpdates.Checked = True
                        frm.cmdApply.PerformClick()
                    End Sub)
        CloseSettings(frm.cmdCancel)
        ' Apply leaves the list, and its order, unchanged when nothing was moved.
        Assert.Equal("10.1.0.0 (255.255.0.0)=1, 10.2.0.0 (255.255.0.0)=2, 10.3.0.0 (255.255.0.0)=3", Listed())
        Assert.Equal({1, 2, 3}, iarrNetworksOrder)
        Assert.True(nliNetworks(1).ProxyEnabled)
        Assert.Equal("proxy.example:8080", nliNetworks(1).ProxyServer)
        Assert.Equal("run.sh", nliNetworks(1).Script)
        Assert.Equal("<local>", nliDefNetwork.ProxyOverride)
        Assert.True(bEnabled)
        Assert.True(bForceUpdates)
    End Sub

    <Fact>
    Sub MoveUpAndDownSwapPlacesAndLoadOrderAndRemoveTakesOut()
        Dim frm As frmProxyConfiguration = OpenSettings()
        OnForm(frm, Sub()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 2
                        ' Trace: 10.1,10.2,10.3; moving index 2 up gives 10.1,10.3,10.2; moving
                        ' index 0 down gives 10.3,10.1,10.2; removing index 2 leaves 10.3,10.1.
                        frm.cmdMoveUp.PerformClick()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 0
                        frm.cmdMoveDown.PerformClick()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 2
                        frm.cmdRemoveSubnet.PerformClick()
                        ' The default settings lock the list: remove and move do nothing.
                        frm.lbProxyEnabledSubnets.SelectedIndex = 0
                        frm.radDefaultNetwork.Checked = True
                        frm.cmdRemoveSubnet.PerformClick()
                        frm.cmdMoveDown.PerformClick()
                        ' The test switches back to the subnet list before Apply, so the edits
                        ' made under the default settings add nothing.
                        frm.radNetworks.Checked = True
                        frm.cmdApply.PerformClick()
                    End Sub)
        CloseSettings(frm.cmdCancel)
        ' After the moves and the removal, LoadOrder is numbered 1 and 2 in list order.
        Assert.Equal("10.3.0.0 (255.255.0.0)=1, 10.1.0.0 (255.255.0.0)=2", Listed())
    End Sub

    <Fact>
    Sub BrowseCancelledKeepsTheScript()
        Dim frm As frmProxyConfiguration = OpenSettings()
        OnForm(frm, Sub()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 0
                        frm.txtScript.Text = """/bin/echo"" hello"
                    End Sub)
        ' Browse opens a modal file dialog, and Invoke would wait until it closed, so the click
        ' runs on a thread of its own.
        Dim thrBrowse As New Threading.Thread(Sub() OnForm(frm, AddressOf frm.cmdBrowseScript.PerformClick))
        thrBrowse.Start()
        Dim frmBrowse As Form = Nothing
        WaitFor(Function()
                    ' The file dialog is found by the title that ofdScript sets.
                    frmBrowse = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = frm.ofdScript.Title)
                    Return frmBrowse IsNot Nothing
                End Function)
        OnForm(frmBrowse, Sub() frmBrowse.DialogResult = DialogResult.Cancel)
        ' The join proves that the click returned after Cancel.
        Assert.True(thrBrowse.Join(10000))
        ' A cancelled browse keeps the script text, quotes included.
        Assert.Equal("""/bin/echo"" hello", frm.txtScript.Text)
        CloseSettings(frm.cmdCancel)
    End Sub

    <Fact>
    Sub CancelKeepsNothing()
        Dim frm As frmProxyConfiguration = OpenSettings()
        OnForm(frm, Sub()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 0
                        frm.txtProxyServer.Text = "changed.example:1"
                        frm.cmdRemoveSubnet.PerformClick()
                        frm.chkEnable.Checked = True
                    End Sub)
        ' Cancel drops the edited server, the removal and the enable box.
        CloseSettings(frm.cmdCancel)
        Assert.Equal(3, nliNetworks.Length)
        Assert.Equal("10.1.0.0:80", nliNetworks(0).ProxyServer)
        Assert.False(bEnabled)
    End Sub

    <Fact>
    Sub OkSavesWhatLoadConfigReadsBack()
        ' Two subnets whose orders match their places, and a default entry that has every field
        ' set.
        nliNetworks = {Subnet("192.168.5.0", 1), Subnet("10.0.0.0", 2)}
        nliDefNetwork = Network("", "", True, "default.example:3128", "<local>", "default.sh")
        Dim frm As frmProxyConfiguration = OpenSettings()
        OnForm(frm, Sub()
                        frm.lbProxyEnabledSubnets.SelectedIndex = 1
                        frm.chkProxyEnabled.Checked = True
                        frm.txtProxyOverride.Text = "*.example"
                        frm.txtScript.Text = "subnet.sh"
                        frm.chkEnable.Checked = True
                    End Sub)
        ' OK writes the settings to the registry.
        CloseSettings(frm.cmdOK)

        ' The in-memory settings are cleared, so only LoadConfig can bring the values back.
        nliNetworks = Nothing
        nliDefNetwork = New NetworkListItem
        bEnabled = False
        LoadConfig()
        Assert.Equal("192.168.5.0 (255.255.0.0)=1, 10.0.0.0 (255.255.0.0)=2", Listed())
        ' The loaded order comes from each subnet's saved "Order" value, sorted.
        Assert.Equal({1, 2}, iarrNetworksOrder)
        With nliNetworks(1)
            Assert.Equal("True 10.0.0.0:80 *.example subnet.sh", .ProxyEnabled & " " & .ProxyServer & " " & .ProxyOverride & " " & .Script)
        End With
        With nliDefNetwork
            Assert.Equal("True default.example:3128 <local> default.sh", .ProxyEnabled & " " & .ProxyServer & " " & .ProxyOverride & " " & .Script)
        End With
        Assert.True(bEnabled)
        ' Force updates was never ticked, so it reads back as off.
        Assert.False(bForceUpdates)

        ' Without saved settings the program starts disabled, with no subnets.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SolsaTo\PCONFIG")
        LoadConfig()
        Assert.False(bEnabled)
        Assert.Empty(nliNetworks)
    End Sub

    <Fact>
    Sub RunAtStartupWritesAndRemovesTheRunValue()
        Dim frm As frmProxyConfiguration = OpenSettings()
        ' Ticking the box writes the Run value at once, with no Apply, and unticking it deletes
        ' the value.
        OnForm(frm, Sub() frm.chkRunAtStartup.Checked = True)
        Dim rkRun As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        Assert.Equal(sGuiPath, rkRun.GetValue("ProxyAutoConfig"))
        OnForm(frm, Sub() frm.chkRunAtStartup.Checked = False)
        Assert.Null(rkRun.GetValue("ProxyAutoConfig"))
        CloseSettings(frm.cmdCancel)
    End Sub

End Class
