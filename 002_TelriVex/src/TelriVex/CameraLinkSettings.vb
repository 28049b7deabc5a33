Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Xml.Serialization
Namespace TelriVex
Friend Class CameraLinkSettings

    Private m_Changes As Boolean

    <DisplayName("List of Available Camera Link devices") _
    , Category("Camera Link Devices") _
    , Description("List of Available Camera Link devices.") _
    , Editor(GetType(CamerLinkDevicePropertiesCollectionEditor), GetType(UITypeEditor)) _
    , Browsable(True) _
    , XmlIgnore() _
    , TypeConverter(GetType(CamerLinkDevicePropertiesCollectionConverter))> Public Property CamerLinkDevicePropertiesList() As CamerLinkDevicePropertiesCollection
        Get
            Return myCamerLinkDevicePropertiesList
        End Get
        Set(ByVal Value As CamerLinkDevicePropertiesCollection)
            ' The old collection is emptied before it is replaced, unless it is Value itself, and
            ' the new one is a clone sharing item objects with Value. A Value of Nothing throws
            ' after the clear.
            If Not Value Is myCamerLinkDevicePropertiesList Then myCamerLinkDevicePropertiesList.Clear()
            myCamerLinkDevicePropertiesList = CType(Value.Clone(), CamerLinkDevicePropertiesCollection)
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from the list's own change flag.
    ''' </summary>
    <Browsable(False)> <XmlIgnore()> Public Property Changes() As Boolean
        Get
            Return m_Changes
        End Get
        Set(ByVal Value As Boolean)
            m_Changes = Value
        End Set
    End Property

    ''' <summary>
    ''' Created up front and only ever replaced by a clone, so the getter never returns Nothing.
    ''' </summary>
    Private myCamerLinkDevicePropertiesList As CamerLinkDevicePropertiesCollection = New CamerLinkDevicePropertiesCollection()
    Public Sub New()
    End Sub
End Class
End Namespace
