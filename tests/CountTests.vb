Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports PackeSta

''' <summary>Jobs 9 to 11: packet counting, the registry mirror and the packet alert.</summary>
Public Class CountTests

    ''' <summary>What the phone's connection manager says: 1 while the data connection is up.</summary>
    Private Shared Sub Connection(ByVal count As Integer)
        ' Writes Count under HKLM\System\state\Connections\Cellular. CreateSubKey opens the key if
        ' it exists and creates it if not, so each call overwrites the value. Tests call it before
        ' the form opens, and the form's tick reads this value.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("System\state\Connections\Cellular")
            key.SetValue("Count", count)
        End Using
    End Sub

    ''' <summary>
    ''' Takes a fresh reading, because the counters are copied when the statistics object is built.
    ''' It picks the first interface of type Loopback (24). First throws if the machine has no
    ''' loopback interface.
    ''' </summary>
    Private Shared Function Loopback() As network.IPInterfaceStatistics
        Return network.NetworkInterface.GetAllNetworkInterfaces().Select(Function(n) n.GetIPInterfaceProperties().GetIPInterfaceStatistics()).First(Function(s) s.TypeOfInterface = network.InterfaceType.Loopback)
    End Function

    ''' <summary>Moves 60,000 bytes over the loopback interface.</summary>
    Private Shared Sub Traffic()
        ' Port 0 lets the system choose a free port for the receiver. The sender then sends one
        ' 60,000-byte datagram to whatever port was chosen.
        Using receiver As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0)), sender As New UdpClient()
            sender.Send(New Byte(59999) {}, 60000, CType(receiver.Client.LocalEndPoint, IPEndPoint))
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            ' Receive blocks until the datagram arrives, so both directions of the loopback
            ' counters include it before Traffic returns.
            receiver.Receive(from)
        End Using
    End Sub

    ''' <summary>Counts the reading as Timer2_Tick hands it on, with the key it opens.</summary>
    Private Shared Sub Count(ByVal form As MainForm, ByVal reading As network.IPInterfaceStatistics)
        ' Calls the private Packet_Count by reflection, with the reading and the
        ' HKCU\Software\PackeSta key, which is created if missing and never disposed here.
        Invoke(form, "Packet_Count", reading, Registry.CurrentUser.CreateSubKey("Software\PackeSta"))
    End Sub

    ''' <summary>
    ''' Connected with the second interface: today's file is written. Connected without it: nothing
    ''' is counted. Not connected: nothing is counted whatever the setting. The data file's
    ''' existence is the only signal checked.
    ''' </summary>
    <Theory>
    <InlineData(1, True, True)>
    <InlineData(1, False, False)>
    <InlineData(0, True, False)>
    Public Sub TickCountsOnlyWhileConnected(ByVal connected As Integer, ByVal secondInterface As Boolean, ByVal counted As Boolean)
        ' T-01A系 counts the second interface; without it only PPP interfaces count, and this
        ' machine has none.
        Install(Sub(c) c.Interface_Check = secondInterface)
        Connection(connected)
        WithMainForm(Sub(form, boxes)
                         ' Fires the tick directly instead of waiting out the configured interval.
                         Invoke(form, "Timer2_Tick", form, EventArgs.Empty)
                         Assert.Empty(boxes.Texts)
                     End Sub)
        Assert.Equal(counted, File.Exists(DataFile(0)))
    End Sub

    <Fact>
    Public Sub CountingAddsWhatTheInterfaceMovedAndMirrorsIt()
        ' Use_Registry makes counting also mirror the totals into HKCU\Software\PackeSta.
        Install(Sub(c) c.Use_Registry = True)
        Dim before As network.IPInterfaceStatistics = Loopback()
        Dim after As network.IPInterfaceStatistics = Nothing
        WithMainForm(Sub(form, boxes)
                         ' With the last counts set to the before reading, only the difference
                         ' from it counts as new traffic.
                         SetMember(form, "ReceiveData", before.BytesReceived)
                         SetMember(form, "SentData", before.BytesSent)
                         Traffic()
                         after = Loopback()
                         Count(form, after)
                         ' One datagram shows up as both received and sent on loopback, so at
                         ' least 120,000 bytes. The upper bound leaves room for headers and other
                         ' loopback traffic.
                         Dim moved As Long = after.BytesReceived - before.BytesReceived + after.BytesSent - before.BytesSent
                         Assert.InRange(moved, 120000, 200000)
                         ' 128 bytes a packet. For example, 120,000 bytes gives 937 packets, 117
                         ' KB (120000 \ 1024) and 93 as money (937 \ 10).
                         Assert.Equal(CStr(moved \ 128), Shown(form, "txt_PacketToday"))
                         Assert.Equal(FormatNumber(moved \ 1024, 0), Shown(form, "txt_ByteToday"))
                         ' W:従量制: 0.1 yen a packet.
                         Assert.Equal(CStr(moved \ 128 \ 10), Shown(form, "txt_MoneyToday"))
                         Assert.Empty(boxes.Texts)
                     End Sub)
        Dim received As Long = after.BytesReceived - before.BytesReceived
        Dim sent As Long = after.BytesSent - before.BytesSent
        ' Install cleared the data folder, so today's file holds exactly one line: day, received,
        ' sent, and a last field of 0.
        Assert.Equal(Now.Day & "," & received & "," & sent & ",0", File.ReadAllLines(DataFile(0)).Single())
        Using mirror As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\PackeSta")
            ' The mirror stores strings. Since today is the only day counted, the month values
            ' equal today's.
            Dim packets As Long = (received + sent) \ 128
            Assert.Equal(CStr((received + sent) \ 1024), mirror.GetValue("TodayData"))
            Assert.Equal(CStr(packets), mirror.GetValue("TodayPacket"))
            Assert.Equal(CStr(packets \ 10), mirror.GetValue("TodayMoney"))
            Assert.Equal(CStr((received + sent) \ 1024), mirror.GetValue("MonthData"))
            Assert.Equal(CStr(packets), mirror.GetValue("MonthPacket"))
            ' No earlier day this month: its money field reads 定額内, which is written as it is.
            Assert.Equal("定額内", mirror.GetValue("MonthMoney"))
        End Using
    End Sub

    <Fact>
    Public Sub ALowerReadingCountsWholeAndANewDayRestartsTheSums()
        Install()
        ' Day 1 has no earlier day. On other days, a day-1 line of 2,048 bytes makes the month
        ' total 2 KB, which is checked at the end.
        If Now.Day > 1 Then WriteMonth(0, "1,2048,0,0")
        Dim reading As network.IPInterfaceStatistics = Loopback()
        WithMainForm(Sub(form, boxes)
                         ' The counters restarted: the whole reading is new traffic.
                         SetMember(form, "ReceiveData", reading.BytesReceived + 1)
                         SetMember(form, "SentData", reading.BytesSent + 1)
                         SetMember(form, "ReceiveDataSum", 1000L)
                         Count(form, reading)
                         Assert.Equal(1000 + reading.BytesReceived, Member(form, "ReceiveDataSum"))
                         ' No line exists yet for today, so the sent sum is expected to start at
                         ' zero and hold exactly the reading.
                         Assert.Equal(reading.BytesSent, Member(form, "SentDataSum"))
                         ' A new day: today's sums start again, and the month is summed anew.
                         SetMember(form, "Today", "0")
                         ' Differences of 256 received and 0 sent. The reset sums hold only these
                         ' values, not the 1,000 and more from before.
                         SetMember(form, "ReceiveData", reading.BytesReceived - 256)
                         SetMember(form, "SentData", reading.BytesSent)
                         Count(form, reading)
                         Assert.Equal(256L, Member(form, "ReceiveDataSum"))
                         Assert.Equal(0L, Member(form, "SentDataSum"))
                         Assert.Equal(Now.Day.ToString, Member(form, "Today"))
                         If Now.Day > 1 Then Assert.Equal("2", Shown(form, "txt_ByteMonth1"))
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

    <Fact>
    Public Sub AlertShowsOnceAStepPastTheThreshold()
        ' A threshold of 1,000 packets and a step of 500.
        Install(Sub(c)
                    c.Alert_Check = True
                    c.Alert_Manual1 = 1000
                    c.Alert_Manual2 = 500
                End Sub)
        Dim reading As network.IPInterfaceStatistics = Loopback()
        Dim shown As New List(Of Integer)
        WithMainForm(Sub(form, boxes)
                         SetMember(form, "ReceiveData", reading.BytesReceived)
                         SetMember(form, "SentData", reading.BytesSent)
                         For Each packets As Long In {900, 1600, 1900, 2000}
                             ' Sets the day's sums directly. The last counts equal the reading, so
                             ' Packet_Count adds nothing. For example, 1,600 × 128 = 204,800
                             ' bytes, which is 1,600 packets.
                             SetMember(form, "ReceiveDataSum", packets * 128)
                             SetMember(form, "SentDataSum", 0L)
                             Count(form, reading)
                             ' The box count is recorded as a running total after each count.
                             shown.Add(boxes.Texts.Count)
                         Next
                         ' Once past the threshold, the today packet label is drawn in red.
                         Assert.Equal(Color.Red, CType(Member(form, "txt_PacketToday"), uc_TextBox).lbl.ForeColor)
                         Assert.Equal("パケット量が設定値を超えています。" & vbCrLf & "ご注意ください。", boxes.Texts.Last())
                     End Sub)
        ' Under 1,000 packets nothing; step 1 at 1,600 and 1,900 once; step 2 at 2,000.
        Assert.Equal({0, 1, 1, 2}, shown)
    End Sub

End Class
