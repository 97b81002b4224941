Imports Microsoft.Win32

Partial Module mdlPCONFIG
    ''' <summary>
    ''' Reads back what SaveConfig writes. Without saved settings, management stays disabled and
    ''' nliNetworks is empty, never Nothing, as the timer and the settings dialog loop over it.
    ''' </summary>
    Sub LoadConfig()
        Dim rkHKCU_SW As RegistryKey
        Dim rkHKCU_SW_SUB As RegistryKey
        Dim nliNetwork As NetworkListItem
        Dim iCount As Integer = 0
        ReDim nliNetworks(-1)
        ReDim iarrNetworksOrder(-1)
        bEnabled = False
        bForceUpdates = False

        rkHKCU_SW = Registry.CurrentUser.OpenSubKey("SOFTWARE\SolsaTo\PCONFIG", False)
        If rkHKCU_SW Is Nothing Then Exit Sub
        bEnabled = rkHKCU_SW.GetValue("Enabled", 0)
        bForceUpdates = rkHKCU_SW.GetValue("ForceUpdates", 0)

        Dim rkSubnets As RegistryKey = rkHKCU_SW.OpenSubKey("Subnets", False)
        If rkSubnets IsNot Nothing Then
            For Each sSubnet As String In rkSubnets.GetSubKeyNames()
                rkHKCU_SW_SUB = rkSubnets.OpenSubKey(sSubnet, False)
                ' Key names compare without regard to case: Mono's registry lower-cases them.
                If String.Compare(sSubnet, "Default", True) = 0 Then
                    nliNetwork = nliDefNetwork
                Else
                    ' Each key is named "base|mask", as SaveConfig writes it.
                    nliNetwork = New NetworkListItem
                    nliNetwork.NetworkAddress = sSubnet.Split("|"c)(0)
                    nliNetwork.NetworkMask = sSubnet.Split("|"c)(1)
                    nliNetwork.LoadOrder = rkHKCU_SW_SUB.GetValue("Order", 0)
                    ReDim Preserve nliNetworks(iCount)
                    ReDim Preserve iarrNetworksOrder(iCount)
                    nliNetworks(iCount) = nliNetwork
                    iarrNetworksOrder(iCount) = nliNetwork.LoadOrder
                    iCount += 1
                End If
                With nliNetwork
                    .ProxyEnabled = rkHKCU_SW_SUB.GetValue("ProxyEnabled", 0)
                    .ProxyServer = rkHKCU_SW_SUB.GetValue("ProxyServer", "")
                    .ProxyOverride = rkHKCU_SW_SUB.GetValue("ProxyOverride", "")
                    .Script = rkHKCU_SW_SUB.GetValue("Script", "")
                End With
                rkHKCU_SW_SUB.Close()
            Next
            rkSubnets.Close()
            ' The order is the match priority: the timer takes the first subnet that fits.
            Array.Sort(iarrNetworksOrder, nliNetworks)
        End If
        rkHKCU_SW.Close()
    End Sub
End Module
