Namespace TelriVex
Partial Class ErrorStatusForm
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorStatusForm))
        Me.listView1 = New System.Windows.Forms.ListView()
        Me.columnHeaderIndex = New System.Windows.Forms.ColumnHeader()
        Me.columnHeaderTime = New System.Windows.Forms.ColumnHeader()
        Me.columnHeaderLogLevel = New System.Windows.Forms.ColumnHeader()
        Me.columnHeaderCameraName = New System.Windows.Forms.ColumnHeader()
        Me.columnHeaderText = New System.Windows.Forms.ColumnHeader()
        Me.contextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.clearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.openLogfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.acknowledgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.acknowledgeAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'listView1
        '
        Me.listView1.AllowColumnReorder = True
        Me.listView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeaderIndex, Me.columnHeaderTime, Me.columnHeaderLogLevel, Me.columnHeaderCameraName, Me.columnHeaderText})
        Me.listView1.ContextMenuStrip = Me.contextMenuStrip1
        Me.listView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listView1.FullRowSelect = True
        Me.listView1.GridLines = True
        Me.listView1.LargeImageList = Me.imageList1
        Me.listView1.Location = New System.Drawing.Point(0, 0)
        Me.listView1.Name = "listView1"
        Me.listView1.Size = New System.Drawing.Size(688, 350)
        Me.listView1.SmallImageList = Me.imageList1
        Me.listView1.StateImageList = Me.imageList1
        Me.listView1.TabIndex = 1
        Me.listView1.UseCompatibleStateImageBehavior = False
        Me.listView1.View = System.Windows.Forms.View.Details
        '
        'columnHeaderIndex
        '
        Me.columnHeaderIndex.Text = "Index"
        '
        'columnHeaderTime
        '
        Me.columnHeaderTime.Text = "Time"
        Me.columnHeaderTime.Width = 130
        '
        'columnHeaderLogLevel
        '
        Me.columnHeaderLogLevel.Text = "Log Level"
        Me.columnHeaderLogLevel.Width = 71
        '
        'columnHeaderCameraName
        '
        Me.columnHeaderCameraName.Text = "Camera Name"
        Me.columnHeaderCameraName.Width = 92
        '
        'columnHeaderText
        '
        Me.columnHeaderText.Text = "Text"
        Me.columnHeaderText.Width = 457
        '
        'contextMenuStrip1
        '
        Me.contextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.clearToolStripMenuItem, Me.openLogfileToolStripMenuItem, Me.toolStripSeparator1, Me.acknowledgeToolStripMenuItem, Me.acknowledgeAllToolStripMenuItem})
        Me.contextMenuStrip1.Name = "contextMenuStrip1"
        Me.contextMenuStrip1.Size = New System.Drawing.Size(231, 120)
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "green_triang.png")
        Me.imageList1.Images.SetKeyName(1, "warning.png")
        Me.imageList1.Images.SetKeyName(2, "red_triang.png")
        Me.imageList1.Images.SetKeyName(3, "green_triang_ok.png")
        Me.imageList1.Images.SetKeyName(4, "warning_ok.png")
        Me.imageList1.Images.SetKeyName(5, "red_triang_ok.png")
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(227, 6)
        '
        'clearToolStripMenuItem
        '
        Me.clearToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.doc_delete
        Me.clearToolStripMenuItem.Name = "clearToolStripMenuItem"
        Me.clearToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.clearToolStripMenuItem.Text = "Clear log"
        AddHandler Me.clearToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.clearToolStripMenuItem_Click)
        '
        'openLogfileToolStripMenuItem
        '
        Me.openLogfileToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.folder_open
        Me.openLogfileToolStripMenuItem.Name = "openLogfileToolStripMenuItem"
        Me.openLogfileToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.openLogfileToolStripMenuItem.Text = "Open Logfile"
        AddHandler Me.openLogfileToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.openLogfileToolStripMenuItem_Click)
        '
        'acknowledgeToolStripMenuItem
        '
        Me.acknowledgeToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.ok
        Me.acknowledgeToolStripMenuItem.Name = "acknowledgeToolStripMenuItem"
        Me.acknowledgeToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.acknowledgeToolStripMenuItem.Text = "Acknowledge Selected Item(s)"
        AddHandler Me.acknowledgeToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.acknowledgeToolStripMenuItem_Click)
        '
        'acknowledgeAllToolStripMenuItem
        '
        Me.acknowledgeAllToolStripMenuItem.Image = Global.TelriVex.Properties.Resources.ok21
        Me.acknowledgeAllToolStripMenuItem.Name = "acknowledgeAllToolStripMenuItem"
        Me.acknowledgeAllToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.acknowledgeAllToolStripMenuItem.Text = "Acknowledge All Items"
        AddHandler Me.acknowledgeAllToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.acknowledgeAllToolStripMenuItem_Click)
        '
        'ErrorStatusForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(688, 350)
        Me.Controls.Add(Me.listView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ErrorStatusForm"
        Me.Text = "Error Log"
        AddHandler Me.Closing, New System.ComponentModel.CancelEventHandler(AddressOf Me.Form_Closing)
        Me.contextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private listView1 As System.Windows.Forms.ListView
    Private columnHeaderIndex As System.Windows.Forms.ColumnHeader
    Private columnHeaderTime As System.Windows.Forms.ColumnHeader
    Private columnHeaderLogLevel As System.Windows.Forms.ColumnHeader
    Private columnHeaderText As System.Windows.Forms.ColumnHeader
    Private columnHeaderCameraName As System.Windows.Forms.ColumnHeader
    Private contextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private clearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private openLogfileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private imageList1 As System.Windows.Forms.ImageList
    Private acknowledgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private acknowledgeAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
