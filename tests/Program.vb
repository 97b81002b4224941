Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts PCONFIG as a user does: the Internet Settings stand-in first, then Sub Main on its own
''' thread. The proxy timer is slowed so that only the tests' own calls tick it.
''' </summary>
Module Program
    Private thrMain As Thread
    Private ctlMain As Control
    Public Const sInternetSettings As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings"

    Sub Start()
        If thrMain IsNot Nothing AndAlso thrMain.IsAlive Then Exit Sub
        InternetSettings.Main()
        Dim fiTimer As FieldInfo = GetType(mdlPCONFIG).GetField("_tmrProxyManagement", BindingFlags.NonPublic Or BindingFlags.Static)
        CType(fiTimer.GetValue(Nothing), Timers.Timer).Interval = Integer.MaxValue
        NotifyIcon = Nothing
        thrMain = New Thread(Sub()
                                 ctlMain = New Control
                                 Dim hMain As IntPtr = ctlMain.Handle
                                 Main()
                             End Sub)
        thrMain.IsBackground = True
        thrMain.Start()
        WaitFor(Function() NotifyIcon IsNot Nothing AndAlso nliNetworks IsNot Nothing)
    End Sub

    ''' <summary>Runs a call on Main's thread, as a click in the tray does.</summary>
    Sub OnMain(ByVal action As MethodInvoker)
        ctlMain.Invoke(action)
    End Sub

    Function ExitProgram() As Boolean
        OnMain(Sub() mnuItms(3).PerformClick())
        Return thrMain.Join(10000)
    End Function

    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim dtEnd As Date = Now.AddSeconds(10)
        Do Until condition()
            If Now > dtEnd Then Throw New TimeoutException()
            Thread.Sleep(50)
        Loop
    End Sub

    Sub Tick()
        tmrProxyManagement_Elapsed(Nothing, Nothing)
    End Sub

    Function Network(ByVal sAddress As String, ByVal sMask As String, ByVal bProxy As Boolean, ByVal sServer As String, Optional ByVal sOverride As String = "", Optional ByVal sScript As String = "") As NetworkListItem
        Network = New NetworkListItem
        With Network
            .NetworkAddress = sAddress
            .NetworkMask = sMask
            .ProxyEnabled = bProxy
            .ProxyServer = sServer
            .ProxyOverride = sOverride
            .Script = sScript
        End With
    End Function

    ''' <summary>
    ''' The settings dialog, opened by a left click on the tray icon, on its own thread. The move
    ''' images are the last that its Load sets before it takes calls.
    ''' </summary>
    Function OpenSettings() As frmProxyConfiguration
        OnMain(Sub() NotIconClick(NotifyIcon, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        WaitFor(Function() frmSettings IsNot Nothing AndAlso frmSettings.cmdMoveDown.Image IsNot Nothing)
        Return frmSettings
    End Function

    Sub OnForm(ByVal frm As Form, ByVal action As MethodInvoker)
        frm.Invoke(action)
    End Sub

    Sub CloseSettings(ByVal cmdClose As Button)
        OnForm(frmSettings, AddressOf cmdClose.PerformClick)
        WaitFor(Function() frmSettings Is Nothing)
    End Sub
End Module
