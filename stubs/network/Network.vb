' Stand-in for the outside "network" library that PackeSta used on the phone. The interface
' counters hand on to System.Net.NetworkInformation, so they are this machine's real counters.
Namespace network

    ''' <summary>IANA interface type numbers, as the phone's library reports them.</summary>
    Public Enum InterfaceType
        Other = 1
        Ethernet = 6
        Ppp = 23
        Loopback = 24
    End Enum

    Public Class NetworkInterface
        Private ReadOnly nic As System.Net.NetworkInformation.NetworkInterface

        Private Sub New(ByVal nic As System.Net.NetworkInformation.NetworkInterface)
            Me.nic = nic
        End Sub

        Public Shared Function GetAllNetworkInterfaces() As NetworkInterface()
            Return Array.ConvertAll(System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces(), Function(n) New NetworkInterface(n))
        End Function

        Public Function GetIPInterfaceProperties() As IPInterfaceProperties
            Return New IPInterfaceProperties(nic)
        End Function
    End Class

    Public Class IPInterfaceProperties
        Private ReadOnly nic As System.Net.NetworkInformation.NetworkInterface

        Friend Sub New(ByVal nic As System.Net.NetworkInformation.NetworkInterface)
            Me.nic = nic
        End Sub

        Public Function GetIPInterfaceStatistics() As IPInterfaceStatistics
            Return New IPInterfaceStatistics(nic)
        End Function
    End Class

    ''' <summary>The counters as they stand when the statistics are taken.</summary>
    Public Class IPInterfaceStatistics
        Public ReadOnly BytesReceived As Long
        Public ReadOnly BytesSent As Long
        Public ReadOnly TypeOfInterface As InterfaceType

        Friend Sub New(ByVal nic As System.Net.NetworkInformation.NetworkInterface)
            Dim stats As System.Net.NetworkInformation.IPv4InterfaceStatistics = nic.GetIPv4Statistics()
            BytesReceived = stats.BytesReceived
            BytesSent = stats.BytesSent
            TypeOfInterface = CType(nic.NetworkInterfaceType, InterfaceType)
        End Sub
    End Class

End Namespace
