Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Friend Class TCP

    ''' <summary>
    ''' The first IPv4 address of a network interface that is up (not loopback); 127.0.0.1 when there is none.
    ''' </summary>
    Public Shared Function RetornaIPLocal() As String
        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If ni.OperationalStatus = OperationalStatus.Up AndAlso ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each endereco As UnicastIPAddressInformation In ni.GetIPProperties.UnicastAddresses
                    If endereco.Address.AddressFamily = AddressFamily.InterNetwork Then Return endereco.Address.ToString
                Next
            End If
        Next
        Return "127.0.0.1"
    End Function

End Class
