Namespace TelriVex
''' <summary>
''' Helpers the main form calls unqualified.
''' </summary>
Public Module MiscFuncs
    ''' <summary>
    ''' True when two network interfaces of this machine have IPv4 addresses in the same subnet.
    ''' </summary>
    Public Function CheckForSubnetConflict() As Boolean
        ' Entries are added once per IPv4 address, so an adapter with two addresses adds two
        ' entries.
        Dim nics As New List(Of NICInfoClass)
        For Each adapter As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            ' Only adapters that are up and not loopback are considered.
            If adapter.OperationalStatus = OperationalStatus.Up AndAlso adapter.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each address As UnicastIPAddressInformation In adapter.GetIPProperties().UnicastAddresses
                    ' IPv6 addresses and addresses without an IPv4 mask are skipped.
                    If address.Address.AddressFamily = AddressFamily.InterNetwork AndAlso address.IPv4Mask IsNot Nothing Then
                        nics.Add(New NICInfoClass(adapter.Name, address.Address, address.IPv4Mask))
                    End If
                Next
            End If
        Next
        Return CheckForSubnetConflict(nics)
    End Function

    Friend Function CheckForSubnetConflict(ByVal nics As List(Of NICInfoClass)) As Boolean
        ' Each unordered pair is checked once because j starts after i. Three entries give the
        ' pairs (0,1), (0,2) and (1,2), and an empty or single-entry list returns False.
        For i As Integer = 0 To nics.Count - 1
            For j As Integer = i + 1 To nics.Count - 1
                ' Entries with the same adapter name never conflict with each other.
                If nics(i).Name <> nics(j).Name AndAlso nics(i).Subnet.Equals(nics(j).Subnet) AndAlso nics(i).SubnetMask.Equals(nics(j).SubnetMask) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
End Module
End Namespace
