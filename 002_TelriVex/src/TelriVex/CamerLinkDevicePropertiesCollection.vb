' Keeps the Camera Link devices a probe found and shows them in a PropertyGrid as one expandable
' row per device. GetProperties builds one descriptor per list index, and the converter below
' gives the collapsed row a fixed caption. Changes combines the list's own flag, which Add, Remove
' and Clone set, with each device's flag, and setting it pushes the value down to every device.
' Copy pairs devices by index, so the source list must be at least as long as this one.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.Xml.Serialization
Namespace TelriVex
#Region "class - CamerLinkDevicePropertiesCollection"
Public Class CamerLinkDevicePropertiesCollection : Inherits CollectionBase : Implements ICustomTypeDescriptor : Implements ICloneable
    Private localChanges As Boolean

    <Browsable(False)> <XmlIgnore()> Public Property Changes() As Boolean
        Get
            ' True once Add, Remove or Clone has marked the list, or once any item reports
            ' changes; only the setter clears it.
            For Each dp As CamerLinkDeviceProperties In List
                If (dp.Changes) Then
                    localChanges = True
                    Exit For
                End If
            Next
            Return localChanges
        End Get
        Set(ByVal Value As Boolean)
            ' Devices are set before the list's own flag, so after setting False the next read
            ' finds no device marked and returns False.
            For Each dp As CamerLinkDeviceProperties In List
                dp.Changes = Value
            Next
            localChanges = Value
        End Set
    End Property

    ''' <summary>
    ''' Going through List means CollectionBase's insert hooks run before the device is stored.
    ''' </summary>
    Public Overloads Sub Add(ByVal emp As CamerLinkDeviceProperties)
        List.Add(emp)
        localChanges = True
    End Sub

    Public Overloads Sub Remove(ByVal emp As CamerLinkDeviceProperties)
        List.Remove(emp)
        localChanges = True
    End Sub

    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
    End Sub

    ''' <summary>
    ''' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As CamerLinkDeviceProperties
        Get
            Return CType(List(index), CamerLinkDeviceProperties)
        End Get
    End Property

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents(ByVal attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' The attribute filter is ignored, so every caller gets the same rows.
    ''' </summary>
    Public Function GetProperties(ByVal attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties()
    End Function

    ''' <summary>
    ''' Rows follow list order: three devices give descriptors for indexes 0, 1 and 2.
    ''' </summary>
    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim pds As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)

        For i As Integer = 0 To List.Count - 1
            pds.Add(New CamerLinkDevicePropertiesCollectionPropertyDescriptor(Me, i))
        Next
        Return pds
    End Function

    ''' <summary>
    ''' The copy holds the same device objects, not copies of them, so an edit through either list
    ''' changes both.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As CamerLinkDevicePropertiesCollection = New CamerLinkDevicePropertiesCollection

        For Each dp As CamerLinkDeviceProperties In List
            copy.Add(dp)
        Next

        ' Add already marks a copy that has items, but this line also marks the copy of an empty
        ' list.
        copy.localChanges = True

        Return copy
    End Function

    ''' <summary>
    ''' Each device here takes its settings from the device at the same index in ppCollection. Extra
    ''' devices there are ignored, and a shorter ppCollection throws when the loop passes its end.
    ''' </summary>
    Friend Sub Copy(ByVal ppCollection As CamerLinkDevicePropertiesCollection)
        Dim x As Integer

        For x = 0 To List.Count - 1
            Me(x).Copy(ppCollection(x))
        Next
    End Sub

End Class
#End Region
#Region "class - CamerLinkDevicePropertiesCollectionConverter"
Friend Class CamerLinkDevicePropertiesCollectionConverter : Inherits ExpandableObjectConverter

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object

        ' The caption stays the same whatever the number of devices, including none.
        If (destType Is GetType(String) AndAlso TypeOf value Is CamerLinkDevicePropertiesCollection) Then Return "Available Camera Link Devices"

        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function
End Class
#End Region

End Namespace
