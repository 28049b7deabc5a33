Namespace UIPersistLib
''' <summary>
''' Where the placement is kept. Only the registry (through ViewProfile) is used.
''' </summary>
Public Enum PersistLocation
    UserApplicationDataFolder
End Enum

''' <summary>
''' Keeps a form's placement under HKEY_CURRENT_USER\Software\&lt;key&gt;: restored when the form
''' loads, stored when it closes. Callers only construct it and keep it in a field.
''' </summary>
Public Class FormPersistence
    Public Enum RestoreFlags
        ClientSizeAndLocation
    End Enum

    Public Enum PersistType
        All
    End Enum

    Public Enum UseSettings
        Registry
    End Enum

    Private m_Form As Form
    Private m_Profile As ViewProfile

    ''' <summary>
    ''' The third argument (one of the enums above, or 0/1) selects no different behaviour: the
    ''' bounds and the window state are kept in every case.
    ''' </summary>
    Public Sub New(ByVal form As Form, ByVal key As String, ByVal options As Integer)
        m_Form = form
        m_Profile = New ViewProfile(key)
        AddHandler form.Load, AddressOf Form_Load
        AddHandler form.FormClosing, AddressOf Form_FormClosing
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Nothing is stored before the form has closed once; the designer placement stays then.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_Profile.SubKey) Is Nothing Then
            Return
        End If
        Dim bounds As Rectangle = m_Profile.Read(Names.Bounds)
        If bounds.Width > 0 AndAlso bounds.Height > 0 Then
            m_Form.StartPosition = FormStartPosition.Manual
            m_Form.Bounds = bounds
        End If
        If m_Profile.ReadInt(Names.WindowState) = FormWindowState.Maximized Then
            m_Form.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' A minimized or maximized form keeps its normal bounds in RestoreBounds.
        If m_Form.WindowState = FormWindowState.Normal Then
            m_Profile.Write(Names.Bounds, m_Form.Bounds)
        Else
            m_Profile.Write(Names.Bounds, m_Form.RestoreBounds)
        End If
        If m_Form.WindowState <> FormWindowState.Minimized Then
            m_Profile.Write(Names.WindowState, CInt(m_Form.WindowState))
        End If
    End Sub
End Class
End Namespace
