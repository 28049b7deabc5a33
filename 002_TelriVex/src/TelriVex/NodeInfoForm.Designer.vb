Imports System.Windows.Forms
Namespace TelriVex
Partial Class NodeInfoForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private NodeInfoPropertyGridEx As PropertyGridEx.PropertyGridEx

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
	Me.components = New System.ComponentModel.Container
	Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NodeInfoForm))
	Me.NodeInfoPropertyGridEx = New PropertyGridEx.PropertyGridEx
	Me.SuspendLayout()
	'
	'NodeInfoPropertyGridEx
	'
	Me.NodeInfoPropertyGridEx.AutoSizeProperties = True
	Me.NodeInfoPropertyGridEx.DocCommentDescription.AutoEllipsis = True
	Me.NodeInfoPropertyGridEx.DocCommentDescription.Cursor = System.Windows.Forms.Cursors.Default
	Me.NodeInfoPropertyGridEx.DocCommentDescription.Location = New System.Drawing.Point(3, 18)
	Me.NodeInfoPropertyGridEx.DocCommentDescription.Name = ""
	Me.NodeInfoPropertyGridEx.DocCommentDescription.Size = New System.Drawing.Size(286, 37)
	Me.NodeInfoPropertyGridEx.DocCommentDescription.TabIndex = 1
	Me.NodeInfoPropertyGridEx.DocCommentImage = Nothing
	Me.NodeInfoPropertyGridEx.DocCommentTitle.Cursor = System.Windows.Forms.Cursors.Default
	Me.NodeInfoPropertyGridEx.DocCommentTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
	Me.NodeInfoPropertyGridEx.DocCommentTitle.Location = New System.Drawing.Point(3, 3)
	Me.NodeInfoPropertyGridEx.DocCommentTitle.Name = ""
	Me.NodeInfoPropertyGridEx.DocCommentTitle.Size = New System.Drawing.Size(286, 15)
	Me.NodeInfoPropertyGridEx.DocCommentTitle.TabIndex = 0
	Me.NodeInfoPropertyGridEx.DocCommentTitle.UseMnemonic = False
	Me.NodeInfoPropertyGridEx.Dock = System.Windows.Forms.DockStyle.Fill
	Me.NodeInfoPropertyGridEx.Location = New System.Drawing.Point(0, 0)
	Me.NodeInfoPropertyGridEx.Name = "NodeInfoPropertyGridEx"
	Me.NodeInfoPropertyGridEx.PropertySort = System.Windows.Forms.PropertySort.Categorized
	Me.NodeInfoPropertyGridEx.Size = New System.Drawing.Size(292, 266)
	Me.NodeInfoPropertyGridEx.TabIndex = 0
	Me.NodeInfoPropertyGridEx.ToolStrip.AccessibleName = "ToolBar"
	Me.NodeInfoPropertyGridEx.ToolStrip.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
	Me.NodeInfoPropertyGridEx.ToolStrip.AllowMerge = False
	Me.NodeInfoPropertyGridEx.ToolStrip.AutoSize = False
	Me.NodeInfoPropertyGridEx.ToolStrip.CanOverflow = False
	Me.NodeInfoPropertyGridEx.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
	Me.NodeInfoPropertyGridEx.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
	Me.NodeInfoPropertyGridEx.ToolStrip.Location = New System.Drawing.Point(0, 1)
	Me.NodeInfoPropertyGridEx.ToolStrip.Name = ""
	Me.NodeInfoPropertyGridEx.ToolStrip.Padding = New System.Windows.Forms.Padding(2, 0, 1, 0)
	Me.NodeInfoPropertyGridEx.ToolStrip.Size = New System.Drawing.Size(292, 25)
	Me.NodeInfoPropertyGridEx.ToolStrip.TabIndex = 1
	Me.NodeInfoPropertyGridEx.ToolStrip.TabStop = True
	Me.NodeInfoPropertyGridEx.ToolStrip.Text = "PropertyGridToolBar"
	'
	'NodeInfoForm
	'
	Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
	Me.ClientSize = New System.Drawing.Size(292, 266)
	Me.Controls.Add(Me.NodeInfoPropertyGridEx)
	Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
	Me.MaximizeBox = False
	Me.MinimizeBox = False
	Me.Name = "NodeInfoForm"
	Me.Text = "Node Information"
	AddHandler Me.FormClosing, New System.Windows.Forms.FormClosingEventHandler(AddressOf Me.NodeInfoForm_FormClosing)
	Me.ResumeLayout(False)

End Sub
End Class
End Namespace
