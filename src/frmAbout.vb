Imports System.Reflection

Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Name, version and copyright come from the attributes that the build file sets.
        Dim asmPCONFIG As [Assembly] = GetType(frmAbout).Assembly
        lProduct.Text = CType(Attribute.GetCustomAttribute(asmPCONFIG, GetType(AssemblyProductAttribute)), AssemblyProductAttribute).Product
        lVersion.Text = "Version " & asmPCONFIG.GetName().Version.ToString()
        lCopyright.Text = CType(Attribute.GetCustomAttribute(asmPCONFIG, GetType(AssemblyCopyrightAttribute)), AssemblyCopyrightAttribute).Copyright
    End Sub

End Class
