''' <summary>
''' Tests the Add... dialog as a user drives it. Each test opens the settings dialog from the tray,
''' clicks Add..., fills the add dialog on that dialog's thread, clicks OK, and then clicks Apply on
''' the settings dialog to copy its list into nliNetworks. The constructor seeds one subnet with
''' LoadOrder 4, so the expected orders 5 and 6 show added subnets numbered on from it.
''' </summary>
Public Class AddSubnetTests

    Public Sub New()
        Program.Start()
        Dim nliFirst As NetworkListItem = Network("10.0.0.0", "255.0.0.0", False, "")
        nliFirst.LoadOrder = 4
        nliNetworks = {nliFirst}
    End Sub

    ''' <summary>Add... on the settings dialog, then OK on the add dialog with the given values.</summary>
    Private Function AddSubnet(ByVal frm As frmProxyConfiguration, ByVal sSubnet As String, ByVal sMask As String, ByVal sServer As String) As frmAddSubnet
        ' Queued with BeginInvoke so the test thread carries on while the click runs; the wait
        ' below tells it when the add dialog is up.
        frm.BeginInvoke(New MethodInvoker(AddressOf frm.cmdAddSubnet.PerformClick))
        ' Invoke needs a window handle, so the test waits for the handle and not just for the
        ' form.
        WaitFor(Function() Application.OpenForms.OfType(Of frmAddSubnet).Any(Function(f) f.IsHandleCreated))
        Dim frmAdd As frmAddSubnet = Application.OpenForms.OfType(Of frmAddSubnet).First()
        OnForm(frmAdd, Sub()
                           frmAdd.txtSubnet.Text = sSubnet
                           frmAdd.txtSubnetMask.Text = sMask
                           frmAdd.chkProxyEnabled.Checked = sServer <> ""
                           frmAdd.txtProxyServer.Text = sServer
                       End Sub)
        ' Queued too: on bad input, cmdOK_Click shows a modal message box, which holds that
        ' thread.
        frmAdd.BeginInvoke(New MethodInvoker(AddressOf frmAdd.cmdOK.PerformClick))
        Return frmAdd
    End Function

    <Fact>
    Sub AddedSubnetsGetTheValuesAndRisingLoadOrderAndEmptyAddressAddsNothing()
        Dim frm As frmProxyConfiguration = OpenSettings()
        Dim frmAdd As frmAddSubnet = AddSubnet(frm, "192.168.1.0", "255.255.255.0", "proxy.example:8080")
        WaitFor(Function() Not frmAdd.Visible)
        frmAdd = AddSubnet(frm, "172.16.0.0", "255.240.0.0", "")
        WaitFor(Function() Not frmAdd.Visible)

        ' Refused with a message; the dialog stays open until Cancel.
        frmAdd = AddSubnet(frm, "", "255.0.0.0", "")
        ' IPLong("") gives 0 or throws, so the empty subnet is refused. The message box is found
        ' among the open forms by its type name.
        WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = "MessageBoxForm"))
        Dim frmMessage As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "MessageBoxForm")
        ' Closing the message lets cmdOK_Click return without setting DialogResult, so the add
        ' dialog stays up.
        OnForm(frmMessage, AddressOf frmMessage.Close)
        Assert.True(frmAdd.Visible)
        OnForm(frmAdd, AddressOf frmAdd.cmdCancel.PerformClick)
        WaitFor(Function() Not frmAdd.Visible)

        OnForm(frm, AddressOf frm.cmdApply.PerformClick)
        CloseSettings(frm.cmdCancel)
        ' Apply copied the list before the settings dialog was cancelled, so the two accepted
        ' subnets stay in nliNetworks.
        Assert.Equal({"10.0.0.0 (255.0.0.0)=4", "192.168.1.0 (255.255.255.0)=5", "172.16.0.0 (255.240.0.0)=6"}, nliNetworks.Select(Function(n) n.ToString() & "=" & n.LoadOrder))
        Assert.True(nliNetworks(1).ProxyEnabled)
        Assert.Equal("proxy.example:8080", nliNetworks(1).ProxyServer)
        Assert.False(nliNetworks(2).ProxyEnabled)
    End Sub

End Class
