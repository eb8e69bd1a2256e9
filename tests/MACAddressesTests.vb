Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports WindowsApplication1

''' <summary>
''' The jobs through the form as the program creates it. They need a display (Xvfb) and run one
''' after another, as they share the clipboard and the program's folder.
''' </summary>
Public Class MACAddressesTests
    Implements IDisposable

    ' Mono takes Application.StartupPath from the first command-line argument, here the test host's.
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    Private ReadOnly form As MACAddresses
    ''' <summary>
    ''' This timer drives AnswerDialog. A modal dialog blocks the click that opened it until the
    ''' dialog closes, so the answer has to come from a tick that the dialog's own message loop
    ''' handles.
    ''' </summary>
    Private ReadOnly timer As New Timer With {.Interval = 200}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with its own freshly shown
    ''' form.
    ''' </summary>
    Public Sub New()
        ' As when the program is started: its folder holds iptable2.exe and output.txt.
        mono_runtime_set_main_args(1, {GetType(MACAddresses).Assembly.Location})
        form = New MACAddresses()
        form.Show()
        ' Show raises Load at once, but messages posted meanwhile, such as Shown, run only when
        ' pumped here.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test, removing that test's timer handler together with its form.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        form.Dispose()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Only the form's direct children are searched by name. A name that is not found gives
        ' Nothing, and a control of another type throws InvalidCastException.
        Return DirectCast(form.Controls(name), T)
    End Function

    Private Function Grid() As DataGridView
        Return Find(Of DataGridView)("DataGridView1")
    End Function

    Private Sub ClickFileMenu(ByVal name As String)
        ' Menu items are not in the form's Controls, so they are reached through the File item's
        ' drop-down.
        Dim file = DirectCast(Find(Of MenuStrip)("MenuStrip1").Items("FileToolStripMenuItem"), ToolStripMenuItem)
        file.DropDownItems(name).PerformClick()
    End Sub

    ''' <summary>Lets the form handle its messages until the condition holds, for at most a minute.</summary>
    Private Sub WaitUntil(ByVal condition As Func(Of Boolean))
        ' The deadline keeps a handler that never finishes from hanging the run. The loop then
        ' just ends, and the test's asserts report what is missing.
        Dim deadline As Date = Date.Now.AddSeconds(60)
        While Not condition() AndAlso Date.Now < deadline
            Application.DoEvents()
            ' The 20 ms pause between pumps keeps the loop from spinning while a worker runs on
            ' another thread.
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Waits until a worker's completed handler fills the bar.</summary>
    Private Sub WaitForWorker()
        ' This relies on the bar reaching 100 only when a job's completed handler runs.
        WaitUntil(Function() Find(Of ProgressBar)("ProgressBar1").Value = 100)
    End Sub

    ''' <summary>Answers the first dialog that the form opens, as a user does, once it shows.</summary>
    Private Sub AnswerDialog(ByVal answer As Action(Of Form))
        ' The handler stays attached after it stops the timer, so each test answers at most one
        ' dialog this way.
        AddHandler timer.Tick,
            Sub()
                ' Any open form other than the main one counts as the dialog. The answers treat
                ' both a message box and a save dialog as Forms with their own fields and
                ' controls.
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                If dialog Is Nothing Then Return
                ' The timer stops before answering, so a tick that arrives while the answer closes
                ' the dialog or presses Save cannot answer it a second time.
                timer.Stop()
                answer(dialog)
            End Sub
        timer.Start()
    End Sub

    Private Shared Function DashedMac(ByVal oInterface As NetworkInterface) As String
        ' The bytes come out as uppercase hex pairs joined by dashes, such as 00-1A-2B-3C-4D-5E.
        Return BitConverter.ToString(oInterface.GetPhysicalAddress().GetAddressBytes())
    End Function

    Private Shared Function ArpTable() As IEnumerable(Of String())
        ' After the header, each line splits on runs of spaces into IP address, HW type, flags, HW
        ' address, mask and device. Index 0 is the address, 2 the flags and 3 the MAC with colons.
        Return File.ReadAllLines("/proc/net/arp").Skip(1).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    <Fact>
    Public Sub StartShowsTheWindowWithItsImageAndIcon()
        Assert.Equal("IP/Mac Addresses - miravik", form.Text)
        Assert.NotNull(Find(Of Button)("Button1").Image)
        Assert.NotNull(form.Icon)
    End Sub

    <Fact>
    Public Sub GetAllListsEveryInterfaceAndTheHelpersArpRows()
        ' As on a first run, the helper's file is not there yet; a second click comes while the worker is busy.
        Dim sOutput As String = Path.Combine(Application.StartupPath, "output.txt")
        ' The check right after the click expects the helper's file to be written before
        ' PerformClick returns.
        File.Delete(sOutput)
        Find(Of Button)("Button1").PerformClick()
        Assert.True(File.Exists(sOutput))
        ' This second click may come while the first job's worker is still busy, and it must not
        ' throw.
        Find(Of Button)("Button1").PerformClick()
        WaitForWorker()
        ' Each row becomes an array of its cells' text, so a whole row can be matched against an
        ' expected array.
        Dim rows As List(Of String()) = Grid().Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()).ToList()
        For Each oInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            ' Column 1 must hold the name of each interface.
            Assert.Contains(rows, Function(r) r(1) = oInterface.Name)
        Next
        ' Only ARP entries whose address contains "192." are checked. Each must appear as a row of
        ' dashes around its address and its MAC, with the MAC keeping the colons /proc gives.
        For Each entry As String() In ArpTable().Where(Function(e) e(0).Contains("192."))
            Assert.Contains({"-", "-", "-", entry(0), entry(3), "-", "-"}, rows)
        Next
        For Each row As DataGridViewRow In Grid().Rows
            Assert.Equal(CStr(row.Cells(3).Value).Length > 1, row.DefaultCellStyle.BackColor = Color.GreenYellow)
        Next
        Assert.Equal(100, Find(Of ProgressBar)("ProgressBar1").Value)
    End Sub

    <Fact>
    Public Sub GetDetailsOfThisMachineShowsItsAdapter()
        ' The name "localhost" passes the stub scope's own-machine check, so the details come from
        ' this machine's interfaces.
        Find(Of TextBox)("TextBox1").Text = "localhost"
        Find(Of Button)("Button3").PerformClick()
        WaitForWorker()
        Dim details As String = form.Controls("rtbDetails").Text
        Assert.StartsWith("Device ID:", details)
        ' The description line identifies the adapter. Substring(13) drops the 13-character
        ' "description: " prefix, and Trim removes a trailing carriage return.
        Dim description As String = details.Split(ControlChars.Lf).First(Function(l) l.StartsWith("description: ")).Substring(13).Trim()
        Dim oInterface = NetworkInterface.GetAllNetworkInterfaces().First(Function(n) n.Description = description)
        ' The stub writes the MAC with colons, so the dashed form is converted before matching.
        Assert.Contains("macaddress: " & DashedMac(oInterface).Replace("-", ":"), details)
    End Sub

    <Fact>
    Public Sub GetDetailsOfAnotherMachineSaysWhenItsAdaptersCannotBeRead()
        ' The stand-in reaches no other machine's WMI, as a machine that does not answer.
        Find(Of TextBox)("TextBox1").Text = ArpTable().First(Function(e) e(2) <> "0x0")(0)
        ' The address comes from an ARP entry whose flags are not 0x0, so the neighbour is
        ' present. The stub's Connect still throws for any address that is not this machine's. The
        ' message stays Nothing until the dialog is answered, which is what ends the wait below.
        Dim message As String = Nothing
        AnswerDialog(Sub(dialog)
                         ' msgbox_text is read by reflection as a private instance field of the
                         ' dialog's type, giving the text it shows.
                         message = CStr(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog))
                         dialog.Close()
                     End Sub)
        Find(Of Button)("Button3").PerformClick()
        ' The second click comes while the first job may be busy. Only one message is captured,
        ' because the timer stops after the first dialog.
        Find(Of Button)("Button3").PerformClick()
        WaitUntil(Function() message IsNot Nothing)
        Assert.Equal("Can not resolve the Host Name or Address. Is this resource protected?", message)
        ' When the adapters cannot be read, the details box must stay empty.
        Assert.Equal("", form.Controls("rtbDetails").Text)
    End Sub

    <Fact>
    Public Sub CopyPutsTheDetailsOnTheClipboard()
        ' The text is set directly, so Copy is checked without any lookup.
        form.Controls("rtbDetails").Text = "Device ID: 4"
        Find(Of Button)("Button2").PerformClick()
        Assert.Equal("Device ID: 4", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub DoubleClickOnARowCopiesItsMac()
        ' Each row has seven cells, one per column, and the fifth holds the MAC.
        Grid().Rows.Add("-", "-", "-", "10.0.0.2", "0A-1B-2C-3D-4E-5F", "-", "-")
        Grid().Rows.Add("vm", "lo", "lo", "-", "", "Loopback", "")
        Dim doubleClick = Sub(row As Integer)
                              Grid().CurrentCell = Grid().Rows(row).Cells(0)
                              ' OnDoubleClick is protected, so reflection raises the grid's
                              ' DoubleClick as a mouse would, acting on the CurrentCell set just
                              ' before.
                              GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid(), {EventArgs.Empty})
                          End Sub
        doubleClick(0)
        Assert.Equal("0A-1B-2C-3D-4E-5F", Clipboard.GetText())
        ' The loopback's row has no MAC: the clipboard keeps what it held.
        doubleClick(1)
        Assert.Equal("0A-1B-2C-3D-4E-5F", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub SaveToCsvWritesTheHeaderAndEveryRowWhole()
        Grid().Rows.Add("vm", "eth0", "eth0", "10.0.0.2", "0A-1B-2C-3D-4E-5F", "Ethernet", "10.0.0.1")
        Grid().Rows.Add("-", "-", "-", "10.0.0.1", "0A-1B-2C-3D-4E-60", "-", "-")
        ' A GUID name keeps the file from clashing with others in the shared temp folder.
        Dim sPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        ' Types the file name into the dialog's focused box and presses Save.
        AnswerDialog(Sub(dialog)
                         ' The focused ComboBox is taken as the dialog's file-name box.
                         dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.Focused).Text = sPath
                         dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                     End Sub)
        ' The save dialog opens modally inside this call. The timer answers it from that loop, so
        ' the file exists by the time the call returns.
        ClickFileMenu("SaveToCSVToolStripMenuItem")
        ' The header uses the columns' default names. Lines must match character for character,
        ' including the first row's trailing comma.
        Assert.Equal({"Column1,Column2,Column3,Column4,Column5,Column6,Column7",
                      "vm,eth0,eth0,10.0.0.2,0A-1B-2C-3D-4E-5F,Ethernet,10.0.0.1,",
                      "-,-,-,10.0.0.1,0A-1B-2C-3D-4E-60,-,-"}, File.ReadAllLines(sPath))
        File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        ClickFileMenu("ExitToolStripMenuItem")
        ' Exit must dispose the form, not merely hide it.
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub ConvMacPairsHexDigitsWithDashes()
        ' Twelve hex digits split into six dashed pairs, as 001A2B3C4D5E becomes
        ' 00-1A-2B-3C-4D-5E.
        Assert.Equal("00-1A-2B-3C-4D-5E", form.convMac("001A2B3C4D5E"))
        Assert.Equal("", form.convMac(""))
    End Sub

    <Fact>
    Public Sub IPv4AddressBytesToIntegerKeepsNetworkOrder()
        Assert.Equal(&H4030201, form.IPv4AddressBytesToInteger(IPAddress.Parse("1.2.3.4")))
        ' An IPv6 address gives 0 rather than an error.
        Assert.Equal(0, form.IPv4AddressBytesToInteger(IPAddress.IPv6Loopback))
    End Sub

    <Fact>
    Public Sub GetHostnameAndGetIPResolveLocalhost()
        Assert.Equal("localhost", MACAddresses.GetHostname("localhost"))
        ' GetIP is expected to give the IPv4 loopback for localhost, not ::1.
        Assert.Equal("127.0.0.1", MACAddresses.GetIP("localhost"))
    End Sub

    <Fact>
    Public Sub GetMacAddressAnswersThisMachinesAddressAndZerosForNone()
        ' This picks a non-loopback interface with an IPv4 address, so its MAC is a real one to
        ' compare against.
        Dim oInterface = NetworkInterface.GetAllNetworkInterfaces().First(
            Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso
                        n.GetIPProperties().UnicastAddresses.Any(Function(a) a.Address.AddressFamily = Sockets.AddressFamily.InterNetwork))
        Dim address As IPAddress = oInterface.GetIPProperties().UnicastAddresses.First(Function(a) a.Address.AddressFamily = Sockets.AddressFamily.InterNetwork).Address
        Assert.Equal(DashedMac(oInterface), form.GetMacAddress(address.ToString()))
        Assert.Equal("00-00-00-00-00-00", form.GetMacAddress("127.0.0.2"))
    End Sub
End Class
