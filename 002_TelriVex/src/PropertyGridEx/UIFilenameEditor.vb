' Lets a property grid edit a string property as a file path by opening a file dialog. The grid
' first asks GetEditStyle whether to show a button. EditValue then builds an open or save dialog,
' titles it from the property's display name, seeds it with the current value, filters it by
' FileDialogFilterAttribute, and returns the chosen name. SaveFileAttribute on the property
' switches to a save dialog.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel.Design

Namespace PropertyGridEx

    Public Class UIFilenameEditor
        Inherits System.Drawing.Design.UITypeEditor

        Public Enum FileDialogType
            LoadFileDialog
            SaveFileDialog
        End Enum

        ''' <summary>
        ''' The filter text goes unchanged into FileDialog.Filter, so it must use that property's
        ''' "description|pattern" pairs joined by "|", e.g. "Log files|*.log|All files|*.*".
        ''' </summary>
        <AttributeUsage(AttributeTargets.Property)> _
        Public Class FileDialogFilterAttribute
            Inherits Attribute

            Private _filter As String
            ' Properties
            Public ReadOnly Property Filter() As String
                Get
                    Return _filter
                End Get
            End Property

            ' Constructors
            Public Sub New(ByVal filter As String)
                _filter = filter
            End Sub
        End Class


        <AttributeUsage(AttributeTargets.Property)> _
        Public Class SaveFileAttribute
            Inherits Attribute
        End Class


        ''' <summary>
        ''' Modal makes the grid show a button that calls EditValue. None is returned when there is
        ''' no context or instance, or when the property is read-only, and then no button appears,
        ''' so toggling a row's ReadOnlyAttribute also turns this editor on or off.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' If you want to do site/component checking then you can do here.

            If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso Not context.PropertyDescriptor.IsReadOnly Then
                Return Drawing.Design.UITypeEditorEditStyle.Modal
            End If
            Return Drawing.Design.UITypeEditorEditStyle.None
        End Function


        <RefreshProperties(RefreshProperties.All)> _
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                                            ByVal provider As System.IServiceProvider, _
                                            ByVal value As Object) As Object

            ' With no grid context there is no descriptor to read attributes from, so the base
            ' editor handles the value.
            If context Is Nothing OrElse provider Is Nothing OrElse context.Instance Is Nothing Then
                Return MyBase.EditValue(provider, value)
            End If

            Dim fileControl As FileDialog

            If context.PropertyDescriptor.Attributes(GetType(SaveFileAttribute)) Is Nothing Then
                fileControl = New OpenFileDialog
            Else
                fileControl = New SaveFileDialog
            End If
            fileControl.Title = "Select " & context.PropertyDescriptor.DisplayName

            fileControl.FileName = CType(value, String)

            Dim fileDialogFilterAttribute As FileDialogFilterAttribute = _
                CType(context.PropertyDescriptor.Attributes(GetType(FileDialogFilterAttribute)), FileDialogFilterAttribute)

            If fileDialogFilterAttribute IsNot Nothing Then
                fileControl.Filter = fileDialogFilterAttribute.Filter
            End If

            ' If nothing was selected just return the original value.
            If fileControl.ShowDialog = Windows.Forms.DialogResult.OK Then
                value = fileControl.FileName
            End If
            ' The dialog is released whether the user confirmed or cancelled.
            fileControl.Dispose()

            Return value
        End Function
    End Class

End Namespace
