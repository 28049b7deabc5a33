' A typed list of CNode.IEnumValue entries that a property grid shows with one row per entry.
' GetProperties builds an EnumEntryCollectionPropertyDescriptor for each index. Every other
' ICustomTypeDescriptor member hands back TypeDescriptor's default result for this object. The
' class attribute links the type to EnumEntryCollectionConverter.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic

Namespace Elvimex_FactoryDotNET

	<TypeConverterAttribute(GetType(EnumEntryCollectionConverter))>
	Public Class EnumEntryCollection
		Inherits CollectionBase
		Implements ICustomTypeDescriptor

		''' <summary>
		''' The entry goes through CollectionBase's list, so it takes the next index in insertion
		''' order.
		''' </summary>
		Public Sub Add(ByVal emp As CNode.IEnumValue)
			List.Add(emp)
		End Sub

		Public Sub Remove(ByVal emp As CNode.IEnumValue)
			List.Remove(emp)
		End Sub

		''' <summary>
		''' An index outside 0 to Count - 1 makes the underlying list throw, so no cast runs.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As CNode.IEnumValue
			Get
				Return CType(List(index), CNode.IEnumValue)
			End Get
		End Property


		''' <summary>
		''' Passing True tells TypeDescriptor to ignore this class's own custom descriptor, so these
		''' calls do not loop back into these methods.
		''' </summary>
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

		Public Function GetEvents(ByVal attributes() As Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
			Return TypeDescriptor.GetEvents(Me, attributes, True)
		End Function

		Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
			Return TypeDescriptor.GetEvents(Me, True)
		End Function

		''' <summary>
		''' The collection owns every descriptor it hands out, because each descriptor reaches its
		''' entry by index through this collection.
		''' </summary>
		Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
			Return Me
		End Function

		''' <summary>
		''' The attribute filter is ignored, so filtered and unfiltered requests give the same
		''' per-entry set.
		''' </summary>
		Public Function GetProperties(ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
			Return GetProperties()
		End Function

		Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
			' Create a new collection object PropertyDescriptorCollection
			Dim pds As New PropertyDescriptorCollection(Nothing)

			' Iterate the list of entries
			Dim i As Integer
			' One descriptor per index, so three entries give descriptors for 0, 1 and 2, and an
			' empty collection gives an empty set.
			For i = 0 To List.Count - 1
				' Create a PropertyDescriptor and add
				' to the property descriptor collection
				Dim pd As New EnumEntryCollectionPropertyDescriptor(Me, i)
				pds.Add(pd)
			Next i
			Return pds
		End Function

	End Class
End Namespace
