' Holds an ordered list of TransportLayer items on top of CollectionBase, tracks whether anything
' has changed, and shows each item as its own property in a property browser. Add, Remove, the
' insert/remove hooks and Clone set a private change flag, which the Changes property combines
' with the items' own flags; only the Changes setter clears it. GetProperties builds one
' descriptor per index, and GetPropertyOwner hands this collection back as the component. Equals
' compares the items pairwise in order.
Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Drawing

Imports log4net

Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Types

Imports CheckSubnets


Namespace TelriVex

    Public Class TransportLayerCollection
        Inherits CollectionBase
        Implements ICustomTypeDescriptor
        Implements ICloneable

#Region "Properties"
        Dim m_bEnabled As Boolean

        ''' <summary>
        ''' Kept out of XML serialization and out of the property browser; Clone doesn't copy it, so
        ''' a clone starts with False.
        ''' </summary>
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Enabled() As Boolean
            Get
                Enabled = m_bEnabled
            End Get

            Set(ByVal Value As Boolean)
                m_bEnabled = Value
            End Set
        End Property

        <Browsable(False), XmlIgnore()> _
        Public Property Changes() As Boolean
            Get
                ' True once Add, Remove or Clone has set localChanges, or once any item reports
                ' changes; only the setter clears it.
                For Each TL As TransportLayer In List
                    ' Reading latches an item's change into localChanges, so the collection keeps
                    ' reporting True even if that item's own flag is later cleared directly.
                    If (TL.Changes = True) Then
                        localChanges = True
                        Exit For
                    End If
                Next
                Return localChanges
            End Get

            Set(ByVal Value As Boolean)
                ' Setting False clears every item's flag, so the next read reports False until an
                ' item changes again or an entry is added or removed.
                For Each TL As TransportLayer In Me.List
                    TL.Changes = Value
                Next
                localChanges = Value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Set by Add, Remove, the insert/remove hooks and Clone. CollectionBase.Clear goes through
        ''' OnClear, which isn't overridden, so clearing the list leaves this flag as it was.
        ''' </summary>
        Dim localChanges As Boolean

        Public Sub Add(ByVal emp As TransportLayer)
            ' List.Add also runs OnInsert, which sets the same flag.
            List.Add(emp)
            localChanges = True
        End Sub

        Public Sub Remove(ByVal emp As TransportLayer)
            ' CollectionBase throws ArgumentException when the item isn't in the list, so the flag
            ' is set only when the item was found and removed.
            List.Remove(emp)
            localChanges = True
        End Sub

        ''' <summary>
        ''' Runs for every insertion through the list, including ones made through the IList
        ''' interface, so those count as changes too.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            localChanges = True
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            localChanges = True
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As TransportLayer
            Get
                ' An index outside 0 to Count - 1 throws from the underlying list.
                Return CType(List(index), TransportLayer)
            End Get
        End Property

#Region "ICustomTypeDescriptor impl"

        Public Function GetClassName() As String _
            Implements ICustomTypeDescriptor.GetClassName
            ' Passing True makes TypeDescriptor skip this type's own ICustomTypeDescriptor and
            ' return the default reflection-based answer, instead of calling back into this class.
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetAttributes() As AttributeCollection _
            Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetComponentName() As String _
            Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Public Function GetConverter() As TypeConverter _
            Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As EventDescriptor _
            Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor _
            Implements ICustomTypeDescriptor.GetDefaultProperty
            Return TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object _
            Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents(ByVal attributes As Attribute()) As EventDescriptorCollection _
            Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection _
            Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object _
            Implements ICustomTypeDescriptor.GetPropertyOwner
            ' Descriptors receive this collection as the component when the browser reads a value.
            Return Me
        End Function

        Public Function GetProperties(ByVal attributes As Attribute()) As PropertyDescriptorCollection _
            Implements ICustomTypeDescriptor.GetProperties
            ' The attribute filter is ignored; the same per-item set comes back for any filter.
            Return Me.GetProperties()
        End Function

        Public Function GetProperties() As PropertyDescriptorCollection _
            Implements ICustomTypeDescriptor.GetProperties

            Dim pds As PropertyDescriptorCollection = _
                New PropertyDescriptorCollection(Nothing)

            Dim i As Integer
            ' One descriptor per index, so three items give properties for indexes 0, 1 and 2. The
            ' collection's own properties, such as Enabled or Count, are not listed.
            For i = 0 To List.Count - 1
                Dim pd As PropertyDescriptor = _
                    New TransportLayerCollectionPropertyDescriptor(Me, i)
                pds.Add(pd)
            Next i

            Return pds

        End Function

#End Region

        Public Function Clone() As System.Object Implements System.ICloneable.Clone
            Dim New_Collection As New TransportLayerCollection
            For Each TL As TransportLayer In List
                ' Each entry is built with New TransportLayer(TL), so the clone holds new objects
                ' rather than the original references.
                New_Collection.Add(New TransportLayer(TL))
            Next
            New_Collection.localChanges = True
            Return New_Collection
        End Function

        Friend Sub Copy(ByVal ppCollection As TransportLayerCollection)
            Dim iIndex As Integer
            ' Loops over this collection's count and pairs items by index with ppCollection, which
            ' must hold at least as many items or its indexer throws. Neither list gains or loses
            ' items.
            For iIndex = 0 To List.Count - 1
                Me.Item(iIndex).Copy(ppCollection.Item(iIndex))
            Next
        End Sub

        ''' <summary>
        ''' Order matters: the same items in a different order compare unequal, and two empty
        ''' collections compare equal. Enabled and the change flags take no part in the comparison.
        ''' </summary>
        Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            ' If parameter is null return false.
            If obj Is Nothing Then
                Equals = False
                Exit Function
            End If

            ' If parameter cannot be cast to TransportLayerCollection return false.
            Dim p As TransportLayerCollection

            p = TryCast(obj, TransportLayerCollection)
            If p Is Nothing Then
                Equals = False
                Exit Function
            End If

            ' Return true if the fields match:


            If Count <> p.Count Then
                Equals = False
                Exit Function
            End If

            Dim iIndex As Integer
            For iIndex = 0 To p.Count - 1
                If Not Item(iIndex).Equals(p(iIndex)) Then
                    Equals = False
                    Exit Function
                End If
            Next iIndex

            Equals = True
        End Function


        ''' <summary>
        ''' Chosen at compile time when the argument is typed as TransportLayerCollection, so no
        ''' cast is needed. It does the same count check and in-order comparison as above.
        ''' </summary>
        Overloads Function Equals(ByVal p As TransportLayerCollection) As Boolean
            ' If parameter is null return false:
            If p Is Nothing Then
                Equals = False
                Exit Function
            End If

            ' Return true if the fields match:

            If Me.Count <> p.Count Then
                Equals = False
                Exit Function
            End If

            Dim iIndex As Integer
            For iIndex = 0 To p.Count - 1
                If Not Item(iIndex).Equals(p(iIndex)) Then
                    Equals = False
                    Exit Function
                End If
            Next iIndex

            Equals = True
        End Function

    End Class

End Namespace
