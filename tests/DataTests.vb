Imports System.IO
Imports PackeSta

''' <summary>Jobs 2 to 5: the data tab, 再取得, the delete and the graph.</summary>
Public Class DataTests

    ''' <summary>Three months of files, charged by plan 2 (A:二段階定額) of plan.dat.</summary>
    Private Shared Sub InstallThreeMonths()
        ' Plan_Select picks which plan.dat row charges every month.
        Install(Sub(c) c.Plan_Select = 2)
        ' 128 bytes a packet: 6,000, 3,000 and 500 packets, and today 1,500.
        WriteMonth(2, "1,512000,256000,0", "2,0,0,0")
        WriteMonth(1, "3,300000,84000,0")
        ' On day 1 there is no earlier day, so today's line is the only one.
        If Now.Day > 1 Then
            WriteMonth(0, "1,60000,4000,0", Now.Day & ",150000,42000,0")
        Else
            WriteMonth(0, Now.Day & ",150000,42000,0")
        End If
    End Sub

    <Fact>
    Public Sub DataTabShowsEachMonthChargedByThePlan()
        InstallThreeMonths()
        WithMainForm(Sub(form, boxes)
                         ' Today: 192,000 bytes is 1,500 packets and 187 KB. The money is (1,500 −
                         ' 1,000) × 0.2 = 100.
                         Assert.Equal("1500", Shown(form, "txt_PacketToday"))
                         Assert.Equal("187", Shown(form, "txt_ByteToday"))
                         Assert.Equal("100", Shown(form, "txt_MoneyToday"))
                         If Now.Day > 1 Then Assert.Equal("定額内", Shown(form, "txt_MoneyMonth1"))
                         ' 384,000 bytes is 3,000 packets and 375 KB. The money is (3,000 − 1,000)
                         ' × 0.2 = 400.
                         Assert.Equal("3000", Shown(form, "txt_PacketMonth2"))
                         Assert.Equal("375", Shown(form, "txt_ByteMonth2"))
                         Assert.Equal("400", Shown(form, "txt_MoneyMonth2"))
                         ' 6,000 packets passes 5,000, the flat upper band, so a word is shown
                         ' instead of a sum.
                         Assert.Equal("6000", Shown(form, "txt_PacketMonth3"))
                         Assert.Equal("定額超過", Shown(form, "txt_MoneyMonth3"))
                         ' The plan label lists the name and each band, with every line ending in
                         ' vbCrLf.
                         Assert.Equal("【au】二段階定額" & vbCrLf & "　1000ﾊﾟｹｯﾄまで定額" & vbCrLf & "　1000ﾊﾟｹｯﾄ～5000ﾊﾟｹｯﾄまで0.2円/ﾊﾟｹｯﾄ" & vbCrLf & "　5000ﾊﾟｹｯﾄ以上は定額" & vbCrLf, CType(Member(form, "lbl_Plan"), Label).Text)
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

    ''' <summary>Each kind of step a plan line can hold, charged on today's packets.</summary>
    <Theory>
    <InlineData("0-:0.25", 10, "2")>
    <InlineData("0-10000:0.05", 8000, "400")>
    <InlineData("0-10000:0.05", 15000, "500")>
    <InlineData("0-1000:0", 900, "定額内")>
    <InlineData("0-1000:0;1000-:0.1", 1500, "50")>
    <InlineData("0-1000:0;1000-5000:0.2", 3000, "400")>
    <InlineData("0-1000:0;1000-5000:0.2", 8000, "800")>
    <InlineData("0-1000:0;1000-2000:0;2000-:0.1", 2500, "50")>
    <InlineData("0-1000:0;5000-:0", 6000, "定額超過")>
    Public Sub PlanStepsChargeThePackets(ByVal steps As String, ByVal packets As Integer, ByVal charge As String)
        ' Each step is from-to:rate, with steps joined by ';' and an empty "to" left open. Traced
        ' examples: 10 × 0.25 = 2.5 shows "2". With 0.05 capped at 10,000 packets, 15,000 charges
        ' 500. "1000-:0.1" at 1,500 charges 500 × 0.1 = 50.
        Install()
        WithMainForm(Sub(form, boxes)
                         Dim plans As DataView = CType(Member(form, "plan_data"), DataView)
                         ' Clearing the filter makes row 0 the table's first row. Its plan column
                         ' is overwritten, and that row is then chosen.
                         plans.RowFilter = ""
                         plans(0).Row("plan") = steps
                         CType(Member(form, "cmb_Plan"), ComboBox).SelectedIndex = 0
                         CType(Member(form, "txt_PacketToday"), uc_TextBox).TextValue = CStr(packets)
                         ' Get_Plan recharges using the packets that were typed into
                         ' txt_PacketToday.
                         Invoke(form, "Get_Plan")
                         Assert.Equal(charge, Shown(form, "txt_MoneyToday"))
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

    <Fact>
    Public Sub MissingPlanOrSettingsFileSaysSo()
        Dim plan As String = Path.Combine(Folder, "plan.dat")
        ' Removes config.xml, and plan.dat is moved away. Each missing file is expected to show
        ' one box; later boxes are ignored by Take(2).
        Reset()
        File.Move(plan, plan & ".away")
        Try
            WithMainForm(Sub(form, boxes) Assert.Equal({"ファイルがありません", "ファイルがありません"}, boxes.Texts.Take(2)))
        Finally
            ' Restores plan.dat even on failure, because every later test needs it.
            File.Move(plan & ".away", plan)
        End Try
    End Sub

    ''' <summary>A line that does not read, or one without its sent bytes, which stops the totals.</summary>
    <Theory>
    <InlineData("3,many,0,0", "■packet_dv■")>
    <InlineData("3,100", "■MainForm_Load②■")>
    Public Sub UnreadableMonthFileShowsTheErrorAndLogsIt(ByVal line As String, ByVal logged As String)
        Install()
        WriteMonth(1, line)
        WithMainForm(Sub(form, boxes)
                         Assert.Single(boxes.Texts)
                         ' The form is laid out all the same: the tab strip lies along its bottom.
                         Assert.Equal(New Rectangle(0, form.ClientSize.Height - 25, form.ClientSize.Width, 25), Tabs(form).Bounds)
                     End Sub)
        ' The log begins with a marker naming where the read failed.
        Assert.StartsWith(logged, File.ReadAllText(Path.Combine(Folder, "log.txt"), System.Text.Encoding.GetEncoding(932)))
    End Sub

    <Fact>
    Public Sub RecomputeChargesByTheChosenPlanAndShowsTheDataTab()
        InstallThreeMonths()
        WithMainForm(Sub(form, boxes)
                         ' Moves to another tab first, so the test can see 再取得 switch back to tab
                         ' 0.
                         Click(form, "mnu_GraphForcus")
                         CType(Member(form, "cmb_Plan"), ComboBox).SelectedIndex = 0
                         Click(form, "mnu_GetPacket")
                         Assert.Equal(0, Tabs(form).SelectedIndex)
                         Assert.True(Member(form, "pnl_Main").Visible)
                         ' W:従量制 charges 0.1 yen a packet from the first.
                         Assert.Equal("150", Shown(form, "txt_MoneyToday"))
                         Assert.Equal("600", Shown(form, "txt_MoneyMonth3"))
                     End Sub)
    End Sub

    <Theory>
    <InlineData(DialogResult.OK, 3)>
    <InlineData(DialogResult.Cancel, 6)>
    Public Sub DeleteKeepsThisMonthAndTheTwoBeforeAfterOk(ByVal answer As DialogResult, ByVal left As Integer)
        ' Six files: three recent months, months 3 and 14, and memo.txt. OK is expected to leave
        ' three, so memo.txt is expected to go too; Cancel leaves all six.
        InstallThreeMonths()
        WriteMonth(3, "1,1,1,0")
        WriteMonth(14, "1,1,1,0")
        File.WriteAllText(Path.Combine(Folder, "data", "memo.txt"), "")
        WithMainForm(Sub(form, boxes)
                         Click(form, "mnu_Delete")
                         Assert.Equal("3ヶ月以上前のデータを削除します。" & vbCrLf & "よろしいですか？", boxes.Texts.Single())
                     End Sub, answer)
        Assert.Equal(left, Directory.GetFiles(Path.Combine(Folder, "data")).Length)
        ' In both cases the three newest months must survive.
        For months As Integer = 0 To 2
            Assert.True(File.Exists(DataFile(months)))
        Next
    End Sub

    <Fact>
    Public Sub GraphDrawsBarsAndRunningTotalsAndRedrawsOnResize()
        InstallThreeMonths()
        ' The largest month, 1,500 KB, starts with 1: its gridlines still stand above the baseline.
        WriteMonth(2, "1,1000000,536000,0")
        WithMainForm(Sub(form, boxes)
                         Click(form, "mnu_ReDraw")
                         Assert.True(Member(form, "pnl_Graph").Visible)
                         Dim graph As PictureBox = CType(Member(form, "pb_Graph"), PictureBox)
                         Dim drawn As Bitmap = CType(graph.Image, Bitmap)
                         Dim colours As New HashSet(Of Integer)
                         ' Above the baseline, which lies 60 pixels above the bottom.
                         For x As Integer = 0 To drawn.Width - 1
                             ' Rows from 0 to Height − 64 lie above the baseline at Height − 60.
                             For y As Integer = 0 To drawn.Height - 64
                                 colours.Add(drawn.GetPixel(x, y).ToArgb())
                             Next
                         Next
                         Assert.Contains(Color.Red.ToArgb(), colours)
                         Assert.Contains(Color.LightYellow.ToArgb(), colours)
                         Assert.Contains(Color.LightGray.ToArgb(), colours)
                         ' A resize must draw a new bitmap, not reuse the old one.
                         form.Size = New Size(form.Width - 10, form.Height - 10)
                         Assert.NotSame(drawn, graph.Image)
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

End Class
