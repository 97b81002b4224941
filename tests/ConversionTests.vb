''' <summary>
''' Checks the dotted-address conversions. IPLong packs the four octets, first octet highest, into a
''' signed Integer, so 128 or more in front gives a negative number; text that is not four dotted
''' numbers gives 0.
''' </summary>
Public Class ConversionTests

    <Fact>
    Sub IPLongAndIPStrConvertDottedAddresses()
        Assert.Equal(&HC0A80100, IPLong("192.168.1.0"))
        Assert.Equal(Integer.MinValue, IPLong("128.0.0.0"))
        Assert.Equal(-256, IPLong("255.255.255.0"))
        Assert.Equal("255.255.255.0", IPStr(-256))
        Assert.Equal("10.0.0.1", IPStr(IPLong("10.0.0.1")))
        Assert.Equal(0, IPLong("localhost"))
        Assert.Equal(0, IPLong("10.0.1"))
    End Sub

    <Fact>
    Sub NetworkListItemKeepsAddressesAsNumbersAndShowsThemAsText()
        Dim nliNetwork As New NetworkListItem
        nliNetwork.NetworkAddress = "192.168.1.0"
        nliNetwork.NetworkMask = -256
        Assert.Equal("192.168.1.0 (255.255.255.0)", nliNetwork.ToString())
        Assert.Equal(IPLong("192.168.1.0"), nliNetwork.NetworkAddress(True))
        Assert.Equal("255.255.255.0", nliNetwork.NetworkMask(False))
        nliNetwork.NetworkAddress = Nothing
        Assert.Equal("0.0.0.0", nliNetwork.NetworkAddress)
    End Sub

End Class
