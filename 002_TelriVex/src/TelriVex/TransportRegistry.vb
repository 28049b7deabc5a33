Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace TelriVex
''' <summary>
''' Serialized with the root element "Registry". Changes is XmlIgnore, so it is never saved.
''' </summary>
Public Class TransportRegistry


#Region "Constructor/destructor"
    'Default Constructor
    Public Sub New()

    End Sub

    ' Constructor
    Public Sub New(ByVal source As TransportRegistry)
        myTransportEntryList.Clear()
        ' This copy holds the result of source's Clone and not the source's own collection
        ' instance.
        myTransportEntryList = DirectCast(source.myTransportEntryList.Clone, TransportLayerCollection)
    End Sub
#End Region

#Region "Methods, load and save settings"
    ' Load working settings from XML file.
    Public Shared Sub LoadSettings(ByRef DesinationSettings As TransportRegistry, ByVal Filename As [String])


        Dim fs As FileStream = Nothing
        Dim Tempreg As New TransportRegistry()

        ' Create an XmlRootAttribute to change the XML root element
        ' name to Registry
        Dim xRoot As New XmlRootAttribute()
        xRoot.ElementName = "Registry"

        ' Load all transport layers from XML file.
        Dim x As New XmlSerializer(GetType(TransportRegistry), xRoot)
        Try
            ' FileMode.Open throws if the file is missing. The empty Catch swallows this and any
            ' parse error, so a failed load leaves the destination unchanged.
            fs = New FileStream(Filename, FileMode.Open)
            ' Loads the XML file in an instance of the TransportRegistry class
            Tempreg = DirectCast(x.Deserialize(fs), TransportRegistry)
            ' The destination is changed only after Deserialize has succeeded. Changes is not
            ' reset by a load.
            DesinationSettings.myTransportEntryList.Clear()
            DesinationSettings.myTransportEntryList = DirectCast(Tempreg.myTransportEntryList.Clone, TransportLayerCollection)
            fs.Close()
        Catch
        Finally
            ' The Finally block closes the stream on failure too. A second Close after success has
            ' no further effect.
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try
    End Sub

    ' Save work settings to XML file
    Public Shared Sub SaveSettings(ByRef SourceSettings As TransportRegistry, ByVal Filename As [String])
        ' Save all transport layers to XML file.
        ' Create an XmlRootAttribute to change the XML root element
        ' name to Registry
        Dim xRoot As New XmlRootAttribute()
        xRoot.ElementName = "Registry"
        Dim x As New XmlSerializer(GetType(TransportRegistry), xRoot)
        ' StreamWriter overwrites any existing file. Errors are not caught here and reach the
        ' caller.
        Dim writer As New StreamWriter(Filename)
        ' Writes the complete instance of the TransportRegistry class to
        ' the file
        x.Serialize(writer, SourceSettings)
        writer.Close()
        ' Indicate that settings is saved!
        SourceSettings.m_Changes = False
    End Sub


#End Region

#Region "Properties"
    ' Transport layer registry
    <TypeConverter(GetType(TransportLayerCollectionConverter))> _
    <Category("Factory Transport Layers")> _
    Public Property TransportLayerList() As TransportLayerCollection
        Get
            ' The live collection is returned, so edits made through it do not set Changes.
            Return myTransportEntryList
        End Get
        Set(ByVal value As TransportLayerCollection)
            myTransportEntryList.Clear()
            ' Only assigning the whole collection marks the registry as changed.
            myTransportEntryList = DirectCast(value.Clone, TransportLayerCollection)
            ' Force record settings!
            m_Changes = True
        End Set
    End Property

    ' Changes available true/false
    <XmlIgnore()> _
    <Browsable(False)> _
    Public Property Changes() As Boolean
        Get
            Return m_Changes
        End Get
        Set(ByVal value As Boolean)
            m_Changes = value
        End Set
    End Property
#End Region

#Region "Private members"
    Private m_Changes As Boolean
    Private myTransportEntryList As New TransportLayerCollection()
#End Region
End Class
End Namespace
