' Lists the local network interfaces and nearby hosts with their MAC addresses in a grid, and
' shows WMI adapter details for a host typed into TextBox1. Button1 runs a helper program and then
' starts BackgroundWorker1. That worker reports each interface, and each address it probes, as a
' "?"-delimited string, and the progress handler splits each string into a grid row. When the
' worker completes, rows are added from output.txt and the rows that hold an address are coloured.
' Button3 starts BackgroundWorker2, which reads adapter configuration over WMI and shows it in
' rtbDetails. Remote MAC lookups go through SendARP, given an IPv4 address packed into an Int32 by
' IPv4AddressBytesToInteger.
Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.IO
Imports System.Text

Public Class MACAddresses
    ''' <summary>
    ''' P/Invoke of the Win32 SendARP call. It returns 0 on success, and GetMACAddressFromARP treats
    ''' any other value as a failure. PhyAddrLen passes in the size of pMacAddr and comes back with
    ''' the number of bytes written.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("iphlpapi.dll", _
     ExactSpelling:=True)> _
    Public Shared Function SendARP(ByVal DestIP As Int32, _
       ByVal SrcIP As Int32, <Out()> ByVal pMacAddr() As Byte, _
       ByRef PhyAddrLen As Int32) As Int32
    End Function

    Const MAXLEN_PHYSADDR As Integer = 8

    ''' <summary>
    ''' Sequential layout makes the five Integer fields marshal in declaration order, each as a
    ''' 32-bit value.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class MIB_TCPROW
        ''' <summary>
        ''' values from MIB_TCP_STATE
        ''' </summary>
        Public dwState As Integer
        ''' <summary>
        ''' local IPV4 address
        ''' </summary>
        Public dwLocalAddr As Integer
        ''' <summary>
        ''' local port (in network byte order)
        ''' </summary>
        Public dwLocalPort As Integer
        ''' <summary>
        ''' remote IPV4 address
        ''' </summary>
        Public dwRemoteAddr As Integer
        ''' <summary>
        ''' remote port (in network byte order)
        ''' </summary>
        Public dwRemotePort As Integer
    End Class


    ''' <summary>
    ''' One ARP table row. dwPhysAddr is marshalled as an inline array of SizeConst bytes, and
    ''' dwPhysAddrLen says how many of them hold the address.
    ''' </summary>
    Public Structure MIB_IPNETROW
        <MarshalAs(UnmanagedType.U4)> Public dwIndex As Integer
        <MarshalAs(UnmanagedType.U4)> Public dwPhysAddrLen As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public dwPhysAddr As Byte()
        <MarshalAs(UnmanagedType.U4)> Public dwAddr As Integer
        <MarshalAs(UnmanagedType.U4)> Public dwType As Integer
    End Structure



    ''' <summary>
    ''' 122 is the Win32 code for a buffer smaller than the data, which GetIpNetTable returns when
    ''' pdwSize is too small.
    ''' </summary>
    Private Const ERROR_INSUFFICIENT_BUFFER As Integer = 122
    Private Declare Function GetIpNetTable Lib "Iphlpapi" (pIpNetTable As IntPtr, ByRef pdwSize As Integer, ByVal bOrder As Boolean) As Integer


    ''' <summary>
    ''' Writes each byte as two uppercase hex digits followed by "-", then removes the last dash, so
    ''' {&amp;H0A, &amp;H1B} becomes "0A-1B". An empty array makes Remove get index -1 and throw.
    ''' </summary>
    Private Function ConvertMacToString(ByVal bArray As Byte()) As String
        Dim sBuffer As New StringBuilder
        For Each bPart As Byte In bArray
            sBuffer.Append(bPart.ToString("X").PadLeft(2, "0") & "-")
        Next
        Return sBuffer.Remove(sBuffer.Length - 1, 1).ToString()
    End Function

    ''' <summary>
    ''' BitConverter.GetBytes returns the bytes in machine order, which is little-endian on x86. On
    ''' such a machine a value packed by IPv4AddressBytesToInteger comes back in its original dotted
    ''' order.
    ''' </summary>
    Private Function GetIpFromLong(ByRef lngIPAddress As Integer) As String
        Dim bIP As Byte() = System.BitConverter.GetBytes(lngIPAddress)
        Return ConvertAddressToString(bIP)
    End Function

    Private Function ConvertAddressToString(ByVal bArray As Byte()) As String
        Dim sBuffer As String = String.Empty
        For Each bPart As Byte In bArray
            sBuffer &= bPart.ToString() & "."
        Next
        Return sBuffer.Remove(sBuffer.Length - 1, 1)
    End Function


    Public Function IPv4AddressBytesToInteger(ByVal ipaAddress As System.Net.IPAddress) As Integer
        Dim bytes As Byte() = Nothing
        If Not ipaAddress Is Nothing AndAlso ipaAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
            bytes = ipaAddress.GetAddressBytes()
            ' A last octet of 128 or more shifts into the sign bit and gives a negative Integer,
            ' but the bit pattern stays the same. The lower terms add to at most &HFFFFFF, so the
            ' sum cannot overflow.
            Return CInt(bytes(0)) + (CInt(bytes(1)) << 8) + (CInt(bytes(2)) << 16) + _
              (CInt(bytes(3)) << 24)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Resolves sName, sends an ARP request for each address it gets back, and formats the six
    ''' returned bytes. Only the last address's result is kept. A name with no addresses returns an
    ''' empty string, and a failed resolution throws to the caller.
    ''' </summary>
    Public Function GetMacAddress(ByVal sName As String) As String
        Dim flagsArray As String() 'this string array will hold the data to display
        Dim macAddress As String = String.Empty
        Dim remoteAddress As IPAddress
        Dim addresses As IPAddress()
        Dim ipInfo As IPHostEntry = Nothing

        ipInfo = Dns.GetHostByName(sName)
        addresses = ipInfo.AddressList
        flagsArray = New [String](3) {}
        For Each remoteAddress In addresses
            flagsArray(1) = remoteAddress.ToString
            ' The buffer starts as six zero bytes, and those zeros are what gets formatted if
            ' SendARP leaves the buffer unchanged. The SendARP return value is not checked.
            Dim macAddr As Byte() = New Byte(5) {}
            Dim macAddrLen As Integer = macAddr.Length
            ' An IPv6 entry packs to 0 here.
            Dim retValue As Integer = SendARP(IPv4AddressBytesToInteger(remoteAddress), 0, macAddr, macAddrLen)
            ' BitConverter.ToString gives uppercase pairs joined by dashes, for example
            ' "00-1A-2B-3C-4D-5E".
            Dim strMACAddress As String = System.BitConverter.ToString(macAddr, 0, 6)
            flagsArray(2) = strMACAddress
            macAddress = strMACAddress

        Next

        Return macAddress
    End Function

    ''' <summary>
    ''' iptable2.exe has written output.txt before the worker starts, so the completed handler
    ''' reads this run's table from the same folder.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A click while the worker is still busy from an earlier click is ignored.
        If BackgroundWorker1.IsBusy Then Return
        ' Rows from the previous run are cleared before new ones arrive from ProgressChanged and
        ' RunWorkerCompleted.
        DataGridView1.Rows.Clear()
        'show progress bar animation
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ' MarqueeAnimationSpeed is the delay in milliseconds between marquee animation steps.
        ProgressBar1.MarqueeAnimationSpeed = 10
        'start the background worker
        'Using iptable2
        System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath & "\iptable2.exe").WaitForExit()
        BackgroundWorker1.RunWorkerAsync()
    End Sub


    ''' <summary>
    ''' Runs on a worker thread, so it only reports strings and never touches the grid. Each string
    ''' has seven "?"-separated fields in grid column order: host, interface name, description,
    ''' IPv4, MAC, type and gateway. Probe rows fill only index 3 with the address and index 4 with
    ''' the MAC, and put "-" everywhere else. ReportProgress requires the worker's
    ''' WorkerReportsProgress to be True.
    ''' </summary>
    Private Sub backgroundWorker1_DoWork(ByVal sender As Object, _
      ByVal e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        Dim LocalMac As String
        Dim DescLocalIP As String
        Dim Gateway As String
        Dim iAddressCount As Integer


        ' Any exception that reaches this Catch ends the enumeration with no message. The worker
        ' then completes with e.Error set to Nothing, and the completed handler still loads
        ' output.txt.
        Try
            ' Enumerate all network interfaces on the local machine.
            For Each oInterface As System.Net.NetworkInformation.NetworkInterface In _
                System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()

                ' The host entry is looked up again for each interface, and the result is the same
                ' every time. So LocalIP ends up the same for all interfaces: the last IPv4
                ' address in the machine's own DNS entry.
                Dim DNSName As String = DNS.GetHostName()
                Dim IPInfo As IPHostEntry = DNS.GetHostEntry(DNSName)
                Dim IPList As IPAddress() = IPInfo.AddressList

                Dim LocalIP As String = ""
                Gateway = ""

                Try
                    ' Indexing GatewayAddresses(0) throws when the interface has no gateway, and
                    ' the Catch turns that into an empty Gateway. Only an IPv4 first gateway is
                    ' kept.
                    If oInterface.GetIPProperties.GatewayAddresses(0).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        Gateway = oInterface.GetIPProperties.GatewayAddresses(0).Address.ToString
                    End If
                Catch ex As Exception
                    Gateway = ""
                End Try


                ' Every IPv4 entry overwrites LocalIP, so the last one in the list wins.
                For iAddressCount = 0 To IPList.Length - 1
                    If IPList(iAddressCount).AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        LocalIP = IPList(iAddressCount).ToString
                    End If
                Next

                ' PhysicalAddress.ToString gives uppercase hex with no separators, such as
                ' "001A2B3C4D5E". An interface with no hardware address, such as loopback, gives
                ' an empty string.
                LocalMac = oInterface.GetPhysicalAddress().ToString()

                If LocalMac <> "" Then
                    Dim chars As Char() = LocalMac.ToCharArray()
                    ' Each byte gives two hex digits, so the length is even. For 12 characters the
                    ' upper bound is 6, so the array has seven slots. The loop fills slots 0 to 5
                    ' with "00-", "1A-" and so on. Slot 6 stays Nothing and joins as empty, and
                    ' the final Substring drops the trailing dash to give "00-1A-2B-3C-4D-5E".
                    Dim strMacArray(chars.Length / 2) As String
                    Dim x As Integer = 0
                    For i = 0 To chars.Length - 1 Step 2
                        strMacArray(x) = chars(i).ToString & chars(i + 1).ToString & "-"
                        x += 1
                    Next
                    LocalMac = ""
                    For Each value In strMacArray
                        LocalMac = LocalMac + value
                    Next
                    LocalMac = LocalMac.Substring(0, LocalMac.Length - 1)
                End If

                ' Display information for operational network interfaces.
                If oInterface.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up And _
                   (Not oInterface.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Loopback) And _
                   (Not oInterface.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Unknown) Then
                    ' Only interfaces that are up and are neither loopback nor Unknown show
                    ' LocalIP. Every other interface gets "-" in the IP column, and that "-" keeps
                    ' the row uncoloured because the colouring needs more than one character.
                    DescLocalIP = DNSName & "?" & _
                                        oInterface.Name & "?" & _
                                        oInterface.Description & "?" & _
                                        LocalIP & "?" & _
                                        LocalMac & "?" _
                                         & oInterface.NetworkInterfaceType.ToString() & "?" & _
                                         Gateway

                Else
                    DescLocalIP = DNSName & "?" & _
                                        oInterface.Name & "?" & _
                                        oInterface.Description & _
                                        "?-?" & LocalMac & _
                                        "?" & oInterface.NetworkInterfaceType.ToString() & _
                                        "?" & Gateway
                End If


                ' The interface row is always reported, whether or not any of the probes below
                ' succeed.
                worker.ReportProgress(0, DescLocalIP)
                'to get default gateway 
                Try
                    If (Gateway <> "" And Gateway <> "0.0.0.0") Then
                        DescLocalIP = "-?-?-?" & Gateway & "?" & _
                                       GetMacAddress(Gateway) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception
                End Try


                Try
                    ' Each probe has its own Try, so a missing collection index (fewer addresses
                    ' than the index) or a failed lookup skips just that one row. Only IPv4
                    ' addresses are probed; the AddressFamily test drops every other family.
                    If oInterface.GetIPProperties.UnicastAddresses(1).Address.ToString <> "" And oInterface.GetIPProperties.UnicastAddresses(1).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.UnicastAddresses(1).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.UnicastAddresses(1).Address.ToString & "?" & _
                                       GetMacAddress(oInterface.GetIPProperties.UnicastAddresses(1).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If oInterface.GetIPProperties.UnicastAddresses(0).Address.ToString <> "" And oInterface.GetIPProperties.UnicastAddresses(0).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.UnicastAddresses(0).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.UnicastAddresses(0).Address.ToString & "?" & _
                                       GetMacAddress(oInterface.GetIPProperties.UnicastAddresses(0).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' The first four multicast addresses are probed one by one in the same way: a
                    ' row is reported only when the entry exists, is IPv4 and is not 0.0.0.0.
                    If oInterface.GetIPProperties.MulticastAddresses(0).Address.ToString <> "" And oInterface.GetIPProperties.MulticastAddresses(0).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.MulticastAddresses(0).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.MulticastAddresses(0).Address.ToString & "?" & _
                           GetMacAddress(oInterface.GetIPProperties.MulticastAddresses(0).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If oInterface.GetIPProperties.MulticastAddresses(1).Address.ToString <> "" And oInterface.GetIPProperties.MulticastAddresses(1).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.MulticastAddresses(1).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.MulticastAddresses(1).Address.ToString & "?" & _
                           GetMacAddress(oInterface.GetIPProperties.MulticastAddresses(1).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If oInterface.GetIPProperties.MulticastAddresses(2).Address.ToString <> "" And oInterface.GetIPProperties.MulticastAddresses(2).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.MulticastAddresses(2).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.MulticastAddresses(2).Address.ToString & "?" & _
                           GetMacAddress(oInterface.GetIPProperties.MulticastAddresses(2).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If oInterface.GetIPProperties.MulticastAddresses(3).Address.ToString <> "" And oInterface.GetIPProperties.MulticastAddresses(3).Address.ToString <> "0.0.0.0" _
                        And oInterface.GetIPProperties.MulticastAddresses(3).Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        DescLocalIP = "-?-?-?" & oInterface.GetIPProperties.MulticastAddresses(3).Address.ToString & "?" & _
                           GetMacAddress(oInterface.GetIPProperties.MulticastAddresses(3).Address.ToString) & "?-?-"
                        worker.ReportProgress(0, DescLocalIP)
                    End If
                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dns.GetHostEntry throws when the name cannot be resolved, so callers have to handle that.
    ''' </summary>
    Public Shared Function GetHostname(ByVal computerName As String) As String

        Return System.Net.Dns.GetHostEntry(computerName).HostName

    End Function
    ''' <summary>
    ''' Uses the first entry of the address list.
    ''' </summary>
    Public Shared Function GetIP(ByVal computerName As String) As String

        ' If the resolved list is empty, AddressList(0) throws.
        Return System.Net.Dns.GetHostEntry(computerName).AddressList(0).ToString()

    End Function

    ''' <summary>
    ''' Runs on the UI thread once DoWork has finished, so every row DoWork reported through
    ''' ProgressChanged is already in the grid before the output.txt rows are appended.
    ''' </summary>
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, _
      ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If Not e.Cancelled Then
            'write all the details into the datagrid and set row color
            Dim strAllRows() As String = File.ReadAllLines(System.Windows.Forms.Application.StartupPath & "\output.txt")
            For i = 0 To strAllRows.Length - 1
                Dim str As String = strAllRows(i)
                ' Each line of output.txt is split on "-". The first part is shown as the address
                ' and the second as the MAC. Only lines whose first part contains "192." are
                ' added, and such a line must contain a "-" or lineParts(1) does not exist.
                Dim lineParts() As String = str.Split("-")
                If lineParts(0).Contains("192.") Then
                    Dim rowText As String = _
                    "-?-?-?" & lineParts(0) & "?" & _
                    lineParts(1) & "?-?-"
                    Dim rowValues() As String = rowText.Split("?")
                    DataGridView1.Rows.Add(rowValues)
                End If
            Next
            ' Rows whose address cell (index 3) holds more than one character are coloured.
            ' Interface rows that show "-" in that cell stay uncoloured.
            For Each row As DataGridViewRow In DataGridView1.Rows
                If row.Cells(3).Value.ToString.Length > 1 Then
                    row.DefaultCellStyle.BackColor = Color.GreenYellow
                End If
            Next

            ' Switching to Continuous and filling the bar shows that the run is finished. A
            ' cancelled run skips this, and the bar stays in marquee style.
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = ProgressBar1.Maximum
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call. Every string DoWork builds splits into
    ''' exactly seven parts, but only while no interface name or description contains "?". A string
    ''' with fewer parts would throw at the indexing below.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, _
      ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim sTempText As String = CType(e.UserState, String)

        Dim splitArray() As String = sTempText.Split("?")
        Dim row() As String = New String() {splitArray(0), splitArray(1), splitArray(2), splitArray(3), splitArray(4), splitArray(5), splitArray(6)}
        DataGridView1.Rows.Add(row)

        ' The whole grid is recoloured after every report, which catches each newly added row.
        For Each rw As DataGridViewRow In DataGridView1.Rows
            If rw.Cells(3).Value.ToString.Length > 1 Then
                rw.DefaultCellStyle.BackColor = Color.GreenYellow
            End If
        Next

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        DataGridView1.Rows.Clear()
        'show progress bar animation
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 10
        'start the background worker
        BackgroundWorker2.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' WMI property names of the adapter configuration that GetDetails and GetLocalDetails print,
    ''' in this order. The list is filled in Load, which happens before any worker can run.
    ''' </summary>
    Dim Fields As New List(Of String)
    Private Sub MACAddresses_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Fields.AddRange(New String() { _
          "description", _
          "ipaddress", _
          "macaddress", _
          "dhcpenabled", _
          "dnshostname", _
          "dnsdomain", _
          "ipsubnet", _
          "defaultipgateway", _
          "dhcpserver", _
          "winsprimaryserver", _
          "DNSServerSearchOrder"})
    End Sub
    ''' <summary>
    ''' Enumerates the adapters on the machine named in TextBox1. Adapters of type "Ethernet 802.3"
    ''' whose manufacturer is not "Microsoft" get their configuration formatted by GetDetails. Each
    ''' report replaces the rtbDetails text, so the last matching adapter's details stay on screen.
    ''' </summary>
    Private Sub backgroundWorker2_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        Dim oClass As New ManagementClass("win32_networkadapter")
        ' A TextBox1 value of "PC01" gives the scope path "\\PC01\root\cimv2".
        Dim oScope As New ManagementScope("\\" & _
        TextBox1.Text & "\root\cimv2")
        oClass.Scope = oScope

        ' An exception from GetInstances itself, such as an unreachable host, is not caught here.
        ' It ends DoWork with e.Error set, and the completed handler then shows the message.
        For Each oObj As ManagementObject In oClass.GetInstances()
            Try
                ' A property that is Nothing, such as a missing adaptertype, throws on ToString
                ' and lands in the Catch below.
                If oObj("adaptertype").ToString() = "Ethernet 802.3" AndAlso _
                   oObj("manufacturer").ToString() <> "Microsoft" Then
                    ' An adapter's DeviceID matches the Index key of its configuration object, so
                    ' the object path becomes
                    ' win32_networkadapterconfiguration.Index='<DeviceID>'.
                    worker.ReportProgress(0, GetDetails("win32_networkadapterconfiguration.Index", oObj("DeviceID").ToString()))

                End If
            Catch ex As Exception
                ' When reading an adapter fails, the text falls back to the dashed MAC that
                ' GetMacAddress returns for the host. If that call also throws, DoWork ends with
                ' e.Error set.
                worker.ReportProgress(0, GetMacAddress(TextBox1.Text))
            End Try
        Next
    End Sub

    ''' <summary>
    ''' A completed run that is cancelled or has an error leaves the bar in marquee style and shows
    ''' the message instead.
    ''' </summary>
    Private Sub backgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        If Not e.Cancelled AndAlso e.Error Is Nothing Then
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = ProgressBar1.Maximum
        Else
            MessageBox.Show("Can not resolve the Host Name or Address. Is this resource protected?")
        End If
    End Sub
    Private Sub backgroundWorker2_ProgressChanged(ByVal sender As Object, _
     ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        rtbDetails.Text = CType(e.UserState, String)

    End Sub
    ''' <summary>
    ''' Sends one ping with a 1000 ms timeout. Ping.Send throws for a name that cannot be resolved,
    ''' and that exception goes to the caller instead of returning False.
    ''' </summary>
    Private Shared Function IsHostAccessible(ByVal hostNameOrAddress As String) As Boolean
        Dim ping As New System.Net.NetworkInformation.Ping()
        Dim reply As System.Net.NetworkInformation.PingReply = ping.Send(hostNameOrAddress, 1000)

        Return (reply.Status = System.Net.NetworkInformation.IPStatus.Success)
    End Function
    ''' <summary>
    ''' Pings the host, resolves it, and sends an ARP request for the first address. A failure at
    ''' any of the three steps returns Nothing. A successful call gives six lowercase pairs joined
    ''' by colons, such as "00:1a:2b:3c:4d:5e".
    ''' </summary>
    Private Function GetMACAddressFromARP(ByVal hostNameOrAddress As String) As String
        If Not IsHostAccessible(hostNameOrAddress) Then
            ' Error: Host is not accessible
            Return Nothing
        End If


        Dim ipInfo As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(hostNameOrAddress)

        If ipInfo.AddressList.Length = 0 Then
            ' Error: no network adapter is configured for this host
            Return Nothing
        End If

        Dim macAddressBytes As Byte() = New Byte(5) {}
        Dim macAddressBytesLength As UInt32 = CUInt(macAddressBytes.Length)

        Dim retValue As Integer = SendARP(IPv4AddressBytesToInteger(ipInfo.AddressList(0)), 0, macAddressBytes, macAddressBytesLength)

        If retValue <> 0 Then
            ' Error: something went wrong.
            Return Nothing
        End If

        Dim macAddressString As New StringBuilder

        ' All six buffer bytes are formatted, whatever length SendARP reports back.
        For i As Integer = 0 To macAddressBytes.Length - 1
            If macAddressString.Length > 0 Then macAddressString.Append(":")
            macAddressString.AppendFormat("{0:x2}", macAddressBytes(i))
        Next i


        Return macAddressString.ToString()
    End Function

    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentRow Is Nothing Then Return
        ' A cell whose Value is Nothing throws at ToString while this array is being filled,
        ' before the MAC copy below.
        Dim row(DataGridView1.CurrentRow.Cells.Count + 1) As String
        For i = 0 To DataGridView1.CurrentRow.Cells.Count - 1
            row(i) = DataGridView1.CurrentRow.Cells(i).Value.ToString()
        Next
        ' Always copies the MAC column (index 4). Clipboard.SetText rejects empty text, so a row
        ' without a MAC, such as the loopback's, copies nothing.
        If CStr(DataGridView1.CurrentRow.Cells(4).Value) = "" Then Return
        Clipboard.SetText(CStr(DataGridView1.CurrentRow.Cells(4).Value))

    End Sub

    ''' <summary>
    ''' Writes the column names as a header line and then one comma-separated line per grid row.
    ''' Cell values are written as they are, with no quoting.
    ''' </summary>
    Private Sub SaveToCSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToCSVToolStripMenuItem.Click
        ' Make sure it adds a "CSV" extension if the user provides 
        ' a filename without an extension.
        Me.SaveFileDialog1.AddExtension = True
        ' Make sure the filter is set to CSV.
        Me.SaveFileDialog1.Filter = "Text files (*.csv)|*.csv|All files|*.*"

        ' If the user clicks on the OK button in the SaveFileDialog then ..
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Start writing values to a file.

            ' Headers
            Dim strData As String = ""

            For Each dc As DataGridViewColumn In DataGridView1.Columns
                strData &= dc.Name & ","
            Next
            strData = strData.Substring(0, strData.Length - 1) & _
                Environment.NewLine

            ' Data
            For Each dr As DataGridViewRow In DataGridView1.Rows
                For Each dc As DataGridViewCell In dr.Cells
                    ' Cells with no value are skipped entirely, so such a row has fewer fields
                    ' than the header.
                    If dc.Value Is Nothing = False Then
                        strData &= dc.Value.ToString & ","
                    End If
                Next

                strData &= Environment.NewLine
            Next

            ' Each row ends in a comma plus a newline, so cutting the newline's length plus one
            ' character drops the final newline and the last row's trailing comma before one
            ' newline is added back. For example "...,Gateway," followed by a newline becomes
            ' "...,Gateway" followed by a newline. This assumes at least one row was written.
            strData = strData.Substring(0, strData.Length - Environment.NewLine.Length - 1) & _
                Environment.NewLine

            ' A StreamWriter created from a path replaces any existing file and writes UTF-8.
            Dim sw As New StreamWriter(SaveFileDialog1.FileName)

            sw.Write(strData)
            sw.Close()
        End If
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' A click while the worker is still busy from an earlier click is ignored.
        If BackgroundWorker2.IsBusy Then Return
        ' The text box is cleared before the run, so each report's replacement of the text shows
        ' only the current host.
        rtbDetails.Clear()
        ' The host text becomes part of the WMI scope path used by BackgroundWorker2 and
        ' GetDetails, so it cannot be empty.
        If Me.TextBox1.Text <> "" Then
            ProgressBar1.Style = ProgressBarStyle.Marquee
            ProgressBar1.MarqueeAnimationSpeed = 10
            'start the background worker
            BackgroundWorker2.RunWorkerAsync()
        Else
            MessageBox.Show("Please enter an IP or Host")
        End If

    End Sub

    'GET DEVICE DETAILS
    Private Function GetDetails(ByVal WmiClause As String, _
       ByVal Instance As String) As String
        ' Builds an object path such as win32_networkadapterconfiguration.Index='7'. Get() fetches
        ' that object from the host's scope and throws if it is not found, and that exception goes
        ' to DoWork's Catch.
        Dim oObj As New ManagementObject( _
          WmiClause & "='" & Instance & "'")
        Dim oScope As New ManagementScope("\\" & _
        TextBox1.Text & "\root\cimv2")
        oObj.Scope = oScope
        oObj.Get()

        Dim sBuffer As New StringBuilder

        sBuffer.Append("Device ID: " & Instance & ControlChars.CrLf)

        For Each sField As String In Fields
            Try
                ' Array properties are joined with spaces, which gives lines like "ipaddress: a
                ' b". A null value, or an array that is not a String array, throws here. The empty
                ' Catch then leaves that field's line out without ending the loop over Fields.
                If oObj.Properties(sField).IsArray Then
                    sBuffer.Append(sField & ": " &
                      GetArrayValue(DirectCast(oObj(sField), String())) & ControlChars.CrLf)
                Else
                    sBuffer.Append(sField & ": " & oObj(sField).ToString & ControlChars.CrLf)
                End If
            Catch
            End Try
        Next

        ' The trailing blank line separates this block from any text that follows it.
        sBuffer.Append(ControlChars.CrLf)

        Return sBuffer.ToString()
    End Function
    Private Function GetLocalDetails(ByVal WmiClause As String, _
       ByVal Instance As String) As String
        Dim oObj As New ManagementObject( _
          WmiClause & "='" & Instance & "'")
        ' Same as GetDetails but with this machine's scope path instead of the entered host's.
        Dim oScope As New ManagementScope("\\.\root\cimv2")
        oObj.Scope = oScope
        ' The "." host in the path means this machine, so no remote connection is needed.
        oObj.Get()

        Dim sBuffer As New StringBuilder

        sBuffer.Append("Device ID: " & Instance & ControlChars.CrLf)

        For Each sField As String In Fields
            Try
                If oObj.Properties(sField).IsArray Then
                    sBuffer.Append(sField & ": " &
                      GetArrayValue(DirectCast(oObj(sField), String())) & ControlChars.CrLf)
                Else
                    sBuffer.Append(sField & ": " & oObj(sField).ToString & ControlChars.CrLf)
                End If
            Catch
            End Try
        Next

        sBuffer.Append(ControlChars.CrLf)

        Return sBuffer.ToString()
    End Function
    ''' <summary>
    ''' Appends each value with a trailing space, then trims the spaces from the end: {"a","b"}
    ''' gives "a b", and an empty array gives an empty string.
    ''' </summary>
    Private Function GetArrayValue(ByVal PropVal As String()) As String
        Dim sBuffer As New StringBuilder
        For Each sVal As String In PropVal
            sBuffer.Append(sVal & " ")
        Next
        Return sBuffer.ToString().TrimEnd(" ")
    End Function

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        ' The empty check keeps Clipboard.SetText from ever being given empty text.
        If Me.rtbDetails.Text <> "" Then
            Clipboard.SetText(rtbDetails.Text)
        Else
            MessageBox.Show("Text is empty")
        End If
    End Sub
    ''' <summary>
    ''' Same dash insertion as in DoWork: "AABBCC" becomes "AA-BB-CC". An empty string is returned
    ''' unchanged. The input needs an even length, because with an odd length chars(i + 1) indexes
    ''' past the end and throws.
    ''' </summary>
    Public Function convMac(ByVal s As String) As String
        Dim macAddress = s
        If Not (macAddress = "") Then
            Dim chars As Char() = macAddress.ToCharArray()
            Dim strMacArray(chars.Length / 2) As String
            Dim x As Integer = 0
            For i = 0 To chars.Length - 1 Step 2
                strMacArray(x) = chars(i).ToString & chars(i + 1).ToString & "-"
                x += 1
            Next
            macAddress = ""
            For Each value In strMacArray
                macAddress = macAddress + value
            Next
            macAddress = macAddress.Substring(0, macAddress.Length - 1)
            Return macAddress
        End If
        Return macAddress
    End Function

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)

    End Sub
End Class
