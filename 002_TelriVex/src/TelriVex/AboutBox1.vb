Namespace TelriVex
''' <summary>
''' About window: the program's name, version and copyright, read from the attributes of this
''' assembly.
''' </summary>
Public Partial Class AboutBox1
    Inherits Form

    Public Sub New()
        InitializeComponent()

        ' Every value comes from the assembly that holds AboutBox1. Without an AssemblyProduct
        ' attribute, the product name falls back to the assembly's simple name.
        Dim asm As System.Reflection.Assembly = GetType(AboutBox1).Assembly
        Dim productName As String = asm.GetName().Name
        Dim product As Object() = asm.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)
        If product.Length > 0 Then
            productName = CType(product(0), System.Reflection.AssemblyProductAttribute).Product
        End If
        Dim copyright As String = ""
        Dim copyrightAttributes As Object() = asm.GetCustomAttributes(GetType(System.Reflection.AssemblyCopyrightAttribute), False)
        If copyrightAttributes.Length > 0 Then
            copyright = CType(copyrightAttributes(0), System.Reflection.AssemblyCopyrightAttribute).Copyright
        End If

        Me.Text = "About " & productName
        productNameLabel.Text = productName
        versionLabel.Text = "Version " & asm.GetName().Version.ToString()
        copyrightLabel.Text = copyright
    End Sub

    Private Sub okButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
End Class
End Namespace
