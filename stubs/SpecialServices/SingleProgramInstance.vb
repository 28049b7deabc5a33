' Stand-in for the outside library SpecialServices (a single-instance helper), which is not to be had here.
' One instance per identifier on this machine: the first instance holds a listening socket on
' a loopback port derived from the identifier (a bound port is exclusive across processes,
' which Mono's named mutexes are not). A second instance finds the port taken, and
' RaiseOtherProcess sends the identifier to it; the first instance then brings its main
' window to the front. Only the members 002_TelriVex calls are here.

Namespace SpecialServices

    Public Class SingleProgramInstance
        Implements IDisposable

        Private ReadOnly m_identifier As String
        Private ReadOnly m_port As Integer
        Private m_listener As TcpListener
        Private m_isSingle As Boolean

        Public Sub New(ByVal identifier As String)
            m_identifier = identifier
            ' FNV-1a of the identifier picks a port in 20000-29999, below the range the system hands
            ' out to outgoing connections, so no other program's connection can hold it.
            Dim hash As UInteger = 2166136261UI
            For Each ch As Char In identifier
                hash = CUInt((CULng(hash Xor AscW(ch)) * 16777619UL) And &HFFFFFFFFUL)
            Next
            m_port = 20000 + CInt(hash Mod 10000UI)
            Try
                m_listener = New TcpListener(IPAddress.Loopback, m_port)
                m_listener.ExclusiveAddressUse = True
                m_listener.Start()
                m_isSingle = True
                Dim listenThread As New Thread(AddressOf Listen)
                listenThread.IsBackground = True
                listenThread.Start()
            Catch ex As SocketException
                m_listener = Nothing
                m_isSingle = False
            End Try
        End Sub

        ''' <summary>True when no other instance with this identifier runs on this machine.</summary>
        Public ReadOnly Property IsSingleInstance() As Boolean
            Get
                Return m_isSingle
            End Get
        End Property

        ''' <summary>Asks the running instance to bring its main window to the front.</summary>
        Public Sub RaiseOtherProcess()
            Using client As New TcpClient()
                client.Connect(IPAddress.Loopback, m_port)
                Dim message As Byte() = Encoding.UTF8.GetBytes(m_identifier & vbLf)
                client.GetStream().Write(message, 0, message.Length)
            End Using
        End Sub

        Private Sub Listen()
            Dim listener As TcpListener = m_listener
            Try
                While True
                    Using client As TcpClient = listener.AcceptTcpClient()
                        Dim line As String = New StreamReader(client.GetStream(), Encoding.UTF8).ReadLine()
                        If line = m_identifier Then RaiseMainWindow()
                    End Using
                End While
            Catch ex As SocketException
                ' The listener was stopped by Dispose.
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Shared Sub RaiseMainWindow()
            If Application.OpenForms.Count = 0 Then Return
            Dim mainForm As Form = Application.OpenForms(0)
            mainForm.BeginInvoke(New MethodInvoker(Sub()
                                                       If mainForm.WindowState = FormWindowState.Minimized Then mainForm.WindowState = FormWindowState.Normal
                                                       mainForm.Show()
                                                       mainForm.BringToFront()
                                                       mainForm.Activate()
                                                   End Sub))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_listener IsNot Nothing Then
                m_listener.Stop()
                m_listener = Nothing
            End If
        End Sub
    End Class

End Namespace
