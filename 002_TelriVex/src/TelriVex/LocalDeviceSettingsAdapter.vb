Imports Ralvavan.Windows.Forms

Namespace TelriVex
''' <summary>
''' Handlers for property bag value events. Each branch matches a property spec by exact name,
''' including the spaced "Manifest Entry Selector".
''' </summary>
Public Class LocalDeviceSettingsAdapter

    Public m_Camera As Elvimex_FactoryDotNET.CLocalDevice

    Public Sub New()

    End Sub

    Public Sub bag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' With no camera attached, e.Value is left as the grid supplied it.
        If (m_Camera Is Nothing) Then Exit Sub

        If ("EnableMulticasting" = e.Property.Name) Then
            e.Value = m_Camera.EnableMulticasting
        ElseIf ("MulticastIPAddress" = e.Property.Name) Then
            ' The address shows only while multicasting is on. Otherwise the row reads Nothing.
            If m_Camera.EnableMulticasting Then
                e.Value = m_Camera.MulticastIPAddress
            Else
                e.Value = Nothing
            End If
        ElseIf ("AcquisitionBufferCount" = e.Property.Name) Then
            e.Value = m_Camera.AcquisitionBufferCount
        ElseIf ("EnablePacketResend" = e.Property.Name) Then
            e.Value = m_Camera.EnablePacketResend
        ElseIf ("PassCorruptFrames" = e.Property.Name) Then
            e.Value = m_Camera.PassCorruptFrames
        ElseIf ("ReadWriteAckTimeout" = e.Property.Name) Then
            e.Value = m_Camera.ReadWriteAckTimeout
        ElseIf ("ReadWriteRetryTimeout" = e.Property.Name) Then
            e.Value = m_Camera.ReadWriteRetryTimeout
        ElseIf ("GevControlTimeout" = e.Property.Name) Then
            e.Value = m_Camera.GevControlTimeout

        ElseIf ("GevControlRetryCount" = e.Property.Name) Then
            e.Value = m_Camera.GevControlRetryCount
        ElseIf ("Manifest Entry Selector" = e.Property.Name) Then
            e.Value = m_Camera.ManifestEntrySelector
        ElseIf ("NumberOfResendsRequested" = e.Property.Name) Then
            ' This property has no branch in bag_SetValue, so grid edits to it are not written to
            ' the camera.
            e.Value = m_Camera.NumberOfResendsRequested
        ElseIf ("EnableWireSharkMode" = e.Property.Name) Then
            e.Value = m_Camera.EnableWireSharkMode
        End If

    End Sub

    ''' <summary>
    ''' A Nothing value is ignored for every property, and names without a branch are dropped.
    ''' </summary>
    Public Sub bag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        If (m_Camera Is Nothing) Then Exit Sub


        If ("EnableMulticasting" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.EnableMulticasting = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("MulticastIPAddress" = e.Property.Name) Then
            ' Written only if multicasting is already enabled on the camera, so it has to be
            ' turned on first. The value must convert to an unsigned 32-bit number;
            ' Convert.ToUInt32 throws for a dotted string, a negative value or anything above
            ' 4294967295.
            If (Not (e.Value Is Nothing) AndAlso m_Camera.EnableMulticasting) Then
                m_Camera.MulticastIPAddress = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("AcquisitionBufferCount" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.AcquisitionBufferCount = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("EnablePacketResend" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.EnablePacketResend = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("PassCorruptFrames" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.PassCorruptFrames = Convert.ToBoolean(e.Value)
            End If
        ElseIf ("ReadWriteAckTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.ReadWriteAckTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("ReadWriteRetryTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.ReadWriteRetryTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("GevControlTimeout" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.GevControlTimeout = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("GevControlRetryCount" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.GevControlRetryCount = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("Manifest Entry Selector" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.ManifestEntrySelector = Convert.ToUInt32(e.Value)
            End If
        ElseIf ("EnableWireSharkMode" = e.Property.Name) Then
            If (Not (e.Value Is Nothing)) Then
                m_Camera.EnableWireSharkMode = Convert.ToBoolean(e.Value)
            End If
        End If


    End Sub

End Class
End Namespace
