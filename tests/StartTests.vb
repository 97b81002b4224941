<Assembly: TestCollectionOrderer("PCONFIG.Tests.ExitLast", "Tests")>

Public Class StartTests

    ''' <summary>
    ''' Start returns at once while Main's thread is alive, so every class shares one program.
    ''' </summary>
    Public Sub New()
        Program.Start()
    End Sub

    <Fact>
    Sub StartLoadsTrayIconsAndSettingsDialog()
        Assert.All(mIcon, Sub(icon) Assert.NotNull(icon))
        ' Index 1 is Help and index 3 is Exit, as the other tests use them.
        Assert.Equal({"Settings...", "Help", "-", "Exit"}, mnuItms.Select(Function(m) m.Text))
        Dim frm As frmProxyConfiguration = OpenSettings()
        OnForm(frm, Sub()
                        Assert.NotNull(frm.Icon)
                    End Sub)
        CloseSettings(frm.cmdCancel)
    End Sub

    <Fact>
    Sub AboutShowsAssemblyNameAndVersionAndOkReenablesHelp()
        ' The first item under Help opens the About box. The wait is on lCopyright because its
        ' Load sets that label last.
        OnMain(Sub() mnuItms(1).MenuItems(0).PerformClick())
        WaitFor(Function() mdlPCONFIG.frmAbout IsNot Nothing AndAlso mdlPCONFIG.frmAbout.lCopyright.Text <> "")
        Dim frm As frmAbout = mdlPCONFIG.frmAbout
        ' Help stays disabled while the About box is open, and OK on the About box enables it
        ' again.
        Assert.False(mnuItms(1).Enabled)
        OnForm(frm, Sub()
                        Assert.Equal("PCONFIG", frm.lProduct.Text)
                        Assert.Contains(GetType(mdlPCONFIG).Assembly.GetName().Version.ToString(), frm.lVersion.Text)
                        frm.cmdOK.PerformClick()
                    End Sub)
        WaitFor(Function() mdlPCONFIG.frmAbout Is Nothing)
        Assert.True(mnuItms(1).Enabled)
    End Sub

End Class

' Exit ends Main for good, so the orderer below runs this class last.
Public Class ExitTests

    ''' <summary>
    ''' Exit ends Main's thread, and Start would then start a new one.
    ''' </summary>
    Public Sub New()
        Program.Start()
    End Sub

    <Fact>
    Sub ExitClosesOpenDialogsAndEndsTheProgram()
        ' Both dialogs are open at exit, to show that Exit closes them and clears their fields.
        OnMain(Sub() mnuItms(1).MenuItems(0).PerformClick())
        Dim frm As frmProxyConfiguration = OpenSettings()
        WaitFor(Function() mdlPCONFIG.frmAbout IsNot Nothing AndAlso mdlPCONFIG.frmAbout.IsHandleCreated)
        ' ExitProgram waits up to ten seconds for Main's thread to end.
        Assert.True(ExitProgram())
        WaitFor(Function() mdlPCONFIG.frmAbout Is Nothing AndAlso frmSettings Is Nothing)
    End Sub

End Class

Public Class ExitLast
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of Abstractions.ITestCollection)) As IEnumerable(Of Abstractions.ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        ' Ordering by a Boolean puts False first, so the collection ending in ".ExitTests" runs
        ' last; OrderBy is stable, so the others keep their order.
        Return collections.OrderBy(Function(c) c.DisplayName.EndsWith(".ExitTests"))
    End Function
End Class
