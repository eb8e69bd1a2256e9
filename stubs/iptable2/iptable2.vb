' Stand-in for iptable2.exe, the helper that Get All starts: it writes this machine's ARP table, as the
' Linux kernel reports it in /proc/net/arp, to output.txt beside the program, one "address-MAC" line
' per entry, the MAC with colons.
Imports System.IO

Module IpTable2
    Sub Main()
        ' Started as ".../net48\iptable2.exe", the path's last separator is a backslash.
        Dim sFolder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\", "/"))
        Dim lines As New List(Of String)
        For Each sEntry As String In File.ReadAllLines("/proc/net/arp").Skip(1)
            Dim parts As String() = sEntry.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            lines.Add(parts(0) & "-" & parts(3))
        Next
        File.WriteAllLines(Path.Combine(sFolder, "output.txt"), lines)
    End Sub
End Module
