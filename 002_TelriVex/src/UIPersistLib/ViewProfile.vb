' Saves and restores window layout as integer values under a subkey of HKEY_CURRENT_USER\Software.
' A rectangle is stored as four values whose names are the field name plus X, Y, Width and Height.
' Read and the Rectangle overload of Write therefore match only when given the same field name.
Imports Microsoft.Win32

Namespace UIPersistLib
Public Class ViewProfile
    Private m_subkey As String

    Public Sub New(ByVal subkey As String)
        Me.m_subkey = subkey
    End Sub

    Public Function Read(ByVal fieldName As String) As Rectangle
        ' For field "Main", this reads MainX, MainY, MainWidth and MainHeight; any value that is
        ' missing comes back as 0.
        Return New Rectangle With {.X = ReadInt(fieldName & Names.X), .Y = ReadInt(fieldName & Names.Y), .Width = ReadInt(fieldName & Names.Width), .Height = ReadInt(fieldName & Names.Height)}
    End Function

    Public Sub Write(ByVal fieldName As String, ByVal rect As Rectangle)
        Write(fieldName & Names.X, rect.X)
        Write(fieldName & Names.Y, rect.Y)
        Write(fieldName & Names.Width, rect.Width)
        Write(fieldName & Names.Height, rect.Height)
    End Sub

    Public Function ReadInt(ByVal fieldName As String) As Integer
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(SubKey)
        ' A key or value never written reads as 0. DirectCast requires the value to be stored as
        ' an Integer. The Integer overload of Write stores it that way.
        If key Is Nothing Then Return 0
        Dim result As Integer = DirectCast(key.GetValue(fieldName, 0), Integer)
        key.Close()
        Return result
    End Function

    ''' <summary>
    ''' CreateSubKey opens the subkey or creates it if missing. Any exception is swallowed, so a
    ''' failed save is silent.
    ''' </summary>
    Public Sub Write(ByVal fieldName As String, ByVal value As Integer)
        Try
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(SubKey)
            If key IsNot Nothing Then
                key.SetValue(fieldName, value)
                key.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For a subkey of "App\Main", this yields "Software\App\Main" under the current user.
    ''' </summary>
    Public ReadOnly Property SubKey() As String
        Get
            Return Names.Software & m_subkey
        End Get
    End Property
End Class
End Namespace
