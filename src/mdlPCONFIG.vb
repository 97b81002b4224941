' Runs a tray application that once a second matches the machine's first IP address against the
' configured subnets and writes the matching subnet's proxy settings, or the default entry's, to
' the current user's Internet Settings registry key. Main loads the icons and menu, calls
' LoadConfig and starts the timer. The timer handler picks a state from 0 to 5 and compares it
' with what the registry holds. It then warns, restores or writes, and shows the state through the
' icon index and tooltip. The module fields are state shared between the timer and the Settings
' and About dialogs, each of which runs on its own thread.
Imports System.Net
Imports System.Timers
Imports Microsoft.Win32
Imports ShellComponents

Partial Module mdlPCONFIG
#Region "Variables"
    ''' <summary>
    ''' The timer scans these entries in array order and the first subnet match wins, so order
    ''' decides between overlapping subnets.
    ''' </summary>
    Public nliNetworks() As NetworkListItem
    Public iarrNetworksOrder() As Integer
    ''' <summary>
    ''' Fallback used when no entry in nliNetworks matches; SaveConfig stores it under
    ''' Subnets\Default.
    ''' </summary>
    Public nliDefNetwork As New NetworkListItem
    ''' <summary>
    ''' Six icons, indexed by the timer's proxy state (0 to 5), so a state value is also an icon
    ''' index.
    ''' </summary>
    Public mIcon(5) As Icon
    Public frmSettings As frmProxyConfiguration
    Public frmAbout As frmAbout
    Public mnuItms() As MenuItem
    Public bEnabled As Boolean
    ''' <summary>
    ''' When set, the next tick writes the computed proxy settings and clears the flag; while set,
    ''' that tick also skips the manual-change check.
    ''' </summary>
    Public bWriteProxyConfig As Boolean
    ''' <summary>
    ''' Decides what a detected manual change does: if set, the computed settings are written back;
    ''' if not, proxy management is switched off.
    ''' </summary>
    Public bForceUpdates As Boolean
    Public sIP As String
    Public sProxyStatus As String
    Public sAssDir As String
    Public sGuiPath As String
    Private Const PCONFIGGUIexe = "PCONFIG.exe"
    ''' <summary>
    ''' Created unowned; ShowSettings takes it without waiting, so a second Settings request while
    ''' one dialog is open does nothing.
    ''' </summary>
    Dim mutSettings As New Threading.Mutex(False)
#End Region

#Region "GUI, WindowsEvent Handlers"
    Public WithEvents NotifyIcon As ShellComponents.NotifyIcon

    'IP address change monitoring
    Private WithEvents tmrProxyManagement As New System.Timers.Timer(1000)

    <STAThread()> _
    Sub Main()
        sAssDir = Application.ExecutablePath
        ' Cuts the executable path at its last separator, leaving only the directory.
        sAssDir = Left(sAssDir, sAssDir.LastIndexOf(IO.Path.DirectorySeparatorChar))
        ' Quoted so a directory with spaces still works as a command line; RunSystrayAtStartup
        ' stores and compares this exact string.
        sGuiPath = """" & sAssDir & IO.Path.DirectorySeparatorChar & PCONFIGGUIexe & """"
        bWriteProxyConfig = False
        Threading.Thread.CurrentThread.Name = "Proxy Auto Config"
        ' Must come before the timer starts, because the Elapsed handler sets NotifyIcon.Icon and
        ' Text from mIcon.
        InitializeNotifyIcon()
        LoadConfig()
        tmrProxyManagement.Start()
        ' Runs a message loop with no main form until Application.Exit is called from ExitSelect;
        ' the icon is then disposed so it leaves the tray.
        Application.Run()
        tmrProxyManagement.Stop()
        NotifyIcon.Dispose()
    End Sub

    Private Sub InitializeNotifyIcon()
        For i As Integer = 1 To 6 'Load icons from resources
            ' Resource names count from 1 while the array counts from 0, so proxy1 becomes
            ' mIcon(0), the state-0 icon.
            mIcon(i - 1) = New Icon(GetType(mdlPCONFIG).Assembly.GetManifestResourceStream("PCONFIG.proxy" & i & ".ico"))
        Next

        'NotifyIcon creëren
        NotifyIcon = New ShellComponents.NotifyIcon
        NotifyIcon.Icon = mIcon(0)
        NotifyIcon.Text = "LAN Proxy configuration"
        NotifyIcon.Visible = True

        'ContextMenu creëren
        ReDim mnuItms(3)
        mnuItms(0) = New MenuItem("Settings...", AddressOf hdlSettings)
        mnuItms(0).DefaultItem = True
        mnuItms(1) = New MenuItem("Help")
        mnuItms(1).MenuItems.Add("About", AddressOf hdlAbout)
        mnuItms(1).MenuItems.Add("Internet support page", AddressOf InternetSupport)
        ' A caption of "-" makes this item a separator line.
        mnuItms(2) = New MenuItem("-")
        mnuItms(3) = New MenuItem("Exit", AddressOf ExitSelect)
        Dim contextMenu As New ContextMenu(mnuItms)

        NotifyIcon.ContextMenu = contextMenu
    End Sub

    Sub InternetSupport(ByVal sender As Object, ByVal e As EventArgs)
        System.Diagnostics.Process.Start("http://www.support.example/pconfig")
    End Sub

    Sub NotIconClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NotifyIcon.MouseUp
        If e.Button = MouseButtons.Left Then
            ' A left click opens Settings only while the first menu item is enabled, matching what
            ' the menu itself allows.
            If mnuItms(0).Enabled Then hdlSettings(sender, e)
        End If
    End Sub
#End Region

#Region "Proxy management"
    ''' <summary>
    ''' States: 0 management off, 1 proxy applied, 2 direct connection applied, 3 proxy pending
    ''' while Internet Explorer runs, 4 direct pending while it runs, 5 only the loopback address.
    ''' Static locals carry the last state, server and override between ticks, so work is done only
    ''' on a change.
    ''' </summary>
    Sub tmrProxyManagement_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmrProxyManagement.Elapsed
        Static iLastState As Integer = 0
        Static sLastProxy As String
        Static sLastOverride As String
        Dim bStatus As Boolean
        Dim bProxyEnable As Boolean
        Dim bDefaultState As Boolean
        Dim iNewState As Integer
        Dim sNewProxy As String
        Dim sNewOverride As String
        Dim sProxyServer As String
        Dim sProxyOverride As String
        Dim bChanged As Boolean = True
        Dim sScript As String = ""
        ' Starts at 0, so the first tick whose network value is not 0 counts as a network change
        ' and runs that network's script.
        Static iLastNetwork As Integer = 0

        ' The timer is stopped for the whole tick and restarted at the end, also after an
        ' exception, so a slow tick (name lookup, registry, balloons) cannot overlap the next
        ' Elapsed event and a failed one does not end proxy management.
        tmrProxyManagement.Stop()
        Try
            ' Uses only the first address returned for the host name; IPLong turns it into the
            ' signed integer compared against each subnet.
            sIP = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList(0).ToString
            Dim iCurrentNetwork As Integer = IPLong(sIP)

            bChanged = False
            Select Case bEnabled
                Case False
                    iNewState = 0
                Case True
                    ' A loopback address means no network; state 5 leaves server, override and
                    ' enable at their empty defaults.
                    If sIP = "127.0.0.1" Then
                        iNewState = 5
                    Else
                        'Standaard configuratie ophalen
                        bProxyEnable = nliDefNetwork.ProxyEnabled
                        sProxyServer = nliDefNetwork.ProxyServer
                        sProxyOverride = nliDefNetwork.ProxyOverride
                        sScript = nliDefNetwork.Script

                        For Each nliNetwork As NetworkListItem In nliNetworks
                            With nliNetwork
                                If (.NetworkAddress(True) And .NetworkMask(True)) = (iCurrentNetwork And .NetworkMask(True)) Then
                                    sProxyServer = .ProxyServer
                                    sProxyOverride = .ProxyOverride
                                    bProxyEnable = .ProxyEnabled
                                    sScript = .Script
                                    Exit For
                                End If
                            End With
                        Next

                        'IE_is_running checken
                        If IERunning() > 0 Then
                            bStatus = True
                        Else
                            bStatus = False
                        End If

                        If bProxyEnable And sProxyServer <> "" Then
                            ' A switch coming from direct (2) or already pending (3) while the
                            ' browser runs stays pending. The next tick with no browser process
                            ' gives 1.
                            If bStatus And (iLastState = 2 Or iLastState = 3) Then
                                iNewState = 3
                            Else
                                iNewState = 1
                            End If
                        Else
                            ' Mirror of the proxy case: coming from proxy (1) or pending direct
                            ' (4) while the browser runs gives pending state 4, otherwise 2.
                            If bStatus And (iLastState = 1 Or iLastState = 4) Then
                                iNewState = 4
                            Else
                                iNewState = 2
                            End If
                        End If
                    End If

                    ' Only while enabled: a new network runs its script and sets bChanged, so a
                    ' registry difference found below counts as this program's own change rather
                    ' than a manual one.
                    If iLastNetwork <> iCurrentNetwork Then
                        iLastNetwork = iCurrentNetwork
                        If sScript <> "" Then
                            RunScript(sScript)
                        End If
                        bChanged = True
                    End If
            End Select

            If sProxyServer <> "" Then
                ' A server without a port gets the default port before it is compared and written, so
                ' "proxy" becomes "proxy:80"; no server stays empty.
                If sProxyServer.IndexOf(":") < 0 Then sProxyServer &= ":80"
            End If

            ' The registry's current enable flag, server and override go into bDefaultState,
            ' sNewProxy and sNewOverride. If the key cannot be opened, they keep their defaults of
            ' False and Nothing.
            ReadProxyInfo(bDefaultState, sNewProxy, sNewOverride)
            ' Manual-change detection runs only when the state is unchanged and no write is
            ' pending. Only states 1 and 2 are checked.
            If iNewState = iLastState And Not bWriteProxyConfig Then
                'Als momenteel op automatisch staat, kijken of opslaan van profiel niet manueel gewijzigd is
                Dim sWarning As String = ""
                Select Case iLastState
                    Case 1
                        'Ingesteld op gebruik van proxyserver
                        If Not bDefaultState Then
                            'Proxy is manualy deactivated
                            sWarning = "Proxy was deactivated manualy."
                        Else
                            ' The registry server or override differs from the computed one. After
                            ' a network change this only announces the new server; otherwise it
                            ' counts as a manual edit.
                            If (sNewProxy <> sProxyServer) Or (sNewOverride <> sProxyOverride) Then
                                If bChanged Then
                                    NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Info, "Proxy changed -> " & sProxyServer, "Proxy Management", 15000)
                                Else
                                    sWarning = "Proxysettings were changed manualy."
                                End If
                            End If
                        End If
                    Case 2
                        'Ingesteld op rechtstreekse internetverbinding zonder proxy (geen default proxy enable)
                        If bDefaultState Then
                            ' The registry has the proxy on while state 2 wants none, and no
                            ' network change explains it.
                            If Not bChanged Then
                                'Proxy manueel geactiveerd
                                sWarning = "Proxy was activated manualy."
                            End If
                        End If
                End Select
                If sWarning <> "" Then
                    If bForceUpdates Then
                        ' Restore path: setting bWriteProxyConfig makes the block below write the
                        ' computed settings in this same tick.
                        NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Info, sWarning, "Changed proxy settings restored!", 15000)
                        NotifyIcon.Icon = mIcon(iLastState)
                        NotifyIcon.Text = sProxyStatus
                        bWriteProxyConfig = True
                        sWarning = ""
                    Else
                        ' Disable path: states go to 0 and bEnabled is cleared, so later ticks
                        ' stay in state 0 until management is enabled again.
                        iLastState = 0
                        iNewState = 0
                        sProxyStatus = "No proxy management."
                        NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Warning, sWarning, "Proxy Management Disabled", 15000)
                        NotifyIcon.Icon = mIcon(iLastState)
                        NotifyIcon.Text = sProxyStatus
                        bEnabled = False
                        ' The Settings form runs on its own thread and may be closing; any error
                        ' from setting its checkbox is ignored.
                        Try
                            If frmSettings IsNot Nothing Then frmSettings.chkEnable.Checked = bEnabled
                        Catch
                        End Try
                    End If
                End If
            End If

            If bWriteProxyConfig Then
                ' In state 0 bProxyEnable is False and both strings are Nothing, so SaveProxyInfo
                ' turns the proxy off and deletes the server and override values.
                SaveProxyInfo(bProxyEnable, sProxyServer, sProxyOverride)
                bWriteProxyConfig = False
            End If
            ' Acts on a new state or on a new server or override within the same state, such as a
            ' different subnet that also uses a proxy.
            If iNewState <> iLastState Or sProxyServer <> sLastProxy Or sProxyOverride <> sLastOverride Then
                Select Case iNewState
                    Case 0
                        ' State 0 writes nothing and only reports what the registry currently
                        ' holds.
                        sProxyStatus = "Proxy management disabled." & vbCrLf & _
                            IIf(bDefaultState, "Proxy -> " & sNewProxy, "No proxy server")
                    Case 1
                        sProxyStatus = "Proxy -> " & sProxyServer
                        ' The balloon appears only when coming from an enabled state and the
                        ' registry had the proxy off; the settings are written every time.
                        If iLastState <> 0 And Not bDefaultState Then NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Info, "Proxy activated -> " & sProxyServer, "Proxy Management", 15000)
                        SaveProxyInfo(True, sProxyServer, sProxyOverride)
                    Case 2
                        sProxyStatus = "No proxy server"
                        If iLastState <> 0 And bDefaultState Then NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Info, "Proxy deactivated", "Proxy Management", 15000)
                        SaveProxyInfo(False, sProxyServer, sProxyOverride)
                    Case 3
                        ' Pending states write nothing; the balloon shows each time the state is
                        ' entered.
                        sProxyStatus = "Pending status: Proxy -> " & sProxyServer
                        NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Warning, "Close Internet Explorer to activate the new proxy settings.", "Proxy Management", 15000)
                    Case 4
                        sProxyStatus = "Pending status: No proxy server"
                        NotifyIcon.ShowBalloon(ShellComponents.NotifyIcon.EBalloonIcon.Warning, "Close Internet Explorer to deactivate the proxy settings.", "Proxy Management", 15000)
                    Case 5
                        sProxyStatus = "No network connection." & vbCrLf & _
                            IIf(bDefaultState, "Proxy -> " & sNewProxy, "No proxy server")
                End Select
                ' Kept for the next tick's comparisons; the icon index is the state number.
                iLastState = iNewState
                sLastProxy = sProxyServer
                sLastOverride = sProxyOverride
                NotifyIcon.Icon = mIcon(iLastState)
                NotifyIcon.Text = sProxyStatus
            End If
        Finally
            tmrProxyManagement.Start()
        End Try
    End Sub
#End Region

#Region "Config management"
    Sub RunScript(ByVal sScript As String)
        If sScript <> "" Then
            Try
                ' Shell starts the command line and does not wait for it; any failure to start it
                ' is ignored.
                Shell(sScript, AppWinStyle.NormalFocus)
            Catch
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Persists the flags as 1 or 0 and each subnet entry under its own subkey. Default is written
    ''' last because deleting the Subnets tree would remove it too.
    ''' </summary>
    Sub SaveConfig()
        Dim rkHKCU_SW As RegistryKey
        Dim rkHKCU_SW_SUB As RegistryKey
        Dim sSubnet As String
        Dim nliNetwork As NetworkListItem
        rkHKCU_SW = Registry.CurrentUser.CreateSubKey("SOFTWARE\SolsaTo\PCONFIG")
        rkHKCU_SW.SetValue("Enabled", IIf(bEnabled, 1, 0))
        rkHKCU_SW.SetValue("ForceUpdates", IIf(bForceUpdates, 1, 0))

        Try
            ' The tree is rebuilt so removed subnets disappear; DeleteSubKeyTree throws when
            ' Subnets is missing, which is ignored.
            rkHKCU_SW.DeleteSubKeyTree("Subnets")
        Catch
        End Try

        Dim sSubnetList As String
        For Each nliNetwork In nliNetworks
            With nliNetwork
                sSubnet = .NetworkAddress(False)
                If sSubnetList <> "" Then sSubnetList &= ","
                sSubnetList &= sSubnet

                ' The key name joins the network address and mask strings with "|", so two entries
                ' with the same address and mask share one key.
                rkHKCU_SW_SUB = rkHKCU_SW.CreateSubKey("Subnets\" & sSubnet & "|" & .NetworkMask(False))
                rkHKCU_SW_SUB.SetValue("ProxyEnabled", IIf(.ProxyEnabled, 1, 0))
                ' Appending "" turns a Nothing field into an empty string, so SetValue always gets
                ' a string.
                rkHKCU_SW_SUB.SetValue("ProxyServer", .ProxyServer & "")
                rkHKCU_SW_SUB.SetValue("ProxyOverride", .ProxyOverride & "")
                rkHKCU_SW_SUB.SetValue("Script", .Script & "")
                rkHKCU_SW_SUB.SetValue("Order", .LoadOrder)
                rkHKCU_SW_SUB.Close()
            End With
        Next

        rkHKCU_SW_SUB = rkHKCU_SW.CreateSubKey("Subnets\Default")
        With nliDefNetwork
            rkHKCU_SW_SUB.SetValue("ProxyEnabled", IIf(.ProxyEnabled, 1, 0))
            rkHKCU_SW_SUB.SetValue("ProxyServer", .ProxyServer & "")
            rkHKCU_SW_SUB.SetValue("ProxyOverride", .ProxyOverride & "")
            rkHKCU_SW_SUB.SetValue("Script", .Script & "")
            rkHKCU_SW_SUB.Close()
        End With
        rkHKCU_SW.Close()
    End Sub


    Function IERunning() As Integer
        ' Counts processes named iexplore; the timer treats any count above zero as a running
        ' browser.
        IERunning = Process.GetProcessesByName("iexplore").Length
    End Function

    Sub hdlSettings(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog runs on a new thread so the menu handler returns at once and the tray keeps
        ' responding.
        Dim thrSettings As New System.Threading.Thread(AddressOf ShowSettings)
        thrSettings.Start()
    End Sub

    Sub ShowSettings()
        ' Waiting 0 ms returns False at once if another thread holds the mutex. It is released on
        ' this same thread after the dialog closes.
        If mutSettings.WaitOne(0, True) Then
            frmSettings = New frmProxyConfiguration
            frmSettings.ShowDialog()
            mnuItms(0).Enabled = True
            ' Cleared so the timer's checkbox update is skipped once the form is gone.
            frmSettings = Nothing
            mutSettings.ReleaseMutex()
        End If
    End Sub

    Sub ShowAbout()
        ' The Help menu stays disabled while About is open, so only one About dialog can exist.
        mnuItms(1).Enabled = False
        frmAbout = New frmAbout
        frmAbout.ShowDialog()
        mnuItms(1).Enabled = True
        frmAbout = Nothing
    End Sub

    Sub hdlAbout(ByVal sender As Object, ByVal e As EventArgs)
        Dim thrAbout As New System.Threading.Thread(AddressOf ShowAbout)
        thrAbout.Start()
    End Sub

    Sub ExitSelect(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Each open dialog, Add... included, ends on its own thread before Application.Exit, else
            ' Mono hangs; DialogResult ends one that another dialog has disabled, where Mono ignores Close.
            For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToArray()
                frmOpen.Invoke(Sub() frmOpen.DialogResult = DialogResult.Cancel)
            Next
        Catch
        End Try
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Fills the ByRef arguments from Internet Settings. It returns True whenever the key opened,
    ''' even if a read failed; if the key could not be opened it returns False and leaves the
    ''' arguments unchanged.
    ''' </summary>
    Function ReadProxyInfo(ByRef bProxyEnable As Boolean, Optional ByRef sProxyServer As String = "", Optional ByRef sProxyOverride As String = "") As Boolean
        Dim rkHKCU As RegistryKey
        Try
            rkHKCU = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", False)
        Catch
        End Try

        If rkHKCU IsNot Nothing Then
            Try
                ' A missing ProxyEnable reads as 0, which converts to False; any nonzero value
                ' gives True.
                bProxyEnable = rkHKCU.GetValue("ProxyEnable", 0)
                sProxyServer = rkHKCU.GetValue("ProxyServer", "")
                sProxyOverride = rkHKCU.GetValue("ProxyOverride", "")
            Catch
            End Try
            rkHKCU.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each value is written in its own Try, so one failure does not stop the rest; a failure only
    ''' makes the result False. It returns False outright if the key cannot be opened for writing.
    ''' </summary>
    Function SaveProxyInfo(ByVal bProxyEnable As Boolean, Optional ByVal sProxyServer As String = Nothing, Optional ByVal sProxyOverride As String = Nothing) As Boolean
        Dim rkHKCU_SW_MS As RegistryKey
        Dim bResult As Boolean = True
        Try
            rkHKCU_SW_MS = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", True)
        Catch
        End Try

        If rkHKCU_SW_MS IsNot Nothing Then
            Try
                rkHKCU_SW_MS.SetValue("ProxyEnable", IIf(bProxyEnable, 1, 0))
                ' MigrateProxy is written as 0 on every save, whatever the arguments.
                rkHKCU_SW_MS.SetValue("MigrateProxy", 0)
            Catch
                bResult = False
            End Try
            Try
                If sProxyServer Is Nothing Then
                    ' Nothing means delete the value; DeleteValue throws when the value is absent,
                    ' which only makes the result False.
                    rkHKCU_SW_MS.DeleteValue("ProxyServer")
                Else
                    rkHKCU_SW_MS.SetValue("ProxyServer", sProxyServer)
                End If
            Catch
                bResult = False
            End Try
            Try
                If sProxyOverride Is Nothing Then
                    rkHKCU_SW_MS.DeleteValue("ProxyOverride")
                Else
                    rkHKCU_SW_MS.SetValue("ProxyOverride", sProxyOverride)
                End If
            Catch
                bResult = False
            End Try
            rkHKCU_SW_MS.Close()

            Return bResult
        End If
        Return False
    End Function
#End Region

#Region "Conversion Subs/Funcs"
    Function IPStr(ByVal IPLong) As String
        ' Right 8 keeps the low 32 bits of a negative value. For example, -1062731520 gives
        ' FFFFFFFFC0A80100, then C0A80100.
        Dim IPHex As String = Right("0000000" & Hex(CLng(IPLong)), 8)
        Dim IPTemp As String = ""
        Dim i As Integer
        For i = 3 To 0 Step -1
            If IPTemp <> "" Then IPTemp &= "."
            IPTemp &= CLng("&H" + Mid(IPHex, 7 - (i * 2), 2))
        Next
        IPStr = IPTemp
    End Function

    Function IPLong(ByVal IPStr As String) As Integer
        Dim iLoc As Integer
        Dim iExt As Integer
        Dim sIPHex As String
        Dim IPTemp As Long
        Dim sStrTemp As String

        sStrTemp = IPStr
        iLoc = InStr(sStrTemp, ".")
        sIPHex = ""
        iExt = 0
        If iLoc > 0 Then iExt = 1

        If iExt = 0 Then
            IPLong = 0
        Else
            Do
                If iLoc = 0 Then
                    sIPHex &= Right("0" & Hex(CLng(sStrTemp)), 2)
                    sStrTemp = ""
                Else
                    sIPHex &= Right("0" & Hex(CLng(Left(sStrTemp, iLoc - 1))), 2)
                    sStrTemp = Mid(sStrTemp, iLoc + 1)
                End If
                iLoc = InStr(sStrTemp, ".")
                ' iExt counts the dots, so a result comes out only for exactly three dots; other
                ' counts give 0.
                If iLoc > 0 Then iExt += 1
            Loop Until iExt > 4 Or sStrTemp = ""
            IPTemp = CLng("&H" & sIPHex)
            ' Values of 2^31 or more have 2^32 subtracted so the address fits a signed Integer, as
            ' the subnet comparison expects.
            If IPTemp >= Math.Pow(2, 31) Then IPTemp -= (Math.Pow(2, 31) + Math.Pow(2, 31))
            If iExt = 3 Then
                IPLong = CInt(IPTemp)
            Else
                IPLong = 0
            End If
        End If
    End Function

    Function MaskToBits(ByVal IPMask)
        Select Case IPMask
            Case -4
                '/30 bits
                MaskToBits = 30

            Case -8
                '/29 bits
                MaskToBits = 29

            Case -16
                '/28 bits
                MaskToBits = 28

            Case -32
                '/27 bits
                MaskToBits = 27

            Case -64
                '/26 bits
                MaskToBits = 26

            Case -128
                '/25 bits
                MaskToBits = 25

            Case -256
                '/24 bits
                MaskToBits = 24

            Case -512
                '/23 bits
                MaskToBits = 23

            Case -1024
                '/22 bits
                MaskToBits = 22

            Case Else
                MaskToBits = "*"
        End Select
    End Function

    ''' <summary>
    ''' RunSystrayAtStartup reads and writes the ProxyAutoConfig value under the current user's Run
    ''' key, always using the quoted sGuiPath.
    ''' </summary>
    Public Class PConfigParams
        Public Shared Property RunSystrayAtStartup() As Boolean
            Get
                Dim sValue As String
                Dim bResult As Boolean = False
                Dim rkHKCU_SW_MS_CV_Run As RegistryKey

                sValue = ""
                Try
                    rkHKCU_SW_MS_CV_Run = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", False)
                    sValue = rkHKCU_SW_MS_CV_Run.GetValue("ProxyAutoConfig", "")
                    If sValue = sGuiPath Then bResult = True
                    rkHKCU_SW_MS_CV_Run.Close()
                    ' For example, a Run value pointing at an earlier install directory still
                    ' reads as True, and setting True then replaces it with sGuiPath.
                    If sValue <> "" And sValue <> sGuiPath Then
                        'Run path is not current installation path for PCONFIG.exe
                        'Return true, but set to false on next call to set path.
                        bResult = True
                    End If
                Catch
                    ' Any exception, including one raised because the Run key could not be opened,
                    ' makes the getter return False.
                    Return False
                End Try
                Return bResult
            End Get
            Set(ByVal Value As Boolean)
                Dim rkHKCU_SW_MS_CV_Run As RegistryKey

                Try
                    rkHKCU_SW_MS_CV_Run = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                    ' The Run key is created if it is missing, so the write below has a key to
                    ' use.
                    If rkHKCU_SW_MS_CV_Run Is Nothing Then rkHKCU_SW_MS_CV_Run = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
                Catch
                End Try

                If Value Then
                    'Application startpath is instable. Therefore Application.ExecutablePath is used.
                    rkHKCU_SW_MS_CV_Run.SetValue("ProxyAutoConfig", sGuiPath)
                Else
                    ' The False argument makes deleting an absent value a no-op instead of an
                    ' error.
                    rkHKCU_SW_MS_CV_Run.DeleteValue("ProxyAutoConfig", False)
                End If

                rkHKCU_SW_MS_CV_Run.Close()
            End Set
        End Property
    End Class
#End Region

#Region "Array/list conversions"
    ''' <summary>
    ''' Splits on a one-character separator and keeps empty items. For example, "b;a;;c" gives b, a,
    ''' "", c, sorted to "", a, b, c. Empty input returns a zero-length String array.
    ''' </summary>
    Function ListToArr(ByVal sList As String, Optional ByVal sSeparator As String = ";", Optional ByVal bSortArray As Boolean = True) As Array
        Dim iPos As Integer
        Dim i As Integer
        Dim sItem As String
        Dim colTemp As New Collection

        sItem = sList

        If sItem = "" Then
            ListToArr = Array.CreateInstance(GetType(String), 0)
            Exit Function
        End If

        Do
            iPos = InStr(sItem, sSeparator)
            If iPos = 0 Then
                colTemp.Add(sItem)
            Else
                colTemp.Add(Left(sItem, iPos - 1))
                ' Skips exactly one character past the separator, so a trailing separator leaves
                ' an empty final item: "a;" gives "a" and "".
                sItem = Mid(sItem, iPos + 1)
            End If
        Loop Until iPos = 0

        ListToArr = Array.CreateInstance(GetType(String), colTemp.Count)
        i = 0
        For Each sItem In colTemp
            ListToArr.SetValue(sItem, i)
            i += 1
        Next

        If bSortArray Then Array.Sort(ListToArr)
    End Function

    ''' <summary>
    ''' Joins items with the separator, optionally skipping empty ones. Empty leading items add no
    ''' separator, because one is added only once the result is non-empty: {"", "a"} gives "a".
    ''' </summary>
    Function ArrToList(ByRef arrArray As Array, Optional ByVal sSeparator As String = ";", Optional ByVal bRemoveEmpty As Boolean = False) As String
        Dim sItem As String
        ArrToList = ""
        For Each sItem In arrArray
            If bRemoveEmpty = False Or sItem <> "" Then
                If ArrToList <> "" Then ArrToList = ArrToList & sSeparator
                ArrToList = ArrToList & sItem
            End If
        Next
    End Function
#End Region
End Module
