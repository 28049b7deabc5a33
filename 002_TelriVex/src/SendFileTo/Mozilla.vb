' Sends mail through Thunderbird's MAPI library, which is loaded at run time rather than through a
' static import. IsInstalled looks for the library once and caches the result. MozMAPISendMail
' relies on that cached path: it loads the DLL, turns its MAPISendMail export into a delegate,
' calls it with the caller's arguments, then frees the DLL.
Imports System
Imports System.Runtime.InteropServices
Namespace SendFileTo
Class Mozilla

    ''' <summary>
    ''' Delegate shape used to call the export. Parameters and the StdCall convention must match the
    ''' native MAPISendMail, or the call corrupts the stack.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> _
    Private Delegate Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flg As Int32, ByVal rsv As Int32) As Int32

    <DllImportAttribute("kernel32.dll")> _
    Public Shared Function LoadLibrary(ByVal dllToLoad As String) As IntPtr
    End Function

    <DllImportAttribute("kernel32.dll")> _
    Public Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal procedureName As String) As IntPtr
    End Function

    <DllImportAttribute("kernel32.dll")> _
    Public Shared Function FreeLibrary(ByVal hModule As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Empty or Nothing means the probe has not run yet. After the probe it holds either the full
    ''' DLL path or the csMozillaNotFound sentinel.
    ''' </summary>
    Private Shared sMozMapi As String
    Private Const csMozillaNotFound As String = "mozilla not found"

    Public Shared Function MozMAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As MapiMessage, ByVal flg As Int32, ByVal rsv As Int32) As Int32
        ' Returns 0 without calling anything when the library is absent, cannot be loaded or lacks
        ' the export, so callers cannot tell these cases apart from a native result of 0.
        If IsInstalled Then
            Dim hlib As IntPtr = Mozilla.LoadLibrary(sMozMapi)
            If hlib = IntPtr.Zero Then Return 0
            Dim pfn As IntPtr = Mozilla.GetProcAddress(hlib, "MAPISendMail")
            If pfn = IntPtr.Zero Then Return 0
            Dim fn As MAPISendMail = _
                DirectCast(Marshal.GetDelegateForFunctionPointer(pfn, GetType(MAPISendMail)), MAPISendMail)
            Dim iRes As Int32 = fn(sess, hwnd, message, flg, rsv)
            Mozilla.FreeLibrary(hlib)
            Return iRes
        End If
        Return 0
    End Function

    Public Shared ReadOnly Property IsInstalled() As Boolean
        Get
            ' Probes only on first use. A Thunderbird install made later in the same process stays
            ' unseen.
            If String.IsNullOrEmpty(sMozMapi) Then
                'Not perfect but should be ok
                Dim moz As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Mozilla Thunderbird\mozMapi32.dll"
                If System.IO.File.Exists(moz) Then
                    sMozMapi = moz
                Else
                    sMozMapi = csMozillaNotFound
                End If

            End If
            If sMozMapi = csMozillaNotFound Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

End Class
End Namespace
