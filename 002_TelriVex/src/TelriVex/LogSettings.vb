' Stores the logging options edited in a property grid and serialized as XML attributes. Each
' setter marks localChanges when the value differs. EnableLogging and UseCustomPropertiesFile also
' flip the ReadOnlyAttribute of the other rows through SetReadOnlyState, so the grid locks or
' unlocks them, and the path rows' file editor shows its button only while unlocked. Clone, the
' copy constructor, Copy, both Equals overloads and the = operator all work over the same eleven
' fields and leave out localChanges, so a new field must be added to each of them.
' LogSettingsConverter gives the collapsed row its caption and lets it expand.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace TelriVex
    <TypeConverter(GetType(LogSettingsConverter))> _
    Public Class LogSettings
        Implements ICloneable

        ''' <summary>
        ''' Values rise in steps of 100 from most to least severe. EMERG and FATAL share 0, so a
        ''' stored level of 0 cannot tell them apart.
        ''' </summary>
        Public Enum LogLevels
            EMERG = 0
            FATAL = 0
            ALERT = 100
            CRIT = 200
            [ERROR] = 300
            WARN = 400
            NOTICE = 500
            INFO = 600
            DEBUG = 700
            NOTSET = 800
        End Enum

        ''' <summary>
        ''' Returns a new instance with all eleven fields copied. localChanges is not copied and
        ''' starts False in the copy.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim retSettings As LogSettings = New LogSettings()
            retSettings.m_bEnableGenApi = Me.m_bEnableGenApi
            retSettings.m_bEnableGenTL = Me.m_bEnableGenTL
            retSettings.m_bEnableClProtocol = Me.m_bEnableClProtocol
            retSettings.m_bEnableUSB = Me.m_bEnableUSB
            retSettings.m_bUseCustomFile = Me.m_bUseCustomFile
            retSettings.m_CustomFilePath = Me.m_CustomFilePath
            retSettings.m_OutputFilePath = Me.m_OutputFilePath
            retSettings.m_bEnableLogging = Me.m_bEnableLogging
            retSettings.m_uLogLevel = Me.m_uLogLevel
            retSettings.m_FormatString = Me.m_FormatString
            retSettings.m_bAppendToFile = Me.m_bAppendToFile

            Return retSettings
        End Function

        ''' <summary>
        ''' Does the same field copy as Clone but for callers that want the type directly. A Nothing
        ''' source throws NullReferenceException on the first field read.
        ''' </summary>
        Public Sub New(ByVal source As LogSettings)
            Me.m_bEnableGenApi = source.m_bEnableGenApi
            Me.m_bEnableGenTL = source.m_bEnableGenTL
            Me.m_bEnableClProtocol = source.m_bEnableClProtocol
            Me.m_bEnableUSB = source.m_bEnableUSB
            Me.m_bUseCustomFile = source.m_bUseCustomFile
            Me.m_CustomFilePath = source.m_CustomFilePath
            Me.m_OutputFilePath = source.m_OutputFilePath
            Me.m_bEnableLogging = source.m_bEnableLogging
            Me.m_uLogLevel = source.m_uLogLevel
            Me.m_FormatString = source.m_FormatString
            Me.m_bAppendToFile = source.m_bAppendToFile
        End Sub

        ''' <summary>
        ''' Compares field by field over the same eleven fields as the = operator. Any object that
        ''' is not a LogSettings compares unequal.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False

            Dim settings As LogSettings = TryCast(obj, LogSettings)
            If settings Is Nothing Then Return False

            Return (Me.m_bEnableGenApi = settings.m_bEnableGenApi) AndAlso (Me.m_bEnableGenTL = settings.m_bEnableGenTL) AndAlso _
                    (Me.m_bEnableClProtocol = settings.m_bEnableClProtocol) AndAlso (Me.m_bEnableUSB = settings.m_bEnableUSB) AndAlso _
                    (Me.m_bUseCustomFile = settings.m_bUseCustomFile) AndAlso (Me.m_CustomFilePath = settings.m_CustomFilePath) AndAlso _
                    (Me.m_OutputFilePath = settings.m_OutputFilePath) AndAlso (Me.m_bEnableLogging = settings.m_bEnableLogging) AndAlso _
                    (Me.m_uLogLevel = settings.m_uLogLevel) AndAlso (Me.m_FormatString = settings.m_FormatString) AndAlso _
                    (Me.m_bAppendToFile = settings.m_bAppendToFile)
        End Function

        ''' <summary>
        ''' Typed overload, chosen when the argument is statically a LogSettings. It gives the same
        ''' result as the Object overload.
        ''' </summary>
        Public Overloads Function Equals(ByVal source As LogSettings) As Boolean
            If source Is Nothing Then Return False

            Return (Me.m_bEnableGenApi = source.m_bEnableGenApi) AndAlso (Me.m_bEnableGenTL = source.m_bEnableGenTL) AndAlso _
                    (Me.m_bEnableClProtocol = source.m_bEnableClProtocol) AndAlso (Me.m_bEnableUSB = source.m_bEnableUSB) AndAlso _
                    (Me.m_bUseCustomFile = source.m_bUseCustomFile) AndAlso (Me.m_CustomFilePath = source.m_CustomFilePath) AndAlso _
                    (Me.m_OutputFilePath = source.m_OutputFilePath) AndAlso (Me.m_bEnableLogging = source.m_bEnableLogging) AndAlso _
                    (Me.m_uLogLevel = source.m_uLogLevel) AndAlso (Me.m_FormatString = source.m_FormatString) AndAlso _
                    (Me.m_bAppendToFile = source.m_bAppendToFile)
        End Function

        ''' <summary>
        ''' Two settings are equal when all eleven fields match, whatever their localChanges.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal a As LogSettings, ByVal b As LogSettings) As Boolean
            ' If both are null, or both are same instance, return true.
            If [Object].ReferenceEquals(a, b) Then
                Return True
            End If

            ' If one is null, but not both, return false.
            If a Is Nothing OrElse b Is Nothing Then
                Return False
            End If

            Return (a.m_bEnableGenApi = b.m_bEnableGenApi) AndAlso (a.m_bEnableGenTL = b.m_bEnableGenTL) AndAlso _
                  (a.m_bEnableClProtocol = b.m_bEnableClProtocol) AndAlso (a.m_bEnableUSB = b.m_bEnableUSB) AndAlso _
                  (a.m_bUseCustomFile = b.m_bUseCustomFile) AndAlso (a.m_CustomFilePath = b.m_CustomFilePath) AndAlso _
                  (a.m_OutputFilePath = b.m_OutputFilePath) AndAlso (a.m_bEnableLogging = b.m_bEnableLogging) AndAlso _
                  (a.m_uLogLevel = b.m_uLogLevel) AndAlso (a.m_FormatString = b.m_FormatString) AndAlso _
                  (a.m_bAppendToFile = b.m_bAppendToFile)
        End Operator

        Public Overloads Shared Operator <>(ByVal a As LogSettings, ByVal b As LogSettings) As Boolean
            Return Not (a = b)
        End Operator

        ''' <summary>
        ''' Equal settings have equal path strings, so this hash agrees with Equals. For example,
        ''' lengths 0 and 12 give 0 Xor 12 = 12.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return m_CustomFilePath.Length Xor m_OutputFilePath.Length
        End Function

        ''' <summary>
        ''' Overwrites this instance in place, where Clone and the copy constructor build a new one,
        ''' so existing references, such as a grid's selected object, see the new values.
        ''' </summary>
        Friend Sub Copy(ByVal source As LogSettings)
            Me.m_bEnableGenApi = source.m_bEnableGenApi
            Me.m_bEnableGenTL = source.m_bEnableGenTL
            Me.m_bEnableClProtocol = source.m_bEnableClProtocol
            Me.m_bEnableUSB = source.m_bEnableUSB
            Me.m_bUseCustomFile = source.m_bUseCustomFile
            Me.m_CustomFilePath = source.m_CustomFilePath
            Me.m_OutputFilePath = source.m_OutputFilePath
            Me.m_bEnableLogging = source.m_bEnableLogging
            Me.m_uLogLevel = source.m_uLogLevel
            Me.m_FormatString = source.m_FormatString
            Me.m_bAppendToFile = source.m_bAppendToFile

            ' consider this optional flag as a visible programer change
            localChanges = True
        End Sub

        ''' <summary>
        ''' Makes the named property read-only when bInputValue equals bExpectedValue and editable
        ''' otherwise. For example, logging off gives (False, False) and so read-only, while logging
        ''' on gives editable. The attribute object comes from the type's descriptor, which
        ''' TypeDescriptor caches per type, so the change applies to that row for every LogSettings
        ''' instance, not only this one.
        ''' </summary>
        Private Sub SetReadOnlyState(ByVal strPropertyName As String, ByVal bInputValue As Boolean, ByVal bExpectedValue As Boolean)
            Dim propertyDescriptor As PropertyDescriptor
            propertyDescriptor = TypeDescriptor.GetProperties(Me.GetType)(strPropertyName)

            Dim readOnlyAttribute As ReadOnlyAttribute
            readOnlyAttribute = CType(propertyDescriptor.Attributes(GetType(System.ComponentModel.ReadOnlyAttribute)), ReadOnlyAttribute)

            Dim isReadOnly As Reflection.FieldInfo
            ' ReadOnlyAttribute.IsReadOnly has no setter, so its private field is written through
            ' reflection: isReadOnly on .NET Framework, the property's backing field on Mono.
            isReadOnly = readOnlyAttribute.GetType.GetField("isReadOnly", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            If isReadOnly Is Nothing Then isReadOnly = readOnlyAttribute.GetType.GetField("<IsReadOnly>k__BackingField", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

            isReadOnly.SetValue(readOnlyAttribute, bInputValue = bExpectedValue)
        End Sub

        ''' <summary>
        ''' Parameterless constructor, used by XmlSerializer and by Clone. The fields take the
        ''' initial values declared below.
        ''' </summary>
        Public Sub New()
        End Sub

        ' Fields
        Private m_bEnableGenApi As Boolean = False
        Private m_bEnableGenTL As Boolean = False
        Private m_bEnableClProtocol As Boolean = False
        Private m_bEnableUSB As Boolean = False
        Private m_bUseCustomFile As Boolean = False
        ''' <summary>
        ''' These initial values match the DefaultValue attributes on the properties below. The grid
        ''' bolds and resets a value by comparing it with DefaultValue, so change both together.
        ''' </summary>
        Private m_CustomFilePath As String = String.Empty
        Private m_OutputFilePath As String = "$(ELVIMEX_SDK_DATA)\Elvimex.log"
        Private m_bEnableLogging As Boolean = False
        Private m_uLogLevel As LogLevels = LogLevels.INFO
        Private m_FormatString As String = "LOG %d %x: %c : %m%n"
        Private m_bAppendToFile As Boolean = False
        ''' <summary>
        ''' Set True by any setter that receives a different value and by Copy. Clone, Equals and
        ''' GetHashCode ignore it.
        ''' </summary>
        Private localChanges As Boolean

        ' Properties       
        <DefaultValue(False), RefreshProperties(RefreshProperties.All), DisplayName("Enable logging"), [ReadOnly](False), Description("Enable logging."), XmlAttribute()> _
        Public Property EnableLogging() As Boolean
            Get
                Return m_bEnableLogging
            End Get
            Set(ByVal value As Boolean)
                ' Only a real change marks localChanges, but setting the same value still
                ' re-applies every lock below.
                If m_bEnableLogging <> value Then
                    localChanges = True
                End If
                m_bEnableLogging = value

                ' Logging off locks every option; logging on unlocks them, and the rows the custom
                ' properties file governs then take the state UseCustomPropertiesFile gives them.
                ' With logging off, CustomPropertiesFilePath is left as it is.
                SetReadOnlyState("OutputLogFilePath", m_bEnableLogging, False)
                SetReadOnlyState("EnableGenApi", m_bEnableLogging, False)
                SetReadOnlyState("EnableGenTL", m_bEnableLogging, False)
                SetReadOnlyState("EnableClProtocol", m_bEnableLogging, False)
                SetReadOnlyState("EnableUSB", m_bEnableLogging, False)
                SetReadOnlyState("UseCustomPropertiesFile", m_bEnableLogging, False)
                SetReadOnlyState("LogLevel", m_bEnableLogging, False)
                SetReadOnlyState("FormatString", m_bEnableLogging, False)
                SetReadOnlyState("AppendToFile", m_bEnableLogging, False)
                ' Must run after the unlocking above, because it re-locks the rows a custom file
                ' governs. Assigning the field's own value leaves localChanges untouched, since
                ' the setter sees no difference.
                UseCustomPropertiesFile = m_bUseCustomFile
            End Set
        End Property

        ''' <summary>
        ''' Starts read-only like the other options until the EnableLogging setter unlocks it.
        ''' RefreshProperties.All makes the grid re-read every row after a change, so new read-only
        ''' states show.
        ''' </summary>
        <Description("Use a custom logging properties file to define logging properties."), DisplayName("Use custom properties file"), [ReadOnly](True), DefaultValue(False), RefreshProperties(RefreshProperties.All), XmlAttribute()> _
        Public Property UseCustomPropertiesFile() As Boolean
            Get
                Return m_bUseCustomFile
            End Get
            Set(ByVal value As Boolean)
                If m_bUseCustomFile <> value Then
                    localChanges = True
                End If
                m_bUseCustomFile = value

                ' With logging off these rows stay locked by EnableLogging, so only the value is
                ' stored. EnableLogging replays this setter when logging is turned on.
                If True = m_bEnableLogging Then
                    ' Expected value True means a custom file locks the options it replaces: True
                    ' gives read-only, False gives editable.
                    SetReadOnlyState("OutputLogFilePath", m_bUseCustomFile, True)
                    SetReadOnlyState("EnableGenApi", m_bUseCustomFile, True)
                    SetReadOnlyState("EnableGenTL", m_bUseCustomFile, True)
                    SetReadOnlyState("EnableClProtocol", m_bUseCustomFile, True)
                    SetReadOnlyState("EnableUSB", m_bUseCustomFile, True)
                    SetReadOnlyState("LogLevel", m_bUseCustomFile, True)
                    SetReadOnlyState("FormatString", m_bUseCustomFile, True)
                    SetReadOnlyState("AppendToFile", m_bUseCustomFile, True)

                    ' Expected value False gives the opposite, so the path row is editable only
                    ' while a custom file is used.
                    SetReadOnlyState("CustomPropertiesFilePath", m_bUseCustomFile, False)
                End If

            End Set
        End Property

        ''' <summary>
        ''' Editable through the file dialog only while unlocked, since UIFilenameEditor returns no
        ''' edit style for read-only properties. There is no SaveFileAttribute here, so the editor
        ''' opens an open-file dialog.
        ''' </summary>
        <Description("Custom logging properties file path."), DisplayName("Custom logging properties file path"), [ReadOnly](True), DefaultValue(""), XmlAttribute(), Editor(GetType(PropertyGridEx.UIFilenameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property CustomPropertiesFilePath() As String
            Get
                Return m_CustomFilePath
            End Get
            Set(ByVal value As String)
                If m_CustomFilePath <> value Then
                    localChanges = True
                End If
                m_CustomFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same file editor and locking as the custom path. The $(...) token in the
        ''' default is stored as written and is not expanded by this class.
        ''' </summary>
        <DefaultValue("$(ELVIMEX_SDK_DATA)\Elvimex.log"), DisplayName("Output log file path"), Description("Output log file path. This MUST be defined if a custom properties file is NOT used."), [ReadOnly](True), XmlAttribute(), Editor(GetType(PropertyGridEx.UIFilenameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property OutputLogFilePath() As String
            Get
                Return m_OutputFilePath
            End Get
            Set(ByVal value As String)
                If m_OutputFilePath <> value Then
                    localChanges = True
                End If
                m_OutputFilePath = value
            End Set
        End Property

        <DefaultValue(False), DisplayName("Enable GenApi logging"), Description("Enable GenApi logging."), [ReadOnly](True), XmlAttribute()> _
        Public Property EnableGenApi() As Boolean
            Get
                Return m_bEnableGenApi
            End Get
            Set(ByVal value As Boolean)
                ' Like every setter here, this marks localChanges only on a real change and then
                ' stores the value without validation.
                If m_bEnableGenApi <> value Then
                    localChanges = True
                End If
                m_bEnableGenApi = value
            End Set
        End Property

        <DefaultValue(False), DisplayName("Enable GenTL logging"), Description("Enable GenTL logging."), [ReadOnly](True), XmlAttribute()> _
        Public Property EnableGenTL() As Boolean
            Get
                Return m_bEnableGenTL
            End Get
            Set(ByVal value As Boolean)
                If m_bEnableGenTL <> value Then
                    localChanges = True
                End If
                m_bEnableGenTL = value
            End Set
        End Property

        <DisplayName("Enable ClProtocol logging"), DefaultValue(False), [ReadOnly](True), Description("Enable ClProtocol logging."), XmlAttribute()> _
        Public Property EnableClProtocol() As Boolean
            Get
                Return m_bEnableClProtocol
            End Get
            Set(ByVal value As Boolean)
                If m_bEnableClProtocol <> value Then
                    localChanges = True
                End If
                m_bEnableClProtocol = value
            End Set
        End Property


        ''' <summary>
        ''' The USB row is locked and unlocked together with the other options by both switches.
        ''' </summary>
        <DisplayName("Enable USB logging"), DefaultValue(False), [ReadOnly](True), Description("Enable USB logging. Currently, only output to a debugging window is supported." & vbLf & "Changes will take effect only after the application has been closed and reopened."), XmlAttribute()> _
        Public Property EnableUSB() As Boolean
            Get
                Return m_bEnableUSB
            End Get
            Set(ByVal value As Boolean)
                If m_bEnableUSB <> value Then
                    localChanges = True
                End If
                m_bEnableUSB = value
            End Set
        End Property


        ''' <summary>
        ''' Stores any LogLevels value without a range check. The grid offers the declared names in
        ''' a drop-down.
        ''' </summary>
        <DefaultValue(LogLevels.INFO), DisplayName("Log Level"), [ReadOnly](True), Description("Log Level."), XmlAttribute()> _
        Public Property LogLevel() As LogLevels
            Get
                Return m_uLogLevel
            End Get
            Set(ByVal value As LogLevels)
                If m_uLogLevel <> value Then
                    localChanges = True
                End If
                m_uLogLevel = value
            End Set
        End Property

        ''' <summary>
        ''' The default matches the field initializer. The % codes are stored as written and are not
        ''' interpreted here.
        ''' </summary>
        <DefaultValue("LOG %d %x: %c : %m%n"), Description("Format string when not using a custom properties file."), DisplayName("Format string"), [ReadOnly](True), XmlAttribute()> _
        Public Property FormatString() As String
            Get
                Return m_FormatString
            End Get
            Set(ByVal value As String)
                If m_FormatString <> value Then
                    localChanges = True
                End If
                m_FormatString = value
            End Set
        End Property

        <DefaultValue(False), DisplayName("Append To Log file"), Description("Append To Log file File if true or overwrite file if false. Default is false."), [ReadOnly](True), XmlAttribute()> _
        Public Property AppendToFile() As Boolean
            Get
                Return m_bAppendToFile
            End Get
            Set(ByVal value As Boolean)
                If m_bAppendToFile <> value Then
                    localChanges = True
                End If
                m_bAppendToFile = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Shows LogSettings as an expandable row whose collapsed text is always "Logging Properties"
    ''' instead of the type name. Any other value or destination type goes to
    ''' ExpandableObjectConverter.
    ''' </summary>
    Friend Class LogSettingsConverter
        Inherits ExpandableObjectConverter

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
            If destType Is GetType(System.String) Then

                If TypeOf value Is LogSettings Then
                    Return "Logging Properties"
                End If

            End If

            Return MyBase.ConvertTo(context, culture, value, destType)
        End Function

    End Class

End Namespace
