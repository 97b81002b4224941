Public Class frmAddSubnet

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' IPLong gives 0, or throws, for what is not a dotted IPv4 address.
        For Each txtAddress As TextBox In New TextBox() {txtSubnet, txtSubnetMask}
            Dim iAddress As Integer = 0
            Try
                iAddress = IPLong(txtAddress.Text)
            Catch
            End Try
            If iAddress = 0 Then
                MessageBox.Show(Me, "Enter a dotted IPv4 address, such as 192.168.1.0.", "Add subnet", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtAddress.Focus()
                Exit Sub
            End If
        Next

        ' The settings dialog that opened this one builds the subnet from these properties.
        Dim frmOwner As frmProxyConfiguration = CType(Me.Owner, frmProxyConfiguration)
        frmOwner.NewSubnet = txtSubnet.Text
        frmOwner.NewSubnetMask = txtSubnetMask.Text
        frmOwner.NewProxyEnabled = chkProxyEnabled.Checked
        frmOwner.NewProxyServer = txtProxyServer.Text
        frmOwner.NewProxyOverride = txtProxyOverride.Text
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
