Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports PackeSta

''' <summary>Job 6 (the settings tab) and job 7 (the version screen).</summary>
Public Class SettingsTests

    Private Shared Function Saved() As xmlClass
        ' Reads config.xml afresh on each call. FileMode.Open throws if the file is missing.
        Using fs As New FileStream(Path.Combine(Folder, "config.xml"), FileMode.Open)
            Return CType(New XmlSerializer(GetType(xmlClass)).Deserialize(fs), xmlClass)
        End Using
    End Function

    ''' <summary>
    ''' OK saves 30 s, so Timer2 runs at 30,000 ms. Cancel keeps the default of 60 s, so 60,000 ms.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.OK, 30)>
    <InlineData(DialogResult.Cancel, 60)>
    Public Sub SaveWritesTheSettingsAfterOk(ByVal answer As DialogResult, ByVal seconds As Integer)
        Install()
        WithMainForm(Sub(form, boxes)
                         CType(Member(form, "cmb_Plan"), ComboBox).SelectedIndex = 3
                         CType(Member(form, "txt_Interval"), TextBox).Text = "30"
                         CType(Member(form, "chk_Alert"), CheckBox).Checked = True
                         CType(Member(form, "txt_PacketAlert1"), TextBox).Text = "1000"
                         CType(Member(form, "txt_PacketAlert2"), TextBox).Text = "500"
                         CType(Member(form, "chk_Registry"), CheckBox).Checked = True
                         CType(Member(form, "chk_Interface"), CheckBox).Checked = True
                         Click(form, "mnu_Save")
                         Assert.Equal(seconds * 1000, CType(Member(form, "Timer2"), Timer).Interval)
                     End Sub, answer)
        Dim settings As xmlClass = Saved()
        Assert.Equal(seconds, settings.Save_Second)
        If answer = DialogResult.OK Then
            ' Plan_Select is widened to Long so all three fit one array.
            Assert.Equal({3L, 1000L, 500L}, {settings.Plan_Select, settings.Alert_Manual1, settings.Alert_Manual2})
            ' And on Booleans evaluates every operand, so all four must be true. Plan_Check is
            ' expected to be set by the save itself.
            Assert.True(settings.Alert_Check And settings.Use_Registry And settings.Interface_Check And settings.Plan_Check)
        End If
    End Sub

    <Fact>
    Public Sub LeavingTheSettingsTabSavesOnlyAChange()
        Install()
        WithMainForm(Sub(form, boxes)
                         ' Tab 2 is the settings tab. Leaving it without a change must show no
                         ' box.
                         Tabs(form).SelectedIndex = 2
                         Tabs(form).SelectedIndex = 1
                         Assert.Empty(boxes.Texts)
                         Tabs(form).SelectedIndex = 2
                         CType(Member(form, "chk_Hide"), CheckBox).Checked = True
                         Tabs(form).SelectedIndex = 0
                         ' The save asks to confirm and then reports success. Both boxes are
                         ' answered OK because no answers were queued.
                         Assert.Equal({"設定を保存します。よろしいですか？", "設定を保存しました。"}, boxes.Texts)
                         ' An interval cleared and left by タブ移動, which moves no focus, becomes 5 and is saved.
                         Tabs(form).SelectedIndex = 2
                         Dim interval As TextBox = CType(Member(form, "txt_Interval"), TextBox)
                         interval.Focus()
                         interval.Text = ""
                         Click(form, "mnu_Right")
                         ' The cleared interval adds the same two boxes, making four.
                         Assert.Equal(4, boxes.Texts.Count)
                     End Sub)
        Assert.True(Saved().Hide_Check)
        ' Saved is read again, so both checks read the file as it stands after the form closed.
        Assert.Equal(5, Saved().Save_Second)
    End Sub

    ''' <summary>The number fields keep ASCII digits only; the interval stays within 5 to 9999 s.</summary>
    <Theory>
    <InlineData("txt_PacketAlert1", "1a2３4", "124", "半角数字で入力してください")>
    <InlineData("txt_PacketAlert1", "abc", "0", "半角数字で入力してください")>
    <InlineData("txt_PacketAlert2", "", "0", Nothing)>
    <InlineData("txt_Interval", "", "5", Nothing)>
    <InlineData("txt_Interval", "4", "4", "5秒以上で指定してください")>
    <InlineData("txt_Interval", "10000", "10000", "9999秒以下で指定してください")>
    <InlineData("txt_Interval", "-30", "30", "半角数字で入力してください")>
    Public Sub NumberFieldsKeepOnlyDigits(ByVal field As String, ByVal typed As String, ByVal kept As String, ByVal message As String)
        Install()
        WithMainForm(Sub(form, boxes)
                         Dim box As TextBox = CType(Member(form, field), TextBox)
                         box.Text = typed
                         ' Calls the Validating handler directly with a new CancelEventArgs. For
                         ' example, "1a2３4" keeps "124", dropping the full-width ３ as well, and
                         ' "-30" keeps "30".
                         Invoke(form, field & "_Validating", box, New CancelEventArgs())
                         Assert.Equal(kept, box.Text)
                         ' A row with no message expects no box at all.
                         Assert.Equal(If(message Is Nothing, {}, {message}), boxes.Texts)
                     End Sub)
    End Sub

    <Fact>
    Public Sub VersionScreenShowsTheVersionAndCloses()
        Install()
        WithMainForm(Sub(form, boxes)
                         Click(form, "mnu_version")
                         ' The version screen reuses the warning form, showing the label and
                         ' hiding the picture.
                         Dim version As warning = Application.OpenForms.OfType(Of warning)().Single()
                         Assert.Equal("ver." & GetType(MainForm).Assembly.GetName().Version.ToString() & vbCrLf, CType(Member(version, "lbl_version"), Label).Text)
                         Assert.True(CType(Member(version, "lbl_version"), Label).Visible)
                         Assert.False(CType(Member(version, "pb_Warning"), PictureBox).Visible)
                         Assert.Equal("閉じる", Click(version, "MenuItem1").Text)
                         ' The close menu item must dispose the form.
                         Assert.True(version.IsDisposed)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The program's first launch on a 240 × 320 screen at 96 DPI, as a QVGA phone has: each window of
    ''' the warning form, which the version screen reuses, starts within the window that holds it.
    ''' </summary>
    <Fact>
    Public Sub WarningScreenFitsASmallScreen()
        ' Without config.xml the program starts as on its first launch.
        Reset()
        ' Windows of 100 × 100 pixels or more: the manager's frame, the form, its client and the picture
        ' (it may show before the manager frames it).
        Const Large As String = "[0-9][0-9][0-9]x[0-9][0-9][0-9]"
        ' Runs the program under xvfb on a 240 × 320, 24-bit screen with matchbox. It polls up to
        ' 60 times every 0.5 s for at least four large windows, prints the tree, then kills the
        ' program.
        Dim tree As String = Run("cd '" & Folder & "' && xvfb-run -a -s '-screen 0 240x320x24' sh -c '" &
                                 "matchbox-window-manager -use_titlebar no >/dev/null 2>&1 & MONO_IOMAP=all mono PackeSta.exe >/dev/null 2>&1 & p=$!; " &
                                 "for i in $(seq 60); do [ $(xwininfo -root -tree | grep -c " & Large & ") -ge 4 ] && break; sleep 0.5; done; xwininfo -root -tree; kill $p'")
        ' Each match reads WxH+X+Y. Large needs three digits each, so sizes run from 100 to 999.
        Dim windows() As Match = Regex.Matches(tree, Large & "\+(-?\d+)\+(-?\d+)").Cast(Of Match)().ToArray()
        Assert.True(windows.Length >= 4, tree)
        ' A negative X or Y means the window starts outside its parent. The tree is passed as the
        ' message for diagnosis.
        Assert.All(windows, Sub(w) Assert.True(CInt(w.Groups(1).Value) >= 0 And CInt(w.Groups(2).Value) >= 0, tree))
    End Sub

End Class
