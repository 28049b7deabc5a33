' Holds one Camera Link device's port, short device name, device ID, auto-baud flag and baud-rate
' choice, with attributes for showing them in a property grid. Port, ShortDeviceID and DeviceID
' have no setters, so only the constructors and Copy fill them. The current baud rate is kept in
' step with the selection in SupportedBaudRates: writing it selects a matching entry, and reading
' it takes the selection back. A Changes flag records edits: it is set by the AutoBaud and
' CurrentBaudRate setters when the value differs and by Copy, and cleared only through Changes.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace TelriVex
<TypeConverter(GetType(CamerLinkDevicePropertiesConverter))> _
Public Class CamerLinkDeviceProperties

    <Description("Camera Link Port Name."), DisplayName("Port Name"), DefaultValue("")> _
    Public ReadOnly Property Port() As String
        Get
            Return m_Port
        End Get
    End Property


    <Description("CLProtocol Short Device Name."), DisplayName("Short Device Name"), DefaultValue("")> _
    Public ReadOnly Property ShortDeviceID() As String
        Get
            Return m_ShortDeviceID
        End Get
    End Property


    <Description("True if the maximum baud rate will be used to download camera XML file."), DefaultValue(""), DisplayName("Auto Baud")> _
    Public Property AutoBaud() As Boolean
        Get
            Return m_bAutoBaud
        End Get
        Set(ByVal value As Boolean)
            ' Only a differing value raises the flag, so writing the same value again leaves an
            ' unchanged object marked unchanged.
            If (m_bAutoBaud <> value) Then
                localChanges = True
            End If
            m_bAutoBaud = value
        End Set
    End Property


    <Description("Current baud rate."), Browsable(False), DisplayName("Current baud rate"), DefaultValue("9600")> _
    Public Property CurrentBaudRate() As String
        Get
            ' The field is overwritten from the selection on every read. For example, with Values
            ' {"9600", "115200"} and "9600" selected, writing "57600" flags a change but selects
            ' nothing, so the next read returns "9600".
            m_CurrentBaudRate = m_SupportedBaudRates.SelectedItem
            Return m_CurrentBaudRate
        End Get
        Set(ByVal value As String)
            If (m_CurrentBaudRate <> value) Then
                localChanges = True
            End If
            m_CurrentBaudRate = value

            If m_SupportedBaudRates.Values.Contains(m_CurrentBaudRate) Then
                m_SupportedBaudRates.SelectedItem = m_CurrentBaudRate
            End If
        End Set
    End Property


    <Description("CLProtocol Device ID."), DisplayName("Device ID"), DefaultValue("")> _
    Public ReadOnly Property DeviceID() As String
        Get
            Return m_DeviceID
        End Get
    End Property

    <Description("List of supported baud rates."), DisplayName("Baud rate")> _
    Public Property SupportedBaudRates() As CameraLinkBaudRates
        Get
            Return m_SupportedBaudRates
        End Get
        Set(ByVal value As CameraLinkBaudRates)
            ' The object is stored by reference and not copied. Changes is not flagged and the
            ' selection is not re-synced with the current baud rate.
            m_SupportedBaudRates = value

        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of XML serialization. Writing False here is the only way to
    ''' clear it.
    ''' </summary>
    <XmlIgnore(), Browsable(False)> _
    Public Property Changes() As Boolean

        Get
            Return localChanges
        End Get
        Set(ByVal value As Boolean)
            localChanges = value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Supported rates are copied element by element into this instance's own list from the field
    ''' initializer, so the argument's list object is never shared. A Nothing argument leaves that
    ''' list empty. Changes stays False.
    ''' </summary>
    Public Sub New(ByVal Port As String, ByVal ShortDeviceID As String, ByVal bAutoBaud As Boolean, ByVal CurrentBaudRate As String, ByVal DeviceID As String, ByVal SupportedBaudRates As CameraLinkBaudRates)
        Me.m_Port = Port
        Me.m_ShortDeviceID = ShortDeviceID
        Me.m_bAutoBaud = bAutoBaud
        Me.m_CurrentBaudRate = CurrentBaudRate
        Me.m_DeviceID = DeviceID
        If (Not (SupportedBaudRates Is Nothing)) Then

            Me.m_SupportedBaudRates.Values.Clear()
            Me.m_SupportedBaudRates.Values.AddRange(SupportedBaudRates.Values)

            ' Update the selected item
            If Me.m_SupportedBaudRates.Values.Contains(Me.m_CurrentBaudRate) Then
                Me.m_SupportedBaudRates.SelectedItem = Me.m_CurrentBaudRate
            End If
        End If
    End Sub

    ''' <summary>
    ''' The source must not be Nothing, since its fields are read directly. Its Changes flag is not
    ''' copied.
    ''' </summary>
    Public Sub New(ByVal source As CamerLinkDeviceProperties)
        Me.m_Port = source.m_Port
        Me.m_ShortDeviceID = source.m_ShortDeviceID
        Me.m_bAutoBaud = source.m_bAutoBaud
        Me.m_CurrentBaudRate = source.m_CurrentBaudRate
        Me.m_DeviceID = source.m_DeviceID

        m_SupportedBaudRates = New CameraLinkBaudRates

        Me.m_SupportedBaudRates.Values.Clear()

        If (Not (source.m_SupportedBaudRates Is Nothing)) Then

            Me.m_SupportedBaudRates.Values.AddRange(source.m_SupportedBaudRates.Values)
            ' Update the selected item
            If Me.m_SupportedBaudRates.Values.Contains(Me.m_CurrentBaudRate) Then
                Me.m_SupportedBaudRates.SelectedItem = Me.m_CurrentBaudRate
            End If

        End If
    End Sub
    ''' <summary>
    ''' Overwrites this instance in place. The existing SupportedBaudRates object is cleared and
    ''' refilled instead of replaced, so references already handed out stay valid. If the source has
    ''' no rate list, the list is left empty.
    ''' </summary>
    Friend Sub Copy(ByVal source As CamerLinkDeviceProperties)

        Me.m_Port = source.m_Port
        Me.m_ShortDeviceID = source.m_ShortDeviceID
        Me.m_bAutoBaud = source.m_bAutoBaud
        Me.m_CurrentBaudRate = source.m_CurrentBaudRate
        Me.m_DeviceID = source.m_DeviceID

        ' Copy the baud rates when the source has any
        Me.m_SupportedBaudRates.Values.Clear()
        If (Not (source.m_SupportedBaudRates Is Nothing)) Then
            Me.m_SupportedBaudRates.Values.AddRange(source.m_SupportedBaudRates.Values)
            ' Update the selected item
            If Me.m_SupportedBaudRates.Values.Contains(Me.m_CurrentBaudRate) Then
                Me.m_SupportedBaudRates.SelectedItem = Me.m_CurrentBaudRate
            End If
        End If

        ' The object is marked changed even if every copied value equals the old one.
        localChanges = True

    End Sub


    Private m_Port As String = String.Empty
    Private m_ShortDeviceID As String = String.Empty
    Private m_bAutoBaud As Boolean = True
    ''' <summary>
    ''' Matches the DefaultValue declared on CurrentBaudRate.
    ''' </summary>
    Private m_CurrentBaudRate As String = "9600"
    Private m_DeviceID As String = String.Empty

    ''' <summary>
    ''' Each instance gets its own list, which the constructor at 91 fills in place.
    ''' </summary>
    Private m_SupportedBaudRates As New CameraLinkBaudRates

    Private localChanges As Boolean = False

End Class
End Namespace
