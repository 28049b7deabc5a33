Namespace TelriVex.Properties
'''<summary>
'''  Provides strongly-typed resource lookup.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
Friend Class Resources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TelriVex.Properties.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property AboutDialog() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AboutDialog", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property app() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("app", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property delete_trash() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("delete_trash", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_add() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_add", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_add1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_add1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_app() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_app", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_app1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_app1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_delete() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_delete", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_edit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_edit", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property doc_edit1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("doc_edit1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property down() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("down", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property email() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("email", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property email1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("email1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property flip_horiz() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("flip_horiz", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property flip_horiz1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("flip_horiz1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property flip_vertically() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("flip_vertically", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property folder_open() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("folder_open", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property forward() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("forward", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Gamma_lut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Gamma_lut", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property GenICam_Icon_favicon() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GenICam-Icon-favicon", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property GenICam_Icon_favicon16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GenICam-Icon-favicon16x16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property green_triang() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("green_triang", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property help() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property help1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property histogram() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("histogram", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property home() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("home", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property info() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("info", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property info1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("info1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property info2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("info2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Invert_lut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Invert_lut", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property key() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("key", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Knee_lut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Knee_lut", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property left_down() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("left_down", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property left_up() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("left_up", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property left_up1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("left_up1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property linear_lut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("linear_lut", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property linear_lut1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("linear_lut1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property LinearPoints_lut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("LinearPoints_lut", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property max_contrast() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("max_contrast", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property media() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("media", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ok() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ok", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ok2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ok2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ok21() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ok21", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ok22() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ok22", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property options() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("options", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property options1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("options1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property options2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("options2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property pause() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("pause", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property pause1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("pause1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property play() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("play", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property play_stop() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("play_stop", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property play_stop1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("play_stop1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property play1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("play1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property print_preview() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("print_preview", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property print_preview1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("print_preview1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property printer() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("printer", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property printer1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("printer1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property record_button() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("record_button", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property record_button_green() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("record_button_green", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property red_ball() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("red_ball", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property red_triang() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("red_triang", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property rewind() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rewind", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property rgb_space() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rgb_space", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property right_down() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("right_down", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property right_up() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("right_up", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property rotate() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rotate", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property save() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("save", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property save1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("save1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property save2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("save2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property save3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("save3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property saveAll() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("saveAll", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property saveFactory() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("saveFactory", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property scroll() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("scroll", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property scroll1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("scroll1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property search() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("search", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property search1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("search1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property settingsDialog() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("settingsDialog", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property settingsDialog1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("settingsDialog1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property skip_back() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("skip_back", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property skip_forward() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("skip_forward", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property stat() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stat", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property [stop]() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stop", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property stop_record_button() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stop_record_button", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property stop1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stop1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property stop2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stop2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Sunset() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Sunset", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property thunderbolt() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("thunderbolt", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property thunderbolt1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("thunderbolt1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property timer() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("timer", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property timer1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("timer1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property tools_wizard() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("tools_wizard", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property undo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("undo", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property unlock() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("unlock", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property unlock1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("unlock1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property up() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("up", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property warning() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("warning", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property window() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("window", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Winter() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Winter", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property yellow_triang() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("yellow_triang", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property zoom_in() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("zoom_in", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property zoom_out() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("zoom_out", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Class
End Namespace
