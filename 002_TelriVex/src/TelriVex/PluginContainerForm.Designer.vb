Namespace TelriVex
Partial Class PluginContainerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.folderLabel = New System.Windows.Forms.Label()
        Me.cameraLabel = New System.Windows.Forms.Label()
        Me.pluginListView = New System.Windows.Forms.ListView()
        Me.nameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.versionColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.fileColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'folderLabel
        '
        Me.folderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.folderLabel.Location = New System.Drawing.Point(0, 0)
        Me.folderLabel.Name = "folderLabel"
        Me.folderLabel.Size = New System.Drawing.Size(484, 20)
        Me.folderLabel.TabIndex = 0
        Me.folderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cameraLabel
        '
        Me.cameraLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cameraLabel.Location = New System.Drawing.Point(0, 241)
        Me.cameraLabel.Name = "cameraLabel"
        Me.cameraLabel.Size = New System.Drawing.Size(484, 20)
        Me.cameraLabel.TabIndex = 2
        Me.cameraLabel.Text = "No camera selected"
        Me.cameraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pluginListView
        '
        Me.pluginListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.nameColumnHeader, Me.versionColumnHeader, Me.fileColumnHeader})
        Me.pluginListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pluginListView.FullRowSelect = True
        Me.pluginListView.Location = New System.Drawing.Point(0, 20)
        Me.pluginListView.Name = "pluginListView"
        Me.pluginListView.Size = New System.Drawing.Size(484, 221)
        Me.pluginListView.TabIndex = 1
        Me.pluginListView.UseCompatibleStateImageBehavior = False
        Me.pluginListView.View = System.Windows.Forms.View.Details
        '
        'nameColumnHeader
        '
        Me.nameColumnHeader.Text = "Plug-in"
        Me.nameColumnHeader.Width = 150
        '
        'versionColumnHeader
        '
        Me.versionColumnHeader.Text = "Version"
        Me.versionColumnHeader.Width = 80
        '
        'fileColumnHeader
        '
        Me.fileColumnHeader.Text = "File"
        Me.fileColumnHeader.Width = 250
        '
        'PluginContainerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 261)
        Me.Controls.Add(Me.pluginListView)
        Me.Controls.Add(Me.cameraLabel)
        Me.Controls.Add(Me.folderLabel)
        Me.Name = "PluginContainerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plug-ins"
        Me.ResumeLayout(False)

    End Sub
    Private folderLabel As System.Windows.Forms.Label
    Private cameraLabel As System.Windows.Forms.Label
    Private pluginListView As System.Windows.Forms.ListView
    Private nameColumnHeader As System.Windows.Forms.ColumnHeader
    Private versionColumnHeader As System.Windows.Forms.ColumnHeader
    Private fileColumnHeader As System.Windows.Forms.ColumnHeader
End Class
End Namespace
