Namespace TelriVex
''' <summary>
''' Lists the plug-in assemblies (*.dll) found in the plug-in search path, which is taken relative to
''' the program's folder, and keeps the camera selected in the main window for them.
''' </summary>
Public Partial Class PluginContainerForm
    Inherits Form

    Private myCamera As Elvimex_FactoryDotNET.CCamera

    Public Sub New(ByVal controlToolForm As Form, ByVal searchPath As String)
        InitializeComponent()

        ' An absolute search path stays as it is.
        Dim folder As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(Application.StartupPath, searchPath))
        folderLabel.Text = folder
        If System.IO.Directory.Exists(folder) Then
            For Each file As String In System.IO.Directory.GetFiles(folder, "*.dll")
                ' Files that are not .NET assemblies are no plug-ins and are left out.
                Try
                    Dim name As System.Reflection.AssemblyName = System.Reflection.AssemblyName.GetAssemblyName(file)
                    pluginListView.Items.Add(New ListViewItem(New String() {name.Name, name.Version.ToString(), file}))
                Catch ex As BadImageFormatException
                End Try
            Next
        End If
    End Sub

    ''' <summary>Keeps the camera selected in the main window for the plug-ins.</summary>
    Public Sub SetCamera(ByVal camera As Elvimex_FactoryDotNET.CCamera)
        myCamera = camera
        If myCamera Is Nothing Then
            cameraLabel.Text = "No camera selected"
        Else
            cameraLabel.Text = "Camera: " & myCamera.DisplayName
        End If
    End Sub
End Class
End Namespace
