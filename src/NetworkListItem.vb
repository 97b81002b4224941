''' <summary>
''' Holds one network entry: an integer address and mask plus a load order, proxy settings and a
''' script string. Address and mask are stored as integers, returned either raw or as IPStr text,
''' and accept Nothing, an Integer, or any other value, which is passed to IPLong. The other
''' properties simply store and return their values.
''' </summary>
Public Class NetworkListItem

    ''' <summary>
    ''' Both start at zero, which is also what assigning Nothing through the setters restores.
    ''' </summary>
    Private iNetwork As Integer = 0
    Private iNetworkMask As Integer = 0

    Private iLoadOrder As Integer
    Private bProxyEnabled As Boolean
    Private sProxyServer As String
    Private sProxyOverride As String
    Private sScript As String

    ''' <summary>
    ''' Yields the address text followed by the mask text in parentheses, both made by IPStr.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return IPStr(iNetwork) & " (" & IPStr(iNetworkMask) & ")"
    End Function

    Public Property LoadOrder() As Integer
        Get
            Return iLoadOrder
        End Get
        Set(ByVal Value As Integer)
            iLoadOrder = Value
        End Set
    End Property

    Public Property ProxyEnabled() As Boolean
        Get
            Return bProxyEnabled
        End Get
        Set(ByVal Value As Boolean)
            bProxyEnabled = Value
        End Set
    End Property

    Public Property ProxyServer() As String
        Get
            Return sProxyServer
        End Get
        Set(ByVal Value As String)
            sProxyServer = Value
        End Set
    End Property

    Public Property ProxyOverride() As String
        Get
            Return sProxyOverride
        End Get
        Set(ByVal Value As String)
            sProxyOverride = Value
        End Set
    End Property

    Public Property Script() As String
        Get
            Return sScript
        End Get
        Set(ByVal Value As String)
            sScript = Value
        End Set
    End Property

    ''' <summary>
    ''' With True the stored Integer itself comes back; the default False returns its IPStr text.
    ''' </summary>
    Public Property NetworkAddress(Optional ByVal bBinary As Boolean = False) As Object
        Get
            If bBinary Then Return iNetwork
            Return IPStr(iNetwork)
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing Then
                iNetwork = 0
            ElseIf Value.GetType Is GetType(Integer) Then
                iNetwork = Value
            Else
                iNetwork = IPLong(Value)
            End If
        End Set
    End Property

    Public Property NetworkMask(Optional ByVal bBinary As Boolean = False) As Object
        Get
            If bBinary Then Return iNetworkMask
            Return IPStr(iNetworkMask)
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing Then
                iNetworkMask = 0
            ElseIf Value.GetType Is GetType(Integer) Then
                iNetworkMask = Value
            Else
                iNetworkMask = IPLong(Value)
            End If
        End Set
    End Property

End Class
