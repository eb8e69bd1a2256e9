' Stand-in for WMI's System.Management, which Mono does not implement. It holds only the members that
' the form calls, and answers win32_networkadapter and win32_networkadapterconfiguration from this
' machine's own network interfaces (System.Net.NetworkInformation and the kernel's sysfs). A scope
' that names another machine cannot be reached, as WMI cannot reach a machine that does not answer.
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices

Namespace System.Management

    ''' <summary>
    ''' Unlike the real System.Management, these classes hold only the members listed here.
    ''' </summary>
    Public Class ManagementScope
        Friend ReadOnly Host As String

        ''' <summary>A path such as "\\host\root\cimv2".</summary>
        Public Sub New(ByVal path As String)
            Host = path.TrimStart("\"c).Split("\"c)(0)
        End Sub

        ''' <summary>Only this machine answers; another one is unreachable, as WMI finds it.</summary>
        Friend Sub Connect()
            If Host = "." OrElse String.Equals(Host, "localhost", StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(Host, Dns.GetHostName(), StringComparison.OrdinalIgnoreCase) Then Return
            For Each oInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                For Each oAddress As UnicastIPAddressInformation In oInterface.GetIPProperties().UnicastAddresses
                    If oAddress.Address.ToString() = Host Then Return
                Next
            Next
            Throw New COMException("The RPC server is unavailable.", &H800706BA)
        End Sub
    End Class

    Public Class PropertyData
        Public ReadOnly IsArray As Boolean

        Friend Sub New(ByVal value As Object)
            IsArray = TypeOf value Is Array
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly sPath As String
        Private Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Scope As ManagementScope

        ''' <summary>A path such as "win32_networkadapterconfiguration.Index='N'".</summary>
        Public Sub New(ByVal path As String)
            sPath = path
        End Sub

        Friend Sub New(ByVal adapterValues As Dictionary(Of String, Object))
            Values = adapterValues
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                ' A property name that is missing from the dictionary throws KeyNotFoundException
                ' in this stub, where the real class throws ManagementException.
                Return Values(propertyName)
            End Get
        End Property

        Public ReadOnly Property Properties(ByVal propertyName As String) As PropertyData
            Get
                Return New PropertyData(Values(propertyName))
            End Get
        End Property

        ''' <summary>Reads the configuration of the interface whose index the path names.</summary>
        Public Sub [Get]()
            Scope?.Connect()
            Dim sIndex As String = sPath.Split("'"c)(1)
            For Each oInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If KernelValue(oInterface, "ifindex") = sIndex Then
                    Values = Configuration(oInterface)
                    Return
                End If
            Next
            ' An index that matches no interface throws COMException in this stub, where the real
            ' class raises ManagementException carrying the same not-found code.
            Throw New COMException("Not found", &H80041002)
        End Sub

        Private Shared Function Configuration(ByVal oInterface As NetworkInterface) As Dictionary(Of String, Object)
            Dim oProperties As IPInterfaceProperties = oInterface.GetIPProperties()
            Dim addresses As New List(Of String)
            Dim subnets As New List(Of String)
            For Each oAddress As UnicastIPAddressInformation In oProperties.UnicastAddresses
                addresses.Add(oAddress.Address.ToString())
                If oAddress.Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    subnets.Add(oAddress.IPv4Mask.ToString())
                End If
            Next
            Dim gateways As New List(Of String)
            For Each oGateway As GatewayIPAddressInformation In oProperties.GatewayAddresses
                gateways.Add(oGateway.Address.ToString())
            Next
            Dim macBytes As Byte() = oInterface.GetPhysicalAddress().GetAddressBytes()
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            values("description") = oInterface.Description
            values("ipaddress") = ArrayOrNothing(addresses)
            values("macaddress") = If(macBytes.Length = 0, Nothing, BitConverter.ToString(macBytes).Replace("-", ":"))
            values("dhcpenabled") = oProperties.GetIPv4Properties()?.IsDhcpEnabled
            values("dnshostname") = Dns.GetHostName()
            values("dnsdomain") = If(oProperties.DnsSuffix = "", Nothing, oProperties.DnsSuffix)
            values("ipsubnet") = ArrayOrNothing(subnets)
            values("defaultipgateway") = ArrayOrNothing(gateways)
            values("dhcpserver") = FirstOrNothing(oProperties.DhcpServerAddresses)
            values("winsprimaryserver") = FirstOrNothing(oProperties.WinsServersAddresses)
            values("DNSServerSearchOrder") = ArrayOrNothing(oProperties.DnsAddresses.Select(Function(a) a.ToString()).ToList())
            Return values
        End Function

        Private Shared Function ArrayOrNothing(ByVal items As List(Of String)) As String()
            Return If(items.Count = 0, Nothing, items.ToArray())
        End Function

        Private Shared Function FirstOrNothing(ByVal addresses As IPAddressCollection) As String
            Return If(addresses.Count = 0, Nothing, addresses(0).ToString())
        End Function

        ''' <summary>A file of the interface's folder in sysfs, such as "ifindex" or "device/uevent".</summary>
        Friend Shared Function KernelValue(ByVal oInterface As NetworkInterface, ByVal fileName As String) As String
            Dim sFile As String = "/sys/class/net/" & oInterface.Name & "/" & fileName
            Return If(File.Exists(sFile), File.ReadAllText(sFile).Trim(), Nothing)
        End Function
    End Class

    Public Class ManagementClass
        Public Scope As ManagementScope

        ''' <summary>Only win32_networkadapter is asked for.</summary>
        Public Sub New(ByVal path As String)
        End Sub

        ''' <summary>The instances of win32_networkadapter: one per interface of this machine.</summary>
        Public Function GetInstances() As List(Of ManagementObject)
            ' The constructor ignores its path, so every call answers the network interfaces
            ' whatever class was named. The List returned stands where the real class gives a
            ' ManagementObjectCollection.
            Scope?.Connect()
            Dim instances As New List(Of ManagementObject)
            For Each oInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                values("DeviceID") = ManagementObject.KernelValue(oInterface, "ifindex")
                values("adaptertype") = If(oInterface.NetworkInterfaceType = NetworkInterfaceType.Ethernet, "Ethernet 802.3", Nothing)
                values("manufacturer") = Nothing
                Dim sDevice As String = ManagementObject.KernelValue(oInterface, "device/uevent")
                If sDevice IsNot Nothing Then
                    For Each sLine As String In sDevice.Split(ControlChars.Lf)
                        If sLine.StartsWith("DRIVER=") Then values("manufacturer") = sLine.Substring(7)
                    Next
                End If
                instances.Add(New ManagementObject(values))
            Next
            Return instances
        End Function
    End Class
End Namespace
