' Reads and writes the settings of a CLocalDevice through two handlers with the (sender,
' PropertySpecEventArgs) event signature. Both handlers pick the device member by exact text
' comparison against e.Property.Name, and names that match no branch are ignored. Both do nothing
' until m_LocalDevice is assigned. The multicast address is tied to EnableMulticasting in both
' directions: it is read as Nothing and writes to it are dropped while multicasting is off.
Imports Ralvavan.Windows.Forms

Namespace TelriVex
Public Class LocalDeviceSettingsAdapter

    ''' <summary>
    ''' While this is Nothing, both handlers return without touching e or any device.
    ''' </summary>
    Public m_LocalDevice As Elvimex_FactoryDotNET.CLocalDevice

    Public Sub New()

    End Sub

    Public Sub bag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' e.Value is left as the caller supplied it.
        If (m_LocalDevice Is Nothing) Then Exit Sub

        ' The comparison is exact and case-sensitive. "Manifest Entry Selector" must include its
        ' spaces to match.
        If ("EnableMulticasting" = e.Property.Name) Then
            e.Value = m_LocalDevice.EnableMulticasting
        ElseIf ("MulticastIPAddress" = e.Property.Name) Then
            If m_LocalDevice.EnableMulticasting Then
                e.Value = m_LocalDevice.MulticastIPAddress
            Else
                ' The stored address is hidden while multicasting is disabled, and Nothing is
                ' reported instead.
                e.Value = Nothing
            End If
        ElseIf ("AcquisitionBufferCount" = e.Property.Name) Then
            e.Value = m_LocalDevice.AcquisitionBufferCount
        ElseIf ("EnablePacketResend" = e.Property.Name) Then
            e.Value = m_LocalDevice.EnablePacketResend
        ElseIf ("PassCorruptFrames" = e.Property.Name) Then
            e.Value = m_LocalDevice.PassCorruptFrames
        ElseIf ("ReadWriteAckTimeout" = e.Property.Name) Then
            e.Value = m_LocalDevice.ReadWriteAckTimeout
        ElseIf ("ReadWriteRetryTimeout" = e.Property.Name) Then
            e.Value = m_LocalDevice.ReadWriteRetryTimeout
        ElseIf ("GevControlTimeout" = e.Property.Name) Then
            e.Value = m_LocalDevice.GevControlTimeout

        ElseIf ("GevControlRetryCount" = e.Property.Name) Then
            e.Value = m_LocalDevice.GevControlRetryCount
        ElseIf ("Manifest Entry Selector" = e.Property.Name) Then
            e.Value = m_LocalDevice.ManifestEntrySelector
        ElseIf ("NumberOfResendsRequested" = e.Property.Name) Then
            e.Value = m_LocalDevice.NumberOfResendsRequested
        ElseIf ("EnableWireSharkMode" = e.Property.Name) Then
            e.Value = m_LocalDevice.EnableWireSharkMode
        End If

    End Sub

    Public Sub bag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        ' No device means the incoming value is discarded.
        If (m_LocalDevice Is Nothing) Then Exit Sub


        If ("EnableMulticasting" = e.Property.Name) Then
            ' A Nothing value is skipped, leaving the device property unchanged. The same holds
            ' for every branch below.
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.EnableMulticasting = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("MulticastIPAddress" = e.Property.Name) Then
            ' The address is written only if multicasting is already on. When both are edited,
            ' EnableMulticasting must be set first or the address is dropped.
            If (Not (e.Value Is Nothing) AndAlso m_LocalDevice.EnableMulticasting) Then
                m_LocalDevice.MulticastIPAddress = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("AcquisitionBufferCount" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                ' Convert.ToUInt32 accepts numbers and numeric strings, so 5 or "5" becomes 5. A
                ' negative value such as -1 throws OverflowException, and a string like "abc"
                ' throws FormatException. Neither is caught here.
                m_LocalDevice.AcquisitionBufferCount = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("EnablePacketResend" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                ' Convert.ToBoolean maps any nonzero number to True and parses "True"/"false" in
                ' any case. Text such as "yes" throws FormatException.
                m_LocalDevice.EnablePacketResend = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("PassCorruptFrames" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.PassCorruptFrames = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("ReadWriteAckTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.ReadWriteAckTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("ReadWriteRetryTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.ReadWriteRetryTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("GevControlTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.GevControlTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("GevControlRetryCount" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.GevControlRetryCount = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("Manifest Entry Selector" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                ' Uses the same spaced name as the read side, so both handlers must match one
                ' property spec name.
                m_LocalDevice.ManifestEntrySelector = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("EnableWireSharkMode" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_LocalDevice.EnableWireSharkMode = Convert.ToBoolean(e.Value)
            End If
        End If


    End Sub

End Class
End Namespace
