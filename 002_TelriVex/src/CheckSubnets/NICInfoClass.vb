' Keeps one network interface's name, address and mask, along with the network address computed
' from them once at construction. Only the name can change afterwards, so the stored subnet always
' matches the address and mask.
Imports System.Net
Imports System.Net.Sockets


Namespace CheckSubnets
    Class NICInfoClass
        Private _Name As String
        Private _IPAddress As IPAddress
        Private _SubnetMask As IPAddress
        Private _Subnet As IPAddress

        Public Sub New(ByVal name As String, ByVal ipAddress As IPAddress, ByVal subnetMask As IPAddress)
            _Name = name
            _IPAddress = ipAddress
            _SubnetMask = subnetMask

            Dim IPByte As Byte() = ipAddress.GetAddressBytes()
            Dim SubnetByte As Byte() = subnetMask.GetAddressBytes()
            Dim SubnetBytes As Byte() = New Byte(IPByte.Length - 1) {}

            For i As Integer = 0 To IPByte.Length - 1
                SubnetBytes(i) = IPByte(i) And SubnetByte(i)
            Next

            _Subnet = New IPAddress(SubnetBytes)
        End Sub
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public ReadOnly Property IpAddress() As IPAddress
            Get
                Return _IPAddress
            End Get
        End Property

        Public ReadOnly Property SubnetMask() As IPAddress
            Get
                Return _SubnetMask
            End Get
        End Property

        Public ReadOnly Property Subnet() As IPAddress
            Get
                Return _Subnet
            End Get
        End Property
    End Class

End Namespace
