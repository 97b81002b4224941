Imports System.IO
Imports System.Reflection

''' <summary>
''' The one-second proxy timer, ticked by hand. Each test starts with management off and builds on
''' this machine's own /24 subnet, as the program reads the address.
''' </summary>
Public Class ProxySwitchingTests
    Private Const sMask As String = "255.255.255.0"
    Private ReadOnly sSubnet As String
    Private ReadOnly sOtherSubnet As String

    ''' <summary>
    ''' Every test class shares one running program, so the module state is reset here before each
    ''' test.
    ''' </summary>
    Public Sub New()
        Program.Start()
        bEnabled = False
        bForceUpdates = False
        bWriteProxyConfig = False
        nliNetworks = New NetworkListItem() {}
        nliDefNetwork = Network("", "", False, "")
        ' sIP is read only after this tick, so it holds the address the timer found.
        Tick()
        sSubnet = IPStr(IPLong(sIP) And IPLong(sMask))
        sOtherSubnet = IPStr(IPLong(sSubnet) Xor 256)
    End Sub

    ''' <summary>ProxyEnable, ProxyServer and ProxyOverride as the registry holds them.</summary>
    Private Function Proxy() As String
        Dim bProxy As Boolean
        Dim sServer As String = ""
        Dim sOverride As String = ""
        ' ReadProxyInfo fills its ByRef arguments from the Internet Settings key.
        ReadProxyInfo(bProxy, sServer, sOverride)
        Return bProxy & " " & sServer & " " & sOverride
    End Function

    <Fact>
    Sub MatchingSubnetWinsElseDefaultAndNothingWhileOff()
        SaveProxyInfo(False, "manual.example:1", "")
        ' With bEnabled off, a tick leaves a value written by hand as it is.
        Tick()
        Assert.Equal("False manual.example:1 ", Proxy())

        bEnabled = True
        nliDefNetwork = Network("", "", True, "default.example:3128", "*.local")
        ' The non-matching subnet comes first, so the result shows that a subnet is chosen by
        ' match and not by place.
        nliNetworks = {Network(sOtherSubnet, sMask, True, "other.example:1"), Network(sSubnet, sMask, True, "subnet.example", "<local>")}
        Tick()
        ' The subnet's server had no port, and ":80" has been added to it.
        Assert.Equal("True subnet.example:80 <local>", Proxy())
        Assert.Equal(0, Registry.CurrentUser.OpenSubKey(sInternetSettings).GetValue("MigrateProxy"))
        Assert.Equal("Proxy -> subnet.example:80", sProxyStatus)

        ' Only the non-matching subnet is left, so the default settings apply.
        nliNetworks = {nliNetworks(0)}
        bWriteProxyConfig = True
        Tick()
        Assert.Equal("True default.example:3128 *.local", Proxy())

        ' A tick that fails, here with no network list, leaves the timer running.
        nliNetworks = Nothing
        ' A tick that throws still leaves the private timer field, read by reflection, enabled.
        Assert.ThrowsAny(Of Exception)(AddressOf Tick)
        Assert.True(CType(GetType(mdlPCONFIG).GetField("_tmrProxyManagement", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timers.Timer).Enabled)
    End Sub

    <Fact>
    Sub SwitchWaitsWhileIexploreRuns()
        bEnabled = True
        bWriteProxyConfig = True
        Tick()
        Assert.Equal("No proxy server", sProxyStatus)

        Dim sIexplore As String = Path.Combine(Path.GetTempPath(), "iexplore")
        ' A copy of sleep named iexplore gives a running process of that name, and that process
        ' holds back the switch.
        File.Copy("/bin/sleep", sIexplore, True)
        Using prcIexplore As Process = Process.Start(sIexplore, "60")
            nliNetworks = {Network(sSubnet, sMask, True, "proxy.example:8080")}
            Tick()
            ' Two ticks show that the change stays pending while the process runs, and the
            ' registry keeps the proxy off.
            Tick()
            Assert.Equal("Pending status: Proxy -> proxy.example:8080", sProxyStatus)
            Assert.StartsWith("False", Proxy())
            prcIexplore.Kill()
            prcIexplore.WaitForExit()
        End Using
        ' Once the process has ended, the next tick writes the pending proxy.
        Tick()
        Assert.Equal("True proxy.example:8080 ", Proxy())
    End Sub

    <Fact>
    Sub ScriptRunsOncePerAddressChange()
        Dim sLog As String = Path.GetTempFileName()
        Dim sScript As String = sLog & ".sh"
        ' Each run of the script adds one "run" line to the log.
        File.WriteAllText(sScript, "echo run >> " & sLog & vbLf)
        bEnabled = True
        nliNetworks = {Network(sSubnet, sMask, False, "", "", "/bin/sh " & sScript)}
        ' An address other than the last one seen, as after a move to another network.
        GetType(mdlPCONFIG).GetFields(BindingFlags.NonPublic Or BindingFlags.Static).First(Function(f) f.Name.EndsWith("$iLastNetwork")).SetValue(Nothing, 0)
        ' Both ticks see the same address, so only the first of them should start the script.
        Tick()
        Tick()
        WaitFor(Function() File.ReadAllText(sLog) <> "")
        ' The half-second pause gives a second run time to write before the log is checked for
        ' exactly one line.
        Threading.Thread.Sleep(500)
        Assert.Equal({"run"}, File.ReadAllLines(sLog))
    End Sub

    <Fact>
    Sub ManualChangeTurnsManagementOffOrIsRestoredWhenForced()
        bEnabled = True
        bWriteProxyConfig = True
        nliNetworks = {Network(sSubnet, sMask, True, "proxy.example:8080")}
        Tick()
        Dim frm As frmProxyConfiguration = OpenSettings()
        ' Written straight to the registry, as a change made outside the program would be.
        SaveProxyInfo(True, "hand.example:1", "")
        Tick()
        ' The tick turns management off and unticks the open dialog's box, and the value written
        ' by hand stays.
        Assert.False(bEnabled)
        Assert.False(frm.chkEnable.Checked)
        Assert.Equal("No proxy management.", sProxyStatus)
        Assert.Equal("True hand.example:1 ", Proxy())
        CloseSettings(frm.cmdCancel)

        bEnabled = True
        ' With bForceUpdates set, a change made by hand is written over by the managed values.
        bForceUpdates = True
        bWriteProxyConfig = True
        Tick()
        SaveProxyInfo(False, "proxy.example:8080", "")
        Tick()
        Assert.True(bEnabled)
        Assert.Equal("True proxy.example:8080 ", Proxy())
    End Sub

End Class
