Namespace PropertyGridEx

    ''' <summary>
    ''' A PropertyGrid whose built-in tool strip and description labels can be reached from code.
    ''' </summary>
    Public Class PropertyGridEx
        Inherits System.Windows.Forms.PropertyGrid

        Private myToolStrip As ToolStrip
        Private myDocCommentTitle As Label
        Private myDocCommentDescription As Label
        Private myDocCommentImage As Image
        Private myAutoSizeProperties As Boolean

        Public Sub New()
            MyBase.New()
            myToolStrip = FindChild(Of ToolStrip)(Me)
            ' Callers hide Items(3) and Items(4), the Properties tab button and the separator after
            ' it in the .NET layout (sort buttons, separator, tab button, separator, property
            ' pages). Mono's strip has no tab button, so it gets the same two items here.
            If myToolStrip IsNot Nothing AndAlso myToolStrip.Items.Count = 4 Then
                myToolStrip.Items.Insert(3, New ToolStripButton("Properties") With {.Checked = True, .DisplayStyle = ToolStripItemDisplayStyle.None})
                myToolStrip.Items.Insert(4, New ToolStripSeparator())
            End If
            myDocCommentTitle = TryCast(PrivateField("help_title_label"), Label)
            If myDocCommentTitle Is Nothing Then myDocCommentTitle = New Label()
            myDocCommentDescription = TryCast(PrivateField("help_description_label"), Label)
            If myDocCommentDescription Is Nothing Then myDocCommentDescription = New Label()
            ' Mono's grid and its value edit box set their own ContextMenu, which would open instead
            ' of the ContextMenuStrip the forms give the grid; .NET's grid has none.
            ContextMenu = Nothing
            Dim edit As Control = FindChild(Of Control)(Me, "PGTextBox")
            If edit IsNot Nothing Then edit.ContextMenu = Nothing
        End Sub

        ''' <summary>The grid's own tool strip (sort buttons and the rest).</summary>
        Public ReadOnly Property ToolStrip() As ToolStrip
            Get
                Return myToolStrip
            End Get
        End Property

        ''' <summary>The bold title line of the description area under the grid.</summary>
        Public ReadOnly Property DocCommentTitle() As Label
            Get
                Return myDocCommentTitle
            End Get
        End Property

        ''' <summary>The text of the description area under the grid.</summary>
        Public ReadOnly Property DocCommentDescription() As Label
            Get
                Return myDocCommentDescription
            End Get
        End Property

        Public Property DocCommentImage() As Image
            Get
                Return myDocCommentImage
            End Get
            Set(ByVal value As Image)
                myDocCommentImage = value
            End Set
        End Property

        Public Property AutoSizeProperties() As Boolean
            Get
                Return myAutoSizeProperties
            End Get
            Set(ByVal value As Boolean)
                myAutoSizeProperties = value
            End Set
        End Property

        ''' <summary>Moves the keyboard focus into the list of rows.</summary>
        Public Sub FocusGridView()
            Dim view As Control = FindChild(Of Control)(Me, "PropertyGridView")
            If view IsNot Nothing Then view.Focus()
        End Sub

        Private Function PrivateField(ByVal name As String) As Object
            Dim fi As FieldInfo = GetType(System.Windows.Forms.PropertyGrid).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi Is Nothing Then Return Nothing
            Return fi.GetValue(Me)
        End Function

        ' The first control below parent of type T (and of the given class name, if any).
        Private Shared Function FindChild(Of T As Control)(ByVal parent As Control, Optional ByVal typeName As String = Nothing) As T
            For Each c As Control In parent.Controls
                If TypeOf c Is T AndAlso (typeName Is Nothing OrElse c.GetType().Name = typeName) Then Return DirectCast(c, T)
                Dim found As T = FindChild(Of T)(c, typeName)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

End Namespace
