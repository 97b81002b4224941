' Stand-in for Windows itself: Windows always has the per-user Internet Settings key, Mono's
' registry starts without it. This creates the key, with the proxy off, where it is absent.
Imports Microsoft.Win32

Public Module InternetSettings
    Public Sub Main()
        Const sKey As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings"
        If Registry.CurrentUser.OpenSubKey(sKey) Is Nothing Then
            Registry.CurrentUser.CreateSubKey(sKey).SetValue("ProxyEnable", 0)
        End If
    End Sub
End Module
