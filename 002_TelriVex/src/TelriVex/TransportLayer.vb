' Holds one transport layer's settings: name, cti file path, display name, enabled flag and an XML
' caching flag. They are edited in a property grid and persisted with XmlSerializer. Each setter
' raises the Changes flag only when the new value differs, and Copy raises it every time. Callers
' can therefore detect edits and clear the flag themselves through Changes. Equality compares the
' five settings field by field and ignores the flag.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Drawing.Design
Namespace TelriVex
<TypeConverterAttribute(GetType(TransportLayerConverter))> _
Public Class TransportLayer

    ''' <summary>
    ''' XmlAttribute writes the name as an attribute. XmlSerializer omits it when it equals the
    ''' DefaultValue of "".
    ''' </summary>
    <XmlAttribute(), DefaultValue(""), Description("Name of the transport layer."), DisplayName("Transport name")> _
    Public Property name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)

            ' VB string comparison treats Nothing and "" as equal, so replacing "" with Nothing
            ' does not raise Changes.
            If m_Name <> value Then
                localChanges = True
            End If
            m_Name = value
        End Set
    End Property


    ''' <summary>
    ''' The grid edits this path through CtiFilenameEditor instead of a plain text box.
    ''' </summary>
    <Description("Full path to cti file including file name and extension."), DisplayName("Full path to cti file"), Editor(GetType(UIEditors.CtiFilenameEditor), GetType(UITypeEditor))> _
    Public Property TLPath() As String
        Get
            Return m_Path
        End Get
        Set(ByVal value As String)

            If m_Path <> value Then
                localChanges = True
            End If
            m_Path = value
        End Set
    End Property

    ''' <summary>
    ''' The default of True matches the value set by the parameterless constructor.
    ''' </summary>
    <Description("Transport enabled in the Factory."), DisplayName("Enabled"), DefaultValue(True)> _
    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal value As Boolean)
            If m_bEnabled <> value Then
                localChanges = True
            End If
            m_bEnabled = value
        End Set
    End Property

    <DisplayName("Display name"), Description("Display name."), DefaultValue("")> _
    Public Property TLPrefex() As String
        Get
            Return m_TLPrefex
        End Get
        Set(ByVal Value As String)
            If m_TLPrefex <> value Then
                localChanges = True
            End If
            m_TLPrefex = Value

        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid by Browsable(False), but it is still serialized because it has no
    ''' XmlIgnore.
    ''' </summary>
    <Browsable(False), DefaultValue(False), Description("Cache Local Xml files to disk. This may be used to prevent frequent reading of XML data from the camera. However, this will not work with some camers(i.e. AVT Mantra GigE camera)."), DisplayName("Cache Local Xml files to disk")> _
     Public Property CacheLocalXml() As Boolean
        Get
            Return m_bCacheLocalXml
        End Get
        Set(ByVal value As Boolean)
            If m_bCacheLocalXml <> value Then
                localChanges = True
            End If
            m_bCacheLocalXml = value
        End Set
    End Property

    ''' <summary>
    ''' Not serialized. XmlSerializer fills the object through the setters above, so a freshly
    ''' deserialized object reports Changes as True whenever any setting differs from its
    ''' constructor default. Clear the flag after loading if that matters.
    ''' </summary>
    <Browsable(False), XmlIgnore()> _
    Public Property Changes() As Boolean

        Get
            Return localChanges
        End Get
        Set(ByVal value As Boolean)
            localChanges = value
        End Set
    End Property

    ''' <summary>
    ''' The starting values match the DefaultValue attributes, so a new object serializes with none
    ''' of those members written.
    ''' </summary>
    Public Sub New()
        Me.m_Name = String.Empty
        Me.m_Path = String.Empty
        Me.m_TLPrefex = String.Empty
        Me.m_bEnabled = True
        Me.m_bCacheLocalXml = False

    End Sub

    ''' <summary>
    ''' Copy constructor that takes all five settings but leaves Changes False, unlike Copy.
    ''' </summary>
    Public Sub New(ByVal source As TransportLayer)
        Me.m_Name = source.m_Name
        Me.m_Path = source.m_Path
        Me.m_TLPrefex = source.m_TLPrefex
        Me.m_bEnabled = source.m_bEnabled
        Me.m_bCacheLocalXml = source.m_bCacheLocalXml

    End Sub

    ''' <summary>
    ''' Overwrites all settings and always marks the object changed, even when source already holds
    ''' equal values.
    ''' </summary>
    Friend Sub Copy(ByVal source As TransportLayer)
        Me.m_Name = source.m_Name
        Me.m_Path = source.m_Path
        Me.m_TLPrefex = source.m_TLPrefex
        Me.m_bEnabled = source.m_bEnabled
        Me.m_bCacheLocalXml = source.m_bCacheLocalXml
        localChanges = True
    End Sub

    Private m_Name As String
    Private m_Path As String
    Private m_TLPrefex As String
    Private m_bEnabled As Boolean
    Private m_bCacheLocalXml As Boolean
    ''' <summary>
    ''' Backing flag for Changes. Setters and Copy set it, and only the Changes setter clears it.
    ''' </summary>
    Private localChanges As Boolean

#Region "Equality"
    ' override object.Equals
    Public Overrides Function Equals(ByVal Obj As Object) As Boolean
        '       
        ' See the full list of guidelines at
        '   http://go.microsoft.com/fwlink/?LinkID=85237  
        ' and also the guidance for operator== at
        '   http://go.microsoft.com/fwlink/?LinkId=85238
        '

        If Obj Is Nothing Then
            Return False
        End If

        ' If parameter cannot be cast to TransportLayer return false.
        Dim c As TransportLayer = TryCast(Obj, TransportLayer)
        ' Objects of any other type compare unequal.
        If c Is Nothing Then
            Return False
        End If

        ' Return true if the fields match:
        Return (Me.m_Name = c.m_Name) AndAlso (Me.m_Path = c.m_Path) AndAlso _
            (Me.m_TLPrefex = c.m_TLPrefex) AndAlso (Me.m_bEnabled = c.m_bEnabled) _
            AndAlso (Me.m_bCacheLocalXml = c.m_bCacheLocalXml)

    End Function

    ''' <summary>
    ''' Typed overload that compares the same five fields as Equals(Object) without a cast.
    ''' </summary>
    Public Overloads Function Equals(ByVal p As TransportLayer) As Boolean
        ' If parameter is null return false:
        If p Is Nothing Then
            Return False
        End If

        ' Return true if the fields match:
        Return (Me.m_Name = p.m_Name) AndAlso (Me.m_Path = p.m_Path) AndAlso _
            (Me.m_TLPrefex = p.m_TLPrefex) AndAlso (Me.m_bEnabled = p.m_bEnabled) _
            AndAlso (Me.m_bCacheLocalXml = p.m_bCacheLocalXml)

    End Function

    ''' <summary>
    ''' Reference equality comes first, so two Nothing operands are equal; if only one is Nothing
    ''' they are unequal.
    ''' </summary>
    Public Shared Operator =(ByVal a As TransportLayer, ByVal b As TransportLayer) As Boolean
        ' If both are null, or both are same instance, return true.
        If System.Object.ReferenceEquals(a, b) Then
            Return True
        End If

        ' If one is null, but not both, return false.
        If ((a Is Nothing) OrElse (b Is Nothing)) Then
            Return False
        End If

        ' Return true if the fields match:
        Return (a.m_Name = b.m_Name) AndAlso (a.m_Path = b.m_Path) AndAlso _
            (a.m_TLPrefex = b.m_TLPrefex) AndAlso (a.m_bEnabled = b.m_bEnabled) _
            AndAlso (a.m_bCacheLocalXml = b.m_bCacheLocalXml)

    End Operator


    Public Shared Operator <>(ByVal a As TransportLayer, ByVal b As TransportLayer) As Boolean
        ' Defined through = so the two operators cannot disagree.
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Depends only on the name and path lengths, so equal objects always hash alike. For example,
    ''' name "GEV" with an empty path gives 3 Xor 0 = 3.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return (m_Name.Length Xor m_Path.Length)
    End Function
#End Region

End Class
End Namespace
