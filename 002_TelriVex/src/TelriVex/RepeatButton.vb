Namespace TelriVex
''' <summary>
''' A Button that raises Click again and again while the left mouse button holds it down: first
''' after InitialDelay, then every RepeatDelay milliseconds. The usual Click on release follows.
''' </summary>
Public Class RepeatButton
    Inherits Button

    Private WithEvents repeatTimer As New Timer()
    Private m_InitialDelay As Integer = 800
    Private m_RepeatDelay As Integer = 100

    Public Property InitialDelay() As Integer
        Get
            Return m_InitialDelay
        End Get
        Set(ByVal value As Integer)
            m_InitialDelay = value
        End Set
    End Property

    Public Property RepeatDelay() As Integer
        Get
            Return m_RepeatDelay
        End Get
        Set(ByVal value As Integer)
            m_RepeatDelay = value
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        If mevent.Button = MouseButtons.Left Then
            repeatTimer.Interval = m_InitialDelay
            repeatTimer.Start()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        repeatTimer.Stop()
        MyBase.OnMouseUp(mevent)
    End Sub

    Private Sub repeatTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles repeatTimer.Tick
        repeatTimer.Interval = m_RepeatDelay
        OnClick(EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            repeatTimer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
