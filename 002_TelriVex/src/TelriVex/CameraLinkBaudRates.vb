' Holds a list of baud-rate strings plus the currently selected one, with its own grid editor
' attached through the Editor attribute. ToString returns the selection, so the grid row shows it
' as the value text.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design

Namespace TelriVex

    <Editor(GetType(UIEditors.CameraLinkBaudRatesEditor), GetType(UITypeEditor))> _
    Public Class CameraLinkBaudRates

        Private m_SelectedItem As String
        Private _values As New List(Of String)()

        Public Sub New()
            SelectedItem = "None"
        End Sub

        ''' <summary>
        ''' The first entry becomes the selection, or "None" when the list is empty. The list object
        ''' itself is kept, not copied.
        ''' </summary>
        Public Sub New(ByVal values As List(Of String))
            If values.Count > 0 Then
                SelectedItem = values(0)
            Else
                SelectedItem = "None"
            End If

            Me.Values = values
        End Sub

        Public Property Values() As List(Of String)
            Get
                If _values Is Nothing Then
                    _values = New List(Of String)()
                End If
                Return _values
            End Get
            Set(ByVal value As List(Of String))
                ' A Nothing assignment is ignored, so the getter never returns Nothing.
                If value IsNot Nothing Then
                    _values = value
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return SelectedItem
        End Function

        ''' <summary>
        ''' Hidden from the grid, so the selection appears only through ToString.
        ''' </summary>
        <Browsable(False)> _
        Public Property SelectedItem() As String
            Get
                Return m_SelectedItem
            End Get
            Set(ByVal value As String)
                m_SelectedItem = value
            End Set
        End Property
    End Class
End Namespace
