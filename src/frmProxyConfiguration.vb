' Edits the proxy settings of a default network and of an ordered list of subnets, working on
' shared state outside the form (nliNetworks, iarrNetworksOrder, nliDefNetwork, bEnabled,
' bForceUpdates) that is read on load and written back by Apply. The list box holds the
' NetworkListItem objects themselves, so edits and LoadOrder swaps change those same objects.
' ShowNetworkProperties keeps the buttons and edit fields in step with the selection and the
' radNetworks choice. Field edits reach an item only through Apply, and selecting another item
' reloads the fields from that item. OK applies, calls SaveConfig and closes.
Option Explicit On 

Public Class frmProxyConfiguration

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' ---------------------------------------------------------------------------------
    ' Begin module declarations
    ' ---------------------------------------------------------------------------------


    Private sNewSubnet As String = ""
    ''' <summary>
    ''' The New* values are read only by cmdAddSubnet_Click, and only after the add dialog returns
    ''' OK.
    ''' </summary>
    Private sNewSubnetMask As String = ""
    Private bNewProxyEnabled As Boolean = False
    Private sNewProxyServer As String = ""
    Private sNewProxyOverride As String = ""
    ''' <summary>
    ''' The move images are loaded in frmSettings_Load from embedded resources; the Dis variants are
    ''' shown whenever the matching move button is disabled.
    ''' </summary>
    Private imgMoveUp As Image
    Private imgMoveUpDis As Image
    Private imgMoveDown As Image
    Private imgMoveDownDis As Image
    ''' <summary>
    ''' Highest LoadOrder seen so far, so each added subnet gets a larger order than any loaded one.
    ''' With loaded orders 1, 4 and 2 it starts at 4 and the next added subnet gets 5; removing
    ''' items never lowers it.
    ''' </summary>
    Private iMaxLoadOrder As Integer

    ' ---------------------------------------------------------------------------------
    ' Begin property get/set's
    ' ---------------------------------------------------------------------------------

    Public Property NewSubnet() As String
        Get
            Return sNewSubnet
        End Get
        Set(ByVal Value As String)
            sNewSubnet = Value
        End Set
    End Property

    Public Property NewSubnetMask() As String
        Get
            Return sNewSubnetMask
        End Get
        Set(ByVal Value As String)
            sNewSubnetMask = Value
        End Set
    End Property

    Public Property NewProxyEnabled() As Boolean
        Get
            Return bNewProxyEnabled
        End Get
        Set(ByVal Value As Boolean)
            bNewProxyEnabled = Value
        End Set
    End Property

    Public Property NewProxyServer() As String
        Get
            Return sNewProxyServer
        End Get
        Set(ByVal Value As String)
            sNewProxyServer = Value
        End Set
    End Property

    Public Property NewProxyOverride() As String
        Get
            Return sNewProxyOverride
        End Get
        Set(ByVal Value As String)
            sNewProxyOverride = Value
        End Set
    End Property


    ' ---------------------------------------------------------------------------------
    ' Begin form events and routines
    ' ---------------------------------------------------------------------------------

    Private Sub lbProxyEnabledSubnets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbProxyEnabledSubnets.SelectedIndexChanged
        ShowNetworkProperties()
    End Sub

    Private Sub radNetworks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNetworks.CheckedChanged
        ShowNetworkProperties()
    End Sub

    ''' <summary>
    ''' Handles three states: subnet mode with a selection, subnet mode with no selection, and
    ''' default-network mode, where the list is locked and the fields show nliDefNetwork.
    ''' </summary>
    Private Sub ShowNetworkProperties()
        If radNetworks.Checked Then
            lbProxyEnabledSubnets.Enabled = True
            If lbProxyEnabledSubnets.SelectedIndex >= 0 Then
                If lbProxyEnabledSubnets.SelectedIndex = 0 Then
                    ' Nothing to move this to the top
                    cmdMoveUp.Image = imgMoveUpDis
                    cmdMoveUp.Enabled = False
                Else
                    cmdMoveUp.Image = imgMoveUp
                    cmdMoveUp.Enabled = True
                End If

                ' With a single item, index 0 is both first and last, so both move buttons end up
                ' disabled.
                If lbProxyEnabledSubnets.SelectedIndex = lbProxyEnabledSubnets.Items.Count - 1 Then
                    ' Nothing to move this to the bottom
                    cmdMoveDown.Image = imgMoveDownDis
                    cmdMoveDown.Enabled = False
                Else
                    cmdMoveDown.Image = imgMoveDown
                    cmdMoveDown.Enabled = True
                End If

                cmdRemoveSubnet.Enabled = True
                ' The cast throws InvalidCastException if the list ever holds anything other than
                ' a NetworkListItem.
                With CType(lbProxyEnabledSubnets.Items(lbProxyEnabledSubnets.SelectedIndex), NetworkListItem)
                    cmdBrowseScript.Enabled = True
                    txtScript.Enabled = True
                    chkProxyEnabled.Enabled = True
                    txtProxyServer.Enabled = True
                    txtProxyOverride.Enabled = True
                    chkProxyEnabled.Checked = .ProxyEnabled
                    txtProxyServer.Text = .ProxyServer
                    txtProxyOverride.Text = .ProxyOverride
                    txtScript.Text = .Script
                End With
            Else
                ' No selection means nothing to edit, so the fields are cleared as well as
                ' disabled.
                cmdMoveUp.Image = imgMoveUpDis
                cmdMoveDown.Image = imgMoveDownDis
                cmdMoveUp.Enabled = False
                cmdMoveDown.Enabled = False
                cmdRemoveSubnet.Enabled = False
                chkProxyEnabled.Enabled = False
                txtProxyServer.Enabled = False
                txtProxyOverride.Enabled = False
                chkProxyEnabled.Checked = False
                txtProxyServer.Text = ""
                txtProxyOverride.Text = ""
                txtScript.Text = ""
                cmdBrowseScript.Enabled = False
                txtScript.Enabled = False
            End If
        Else
            ' Default-network mode disables all list operations, whatever item is selected.
            cmdMoveUp.Image = imgMoveUpDis
            cmdMoveDown.Image = imgMoveDownDis
            cmdMoveUp.Enabled = False
            cmdMoveDown.Enabled = False
            cmdRemoveSubnet.Enabled = False
            lbProxyEnabledSubnets.Enabled = False
            With nliDefNetwork
                chkProxyEnabled.Enabled = True
                txtProxyServer.Enabled = True
                txtProxyOverride.Enabled = True
                chkProxyEnabled.Checked = .ProxyEnabled
                txtScript.Enabled = True
                cmdBrowseScript.Enabled = True
                txtProxyServer.Text = .ProxyServer
                txtProxyOverride.Text = .ProxyOverride
                txtScript.Text = .Script
            End With
        End If
    End Sub

    Private Sub cmdAddSubnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSubnet.Click
        ' The add dialog fills the New* properties; the subnet goes last in the match order.
        Dim frmAdd As New frmAddSubnet
        If frmAdd.ShowDialog(Me) = DialogResult.OK Then
            ' Incremented before the item is built, so the new item takes the new maximum.
            iMaxLoadOrder += 1
            Dim nliNetwork As New NetworkListItem
            With nliNetwork
                .NetworkAddress = NewSubnet
                .NetworkMask = NewSubnetMask
                .ProxyEnabled = NewProxyEnabled
                .ProxyServer = NewProxyServer
                .ProxyOverride = NewProxyOverride
                .LoadOrder = iMaxLoadOrder
            End With
            ' Items.Add returns the new index; selecting it raises SelectedIndexChanged, which
            ' refreshes the buttons and fields for the new item.
            lbProxyEnabledSubnets.SelectedIndex = lbProxyEnabledSubnets.Items.Add(nliNetwork)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' both the OK and the cancel path.
        frmAdd.Dispose()
    End Sub

    Private Sub cmdRemoveSubnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveSubnet.Click
        ' Depends on the button being enabled only while an item is selected; RemoveAt(-1) would
        ' throw. ShowNetworkProperties then refreshes the controls for whatever selection remains.
        lbProxyEnabledSubnets.Items.RemoveAt(lbProxyEnabledSubnets.SelectedIndex)
        ShowNetworkProperties()

    End Sub

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lbProxyEnabledSubnets.Items.Clear() ' Clear items in the listbox
        iMaxLoadOrder = 0
        ' Entries that are Nothing are skipped, so gaps in the shared array do not reach the list;
        ' the array itself must exist for Length to be read.
        For i As Integer = 0 To nliNetworks.Length - 1
            If Not nliNetworks(i) Is Nothing Then
                lbProxyEnabledSubnets.Items.Add(nliNetworks(i))
                If nliNetworks(i).LoadOrder > iMaxLoadOrder Then
                    iMaxLoadOrder = nliNetworks(i).LoadOrder
                End If
            End If
        Next
        chkEnable.Checked = bEnabled
        chkForceUpdates.Checked = bForceUpdates
        ' The resource names must match the embedded file names exactly; a missing one yields a
        ' null stream and Image.FromStream fails.
        imgMoveUp = Image.FromStream(GetType(mdlPCONFIG).Assembly.GetManifestResourceStream("PCONFIG.moveup.gif"))
        imgMoveUpDis = Image.FromStream(GetType(mdlPCONFIG).Assembly.GetManifestResourceStream("PCONFIG.moveupdis.gif"))
        imgMoveDown = Image.FromStream(GetType(mdlPCONFIG).Assembly.GetManifestResourceStream("PCONFIG.movedown.gif"))
        imgMoveDownDis = Image.FromStream(GetType(mdlPCONFIG).Assembly.GetManifestResourceStream("PCONFIG.movedowndis.gif"))
        cmdMoveUp.Image = imgMoveUpDis
        cmdMoveDown.Image = imgMoveDownDis
        cmdMoveUp.Enabled = False
        cmdMoveDown.Enabled = False

        ' Set after the other controls; the CheckedChanged handler writes the value straight back
        ' to PConfigParams.
        chkRunAtStartup.Checked = PConfigParams.RunSystrayAtStartup

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Apply runs first so SaveConfig writes the list order and the edit fields as they stand.
        cmdApply_Click(sender, e)
        SaveConfig()
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Only unapplied field edits are lost here; LoadOrder swaps already changed the shared
        ' objects, and RunSystrayAtStartup was written when its box was clicked.
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        ' Copy the settings in the listbox to the array
        ' Save the load-order too
        Dim iItemCount As Integer = lbProxyEnabledSubnets.Items.Count
        ' With an empty list this is ReDim (-1), which gives zero-length arrays rather than an
        ' error.
        ReDim nliNetworks(iItemCount - 1)
        ReDim iarrNetworksOrder(iItemCount - 1)
        For i As Integer = 0 To iItemCount - 1
            ' The shared array takes the list's current order and the same object references;
            ' iarrNetworksOrder is kept parallel, index by index.
            nliNetworks(i) = CType(lbProxyEnabledSubnets.Items(i), NetworkListItem)
            iarrNetworksOrder(i) = nliNetworks(i).LoadOrder
        Next

        ' Because the array holds the same references, the field values copied into the selected
        ' item below also show up in nliNetworks.
        If radNetworks.Checked Then
            ' Save settings for the selected network
            If lbProxyEnabledSubnets.SelectedIndex >= 0 Then
                cmdRemoveSubnet.Enabled = True
                ' Items holds Objects, so the member access below is late-bound and resolves at run
                ' time.
                With lbProxyEnabledSubnets.Items(lbProxyEnabledSubnets.SelectedIndex)
                    .ProxyEnabled = chkProxyEnabled.Checked
                    .ProxyServer = txtProxyServer.Text
                    .ProxyOverride = txtProxyOverride.Text
                    .Script = txtScript.Text
                End With
            End If
        Else
            ' Save settings for the default network
            With nliDefNetwork
                .ProxyEnabled = chkProxyEnabled.Checked
                .ProxyServer = txtProxyServer.Text
                .ProxyOverride = txtProxyOverride.Text
                .Script = txtScript.Text
            End With
        End If
        If chkEnable.Checked Then
            ' The flag is only ever set here, never cleared, so unchecking Enable leaves any
            ' pending write request in place.
            bWriteProxyConfig = True ' Write the automatic proxy config immediately
        End If
        bEnabled = chkEnable.Checked
        bForceUpdates = chkForceUpdates.Checked

    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Show the current proxy status info and the current IP-address
        lIP.Text = sIP
        lProxyStatus.Text = sProxyStatus
    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        ' Move item in listbox up one step
        Dim iIndex As Integer = lbProxyEnabledSubnets.SelectedIndex
        ' LoadOrder values are swapped and then the item is moved, so list position and LoadOrder
        ' stay in step. If index 1 has order 3 and index 2 has order 5, moving index 2 up gives it
        ' order 3, gives the other item 5, and inserts it at index 1.
        If iIndex > 0 Then
            Dim iTempLoadOrder As Integer

            Dim nli1 As NetworkListItem = CType(lbProxyEnabledSubnets.Items(iIndex), NetworkListItem)
            iTempLoadOrder = nli1.LoadOrder

            Dim nli2 As NetworkListItem = CType(lbProxyEnabledSubnets.Items(iIndex - 1), NetworkListItem)
            nli1.LoadOrder = nli2.LoadOrder
            nli2.LoadOrder = iTempLoadOrder

            lbProxyEnabledSubnets.Items.RemoveAt(iIndex)
            lbProxyEnabledSubnets.Items.Insert(iIndex - 1, nli1)
            lbProxyEnabledSubnets.SelectedIndex = iIndex - 1
        End If
        ShowNetworkProperties()
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        ' Move item in listbox down one step
        Dim iIndex As Integer = lbProxyEnabledSubnets.SelectedIndex
        ' Stops the last item from moving past the end; the swap then mirrors cmdMoveUp_Click.
        If iIndex < lbProxyEnabledSubnets.Items.Count - 1 Then
            Dim iTempLoadOrder As Integer

            Dim nli1 As NetworkListItem = CType(lbProxyEnabledSubnets.Items(iIndex), NetworkListItem)
            iTempLoadOrder = nli1.LoadOrder

            Dim nli2 As NetworkListItem = CType(lbProxyEnabledSubnets.Items(iIndex + 1), NetworkListItem)
            nli1.LoadOrder = nli2.LoadOrder
            nli2.LoadOrder = iTempLoadOrder

            lbProxyEnabledSubnets.Items.RemoveAt(iIndex)
            lbProxyEnabledSubnets.Items.Insert(iIndex + 1, nli1)
            lbProxyEnabledSubnets.SelectedIndex = iIndex + 1
        End If
        ShowNetworkProperties()

    End Sub

    Private Sub chkRunAtStartup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRunAtStartup.CheckedChanged
        ' Takes effect immediately, without Apply or OK.
        PConfigParams.RunSystrayAtStartup = chkRunAtStartup.Checked
    End Sub

    Private Sub cmdBrowseScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseScript.Click
        Dim sScript As String = txtScript.Text
        ' If the script begins with a quote we're supposed to get the parts between
        ' the first and second quote....
        If sScript.StartsWith("""") Then
            ' Searching from position 1 finds the closing quote; i > 1 requires at least one
            ' character between the quotes. For "C:\a.vbs" /x the closing quote is at 9, and
            ' Substring(1, 8) gives C:\a.vbs.
            Dim i As Integer = sScript.IndexOf("""", 1)
            If i > 1 Then
                sScript = sScript.Substring(1, i - 1)
            End If
        End If
        ' A FileName the dialog rejects raises an exception, so the dialog is reopened with no
        ' preset name. Cancel leaves the script as it was.
        Dim drResult As DialogResult
        Try
            ofdScript.FileName = sScript
            drResult = ofdScript.ShowDialog()
        Catch
            ofdScript.FileName = ""
            drResult = ofdScript.ShowDialog()
        End Try
        If drResult <> DialogResult.OK Then Exit Sub
        ' The extension test is case-sensitive; a match is run through wscript, and the path is
        ' quoted either way so spaces survive.
        If ofdScript.FileName.EndsWith(".vbs") Then
            txtScript.Text = "wscript """ & ofdScript.FileName & """"
        Else
            txtScript.Text = """" & ofdScript.FileName & """"
        End If
    End Sub


End Class
