' Keeps a running daily byte and packet tally from network interface counters, and also handles
' settings, graph sizing, input filtering, data pruning and menu navigation for the form.
' Packet_Count turns counter deltas into today's totals, passes them to packet_save, reloads the
' month view, recomputes the month total when the day changes, can copy the figures to the
' registry, and raises threshold alerts. Form fields such as ReceiveData, SentData, the two sums,
' Today and NowMonth carry state between calls, so each call builds on what the one before it
' stored. ConfigSave serializes the settings object to an XML file; the Validating handlers first
' reduce the numeric boxes to digits. Closing the form is cancelled, so only the End menu, which
' detaches that handler, exits the application.
Imports System.Text
Imports System.Xml.Serialization

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "パケット計算"
    ''' <summary>
    ''' Takes one counter snapshot per call. ReceiveData and SentData hold the counters seen on the
    ''' previous call, and ReceiveDataSum and SentDataSum hold today's running totals. The caller's
    ''' registry key is closed here when the registry option is on. Because the parameter is ByVal,
    ''' the caller's variable still points to that closed key afterwards.
    ''' </summary>
    Public Sub Packet_Count(ByVal ips As network.IPInterfaceStatistics, ByVal regkey_data As Microsoft.Win32.RegistryKey)

        Try
            ' If the counter has not gone down, the new traffic is the difference, for example
            ' 5,000 now minus 3,000 before gives 2,000. If the counter is lower than before, it
            ' has restarted, so its whole current value is counted as new traffic.
            If ReceiveData <= ips.BytesReceived Then
                ' Today is updated only near the end of this method. That makes all four day
                ' checks in this call agree: on the first call of a new day, each sum restarts
                ' from this call's delta and is not added to yesterday's total.
                If Today <> Now.Day.ToString Then
                    ReceiveDataSum = ips.BytesReceived - ReceiveData
                Else
                    ReceiveDataSum = ReceiveDataSum + (ips.BytesReceived - ReceiveData)
                End If
            Else
                If Today <> Now.Day.ToString Then
                    ReceiveDataSum = ips.BytesReceived
                Else
                    ReceiveDataSum = ReceiveDataSum + ips.BytesReceived
                End If
            End If

            If SentData <= ips.BytesSent Then
                If Today <> Now.Day.ToString Then
                    SentDataSum = ips.BytesSent - SentData
                Else
                    SentDataSum = SentDataSum + (ips.BytesSent - SentData)
                End If
            Else
                If Today <> Now.Day.ToString Then
                    SentDataSum = ips.BytesSent
                Else
                    SentDataSum = SentDataSum + ips.BytesSent
                End If
            End If

            ' The totals are saved before the counters are overwritten further down, so the saved
            ' figures match the deltas worked out above.
            packet_save(NowMonth, ReceiveDataSum, SentDataSum, 0)

            ' The month view is reloaded only if the current month's yyyyMM.dat file exists.
            ' Otherwise NowMonth keeps its previous contents.
            FileName = MainClass.GetAssmblyDirecrtory() & "\data\" & Format(Now.AddMonths(0), "yyyyMM") & ".dat"
            If IO.File.Exists(FileName) Then
                NowMonth = packet_dv(Format(Now.AddMonths(0), "yyyyMM"))
            End If

            ' These counters become the baseline for the next call's deltas.
            ReceiveData = ips.BytesReceived
            SentData = ips.BytesSent

            Dim TodayResult As Long = 0
            ' Integer division gives whole kilobytes, for example 300,000 bytes becomes 292.
            TodayResult = (ReceiveDataSum + SentDataSum) \ 1024
            txt_ByteToday.TextValue = FormatNumber(TodayResult, 0, TriState.True, TriState.False, TriState.True)

            ' Packets are counted as 128-byte units, so 300,000 bytes becomes 2,343 packets, with
            ' the remainder dropped by the integer division.
            txt_PacketToday.TextValue = CStr((ReceiveDataSum + SentDataSum) \ 128)

            ' The month figure is rebuilt only when the day has changed, or on the first call if
            ' Today starts with a different value. Between day changes, txt_ByteMonth1 and
            ' txt_PacketMonth1 keep their last values.
            If Today <> Now.Day.ToString Then
                System.GC.Collect()
                ' The filter keeps only rows whose date is below today's day number, so the month
                ' figure leaves out today. Today's amount is added back separately when the
                ' registry values are written.
                NowMonth.RowFilter = "date < '" & Now.Day.ToString & "'"
                ' If no earlier rows match, the month boxes are left unchanged, but Today is still
                ' updated below.
                If NowMonth.Count > 0 Then
                    NowMonthSum = 0
                    Dim Looper As Integer
                    For Looper = 0 To NowMonth.Count - 1
                        NowMonthSum = NowMonthSum + CLng(NowMonth(Looper).Row("receive")) + CLng(NowMonth(Looper).Row("sent"))
                    Next Looper
                    txt_ByteMonth1.TextValue = FormatNumber(NowMonthSum \ 1024, 0, TriState.True, TriState.False, TriState.True)
                    txt_PacketMonth1.TextValue = CStr(NowMonthSum \ 128)
                End If
                Today = Now.Day.ToString
            End If

            Get_Plan()

            If chk_Registry.Checked Then

                'レジストリ保存
                regkey_data.SetValue("TodayData", TodayResult.ToString.Trim) '今日のデータ量
                regkey_data.SetValue("TodayPacket", txt_PacketToday.TextValue.ToString.Trim)  '今日のパケット量
                regkey_data.SetValue("TodayMoney", txt_MoneyToday.TextValue.ToString.Trim)
                ' Non-numeric month text is reset to "0" so the CLng calls below do not throw and
                ' fall into the Catch block.
                If Not IsNumeric(txt_ByteMonth1.TextValue.ToString.Trim) Then
                    txt_ByteMonth1.TextValue = "0"
                End If
                regkey_data.SetValue("MonthData", (TodayResult + CLng(txt_ByteMonth1.TextValue.ToString.Trim)).ToString) '今月のデータ量
                If Not IsNumeric(txt_PacketToday.TextValue.ToString.Trim) Then
                    txt_PacketToday.TextValue = "0"
                End If
                If Not IsNumeric(txt_PacketMonth1.TextValue.ToString.Trim) Then
                    txt_PacketMonth1.TextValue = "0"
                End If
                regkey_data.SetValue("MonthPacket", (CLng(txt_PacketToday.TextValue.ToString.Trim) + CLng(txt_PacketMonth1.TextValue.ToString.Trim)).ToString) '今月のパケット量
                ' Money is summed only when both boxes hold numbers. Otherwise the month value
                ' alone is stored.
                If IsNumeric(txt_MoneyToday.TextValue.ToString.Trim) And IsNumeric(txt_MoneyMonth1.TextValue.ToString.Trim) Then
                    regkey_data.SetValue("MonthMoney", (CLng(txt_MoneyToday.TextValue.ToString.Trim) + CLng(txt_MoneyMonth1.TextValue.ToString.Trim)).ToString)
                Else
                    regkey_data.SetValue("MonthMoney", txt_MoneyMonth1.TextValue.ToString.Trim)
                End If
                If Not regkey_data Is Nothing Then
                    regkey_data.Close()
                    regkey_data = Nothing
                End If
            End If

            If chk_Alert.Checked Then
                ' Alert2 is the step size and serves as a divisor below. An empty box or "0" turns
                ' alerts off, which avoids a division by zero.
                If txt_PacketAlert2.Text <> "" And txt_PacketAlert2.Text <> "0" Then
                    If CLng(txt_PacketAlert1.Text) <= CLng(txt_PacketToday.TextValue) Then
                        ' The alert fires once each time today's packets cross into a new step
                        ' above the threshold. With threshold 1000 and step 500, counts of 1500 to
                        ' 1999 give step 1, and 2000 gives step 2, which shows the message again.
                        ' CheckAlertCount remembers the last step that was reported.
                        If CheckAlertCount <> (CLng(txt_PacketToday.TextValue) - CLng(txt_PacketAlert1.Text)) \ CLng(txt_PacketAlert2.Text) Then
                            MessageBox.Show("パケット量が設定値を超えています。" & ControlChars.CrLf & "ご注意ください。", "パケ☆すた警告", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                            CheckAlertCount = CInt((CLng(txt_PacketToday.TextValue) - CLng(txt_PacketAlert1.Text)) \ CLng(txt_PacketAlert2.Text))
                            txt_PacketToday.lbl.ForeColor = Color.Red

                        End If
                    End If
                End If
            End If

        Catch exp As Exception

            MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Failures are shown to the user and appended to log.txt with a method marker and the
            ' time. The method then returns normally, so the timer-driven calls continue.
            Dim buf As String = "■Packet_Count■" & Now & "■■■■■■■■■■■■■■■" & ControlChars.CrLf & exp.Message & ControlChars.CrLf & ControlChars.CrLf
            WriteText(buf, "\log.txt", False, False)

        End Try

    End Sub


#End Region

#Region "終了時最小化"
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is refused, so the window stays open and goes to ShowWindow instead. This keeps
        ' the program running. mnu_End removes this handler before it exits.
        e.Cancel = True

        ShowWindow(CInt(Me.Handle), 6)
    End Sub

#End Region

#Region "ConfigSave"
    ''' <summary>
    ''' Copies the UI values into cls and writes them over the config file. cls and Timer2 are
    ''' updated before the file is written, so a failure during the write still leaves the new
    ''' values in effect in memory.
    ''' </summary>
    Private Sub ConfigSave()
        If MessageBox.Show("設定を保存します。よろしいですか？", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
            Return
        End If

        Try
            ' Plan_Check is set to True on every save, whatever the UI shows.
            cls.Plan_Check = True
            cls.Plan_Select = cmb_Plan.SelectedIndex
            ' CInt and CLng throw on non-digit text. The Validating handlers strip such text, and the
            ' exception is caught below.
            cls.Save_Second = CInt(txt_Interval.Text)
            ' The interval box is in seconds and the timer uses milliseconds, so 30 becomes 30000.
            Timer2.Interval = CInt(txt_Interval.Text) * 1000
            If chk_Alert.Checked Then
                cls.Alert_Check = True

            Else
                cls.Alert_Check = False
            End If
            cls.Alert_Manual1 = CLng(txt_PacketAlert1.Text)
            cls.Alert_Manual2 = CLng(txt_PacketAlert2.Text)


            If chk_Registry.Checked Then
                cls.Use_Registry = True
            Else
                cls.Use_Registry = False
            End If

            If chk_Hide.Checked Then
                cls.Hide_Check = True
            Else
                cls.Hide_Check = False
            End If

            If chk_Interface.Checked Then
                cls.Interface_Check = True
            Else
                cls.Interface_Check = False
            End If

            cls.User_ID = txt_ID.Text
            cls.User_Password = txt_Pass.Text
            cls.User_Phone = txt_Phone.Text

            ' fs and serializer are shared fields. Any stream left open from an earlier call is
            ' closed first so the file can be deleted and recreated.
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

            If Not serializer Is Nothing Then

                serializer = Nothing
            End If

            If IO.File.Exists(ConfigFileName) = True Then
                IO.File.Delete(ConfigFileName)
            End If

            serializer = New XmlSerializer(GetType(xmlClass))

            fs = New System.IO.FileStream(ConfigFileName, IO.FileMode.Create)

            ' The Finally block below closes fs again if serialization threw before the close here
            ' ran.
            serializer.Serialize(fs, cls)
            serializer = Nothing
            fs.Close()
            fs = Nothing

            MessageBox.Show("設定を保存しました。", "完了", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch exp As Exception

            MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim buf As String = "■ConfigSave■" & Now & "■■■■■■■■■■■■■■■" & ControlChars.CrLf & exp.Message & ControlChars.CrLf & ControlChars.CrLf
            WriteText(buf, "\log.txt", False, False)

        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

            If Not serializer Is Nothing Then

                serializer = Nothing
            End If

        End Try

    End Sub


#End Region


#Region "グラフサイズ"

    ''' <summary>
    ''' Sizes the graph box to the screen's working area minus margins that depend on resolution and
    ''' platform, then redraws it. For example, on a high-resolution 480 by 536 working area the sum
    ''' 1016 is over 1000, so the box becomes 450 by 431.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If MainClass.CheckResolution() = MainClass.Resolution.HIGH Then
            If Screen.PrimaryScreen.WorkingArea.Width + Screen.PrimaryScreen.WorkingArea.Height > 1000 Then
                pb_Graph.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width - 30, Screen.PrimaryScreen.WorkingArea.Height - 105)
            ElseIf MainClass.GetPlatform() = MainClass.Platform.Smartphone Then
                pb_Graph.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width - 15, Screen.PrimaryScreen.WorkingArea.Height - 35)
            Else
                pb_Graph.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width - 15, Screen.PrimaryScreen.WorkingArea.Height - 55)
            End If
        Else
            pb_Graph.Size = New Size(Screen.PrimaryScreen.WorkingArea.Width - 20, Screen.PrimaryScreen.WorkingArea.Height - 105)
        End If
        Call GraphDrow()

    End Sub
#End Region

#Region "アラート(KB/MB)入力規制"
    ''' <summary>
    ''' Keeps only the ASCII digits 0–9 and shows a message if anything was removed. An empty field,
    ''' or one that keeps no digit, becomes "0".
    ''' </summary>
    Private Sub txt_PacketAlert1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PacketAlert1.Validating
        Dim check As Boolean = True

        If txt_PacketAlert1.Text <> "" Then
            ' Reversing the text, filtering it, and then reversing it back leaves the kept digits
            ' in their original order. For example, "1a2" becomes "2a1", then "21", then "12", and
            ' the message is shown.
            txt_PacketAlert1.Text = StrReverse(txt_PacketAlert1.Text)

            Dim buf As New StringBuilder
            For Each c As Char In txt_PacketAlert1.Text
                If c = "0" Or c = "1" Or c = "2" Or c = "3" Or c = "4" Or c = "5" Or c = "6" Or c = "7" Or c = "8" Or c = "9" Then
                    buf.Append(c)
                Else
                    check = False
                End If
            Next
            txt_PacketAlert1.Text = StrReverse(buf.ToString)
            If txt_PacketAlert1.Text = "" Then txt_PacketAlert1.Text = "0"

            If Not check Then
                MessageBox.Show("半角数字で入力してください", "入力規制", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                ' e.Cancel is never set, so validation does not block the focus change. The Focus
                ' call only tries to return the caret to the box.
                txt_PacketAlert1.Focus()
            End If
        Else
            txt_PacketAlert1.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Same filtering as txt_PacketAlert1. This value is the alert step that Packet_Count divides
    ''' by and treats "0" as off.
    ''' </summary>
    Private Sub txt_PacketAlert2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PacketAlert2.Validating
        Dim check As Boolean = True

        If txt_PacketAlert2.Text <> "" Then
            txt_PacketAlert2.Text = StrReverse(txt_PacketAlert2.Text)

            Dim buf As New StringBuilder
            For Each c As Char In txt_PacketAlert2.Text
                If c = "0" Or c = "1" Or c = "2" Or c = "3" Or c = "4" Or c = "5" Or c = "6" Or c = "7" Or c = "8" Or c = "9" Then
                    buf.Append(c)
                Else
                    check = False
                End If
            Next
            txt_PacketAlert2.Text = StrReverse(buf.ToString)
            If txt_PacketAlert2.Text = "" Then txt_PacketAlert2.Text = "0"

            If Not check Then
                MessageBox.Show("半角数字で入力してください", "入力規制", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                txt_PacketAlert2.Focus()
            End If
        Else
            txt_PacketAlert2.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Same digit filtering as the alert fields, plus a range check of 5 to 9999 seconds. An empty
    ''' field, or one that keeps no digit, becomes "5".
    ''' </summary>
    Private Sub txt_Interval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Interval.Validating
        Dim check As Boolean = True

        If txt_Interval.Text <> "" Then
            txt_Interval.Text = StrReverse(txt_Interval.Text)

            Dim buf As New StringBuilder
            For Each c As Char In txt_Interval.Text
                If c = "0" Or c = "1" Or c = "2" Or c = "3" Or c = "4" Or c = "5" Or c = "6" Or c = "7" Or c = "8" Or c = "9" Then
                    buf.Append(c)
                Else
                    check = False
                End If
            Next
            txt_Interval.Text = StrReverse(buf.ToString)
            If txt_Interval.Text = "" Then txt_Interval.Text = "5"

            If Not check Then
                MessageBox.Show("半角数字で入力してください", "入力規制", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                txt_Interval.Focus()
                Return
            End If

            ' The range checks only warn and refocus the box; the out-of-range text stays in it.
            ' ConfigSave later reads the box as it stands.
            If CLng(txt_Interval.Text) < 5 Then
                MessageBox.Show("5秒以上で指定してください", "入力規制", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                txt_Interval.Focus()
                Return
            End If

            If CLng(txt_Interval.Text) > 9999 Then
                MessageBox.Show("9999秒以下で指定してください", "入力規制", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                txt_Interval.Focus()
                Return
            End If

        Else
            txt_Interval.Text = "5"
        End If
    End Sub
#End Region

#Region "データ削除"
    ''' <summary>
    ''' Deletes every file in the data folder except the ones named for the current month and the
    ''' two months before it. Files that are not .dat files are deleted too.
    ''' </summary>
    Private Sub DataDelete()
        If MessageBox.Show("3ヶ月以上前のデータを削除します。" & ControlChars.CrLf & "よろしいですか？", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim Path As String = MainClass.GetAssmblyDirecrtory() & "\data\"

        Try
            Dim Files() As String
            Files = System.IO.Directory.GetFiles(Path)
            For Each File As String In Files
                ' File names are compared, not full paths, since the folder part that GetFiles
                ' returns need not be written as Path is.
                If IO.Path.GetFileName(File) <> Format(Now.AddMonths(0), "yyyyMM") & ".dat" And IO.Path.GetFileName(File) <> Format(Now.AddMonths(-1), "yyyyMM") & ".dat" And IO.Path.GetFileName(File) <> Format(Now.AddMonths(-2), "yyyyMM") & ".dat" Then
                    System.IO.File.Delete(File)
                End If
            Next File

        Catch exp As Exception

            MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim buf As String = "■DataDelete■" & Now & "■■■■■■■■■■■■■■■" & ControlChars.CrLf & exp.Message & ControlChars.CrLf & ControlChars.CrLf
            WriteText(buf, "\log.txt", False, False)
        End Try

    End Sub
#End Region

#Region "右ボタン"

    Private Sub mnu_Right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Right.Click
        ' Moves forward through the tabs in the order 0, 1, 2, 3, back to 0. From tab 2 it goes to
        ' tab 3 only when the control has four tabs, otherwise to tab 0. Leaving tab 2 also calls
        ' ChangeSave.
        If SmartphoneTab1.SelectedIndex = 2 Then
            If SmartphoneTab1.TabCount = 4 Then
                tab_change(SmartphoneTab1.SelectedIndex + 1)
            Else
                tab_change(0)
            End If
            ChangeSave()
        ElseIf SmartphoneTab1.SelectedIndex = 3 Then
            tab_change(0)
        Else
            tab_change(SmartphoneTab1.SelectedIndex + 1)
        End If
    End Sub

#End Region

#Region "タブチェンジ()"

    ''' <summary>
    ''' Selects the tab and shows only its matching panel. A value outside 0 to 3 changes nothing
    ''' except focus.
    ''' </summary>
    Private Sub tab_change(ByVal value As Integer)
        Select Case value
            Case 0
                SmartphoneTab1.SelectedIndex = 0
                pnl_Main.Visible = True
                pnl_Graph.Visible = False
                pnl_Config.Visible = False
                pnl_MyWillcom.Visible = False

            Case 1
                SmartphoneTab1.SelectedIndex = 1
                pnl_Main.Visible = False
                pnl_Graph.Visible = True
                pnl_Config.Visible = False
                pnl_MyWillcom.Visible = False
            Case 2
                SmartphoneTab1.SelectedIndex = 2
                pnl_Main.Visible = False
                pnl_Graph.Visible = False
                pnl_Config.Visible = True
                pnl_MyWillcom.Visible = False

            Case 3
                SmartphoneTab1.SelectedIndex = 3
                pnl_Main.Visible = False
                pnl_Graph.Visible = False
                pnl_Config.Visible = False
                pnl_MyWillcom.Visible = True
        End Select
        Me.SmartphoneTab1.Focus()

    End Sub

#End Region

#Region "メニュー"

#Region "閉じる・終了・パケット情報取得"
    Private Sub mnu_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Close.Click
        ' MainForm_Closing cancels this close, so this option keeps the program running rather
        ' than exiting.
        Me.Close()
    End Sub

    Private Sub mnu_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_End.Click

        If MessageBox.Show("常駐を終了します。よろしいですか？", "終了確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
            ' Application.Exit raises Closing, which MainForm_Closing would cancel.
            RemoveHandler Me.Closing, AddressOf MainForm_Closing
            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' Unlike tab_change, these menu handlers set only some panels and leave the others at whatever
    ''' visibility they had.
    ''' </summary>
    Private Sub mnu_GetPacket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_GetPacket.Click
        Me.SmartphoneTab1.SelectedIndex = 0
        pnl_MyWillcom.Visible = False
        pnl_Config.Visible = False
        pnl_Main.Visible = True
        Get_Plan()
    End Sub

    Private Sub mnu_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Delete.Click
        Me.SmartphoneTab1.SelectedIndex = 0
        pnl_MyWillcom.Visible = False
        pnl_Config.Visible = False
        pnl_Main.Visible = True
        DataDelete()
    End Sub
#End Region

#Region "各パネル"
    Private Sub mnu_DataForcus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_DataForcus.Click
        Me.SmartphoneTab1.SelectedIndex = 0
        pnl_MyWillcom.Visible = False
        pnl_Config.Visible = False
        pnl_Main.Visible = True
    End Sub

    Private Sub mnu_ReDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ReDraw.Click
        Me.SmartphoneTab1.SelectedIndex = 1
        pnl_Main.Visible = False
        pnl_Graph.Visible = True
        GraphDrow()
    End Sub

    Private Sub mnu_GraphForcus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_GraphForcus.Click
        Me.SmartphoneTab1.SelectedIndex = 1
        pnl_Main.Visible = False
        pnl_Graph.Visible = True
    End Sub
#End Region

#Region "設定保存メニュー"

    Private Sub mnu_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Save.Click
        Me.SmartphoneTab1.SelectedIndex = 2
        pnl_Graph.Visible = False
        pnl_Config.Visible = True
        ConfigSave()
    End Sub

    Private Sub mnu_version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_version.Click
        ' The warning form is reused as a version box by hiding its warning picture and showing
        ' the version image and label, with a single Close menu item.
        Dim warn As New warning
        warn.pb_Warning.Visible = False
        warn.pb_Version.Visible = True
        warn.lbl_version.Visible = True
        warn.MenuItem1.Text = "閉じる"
        warn.MenuItem2.Text = ""
        warn.Show()
    End Sub

#End Region

    Private Sub mnu_ConfigForcus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ConfigForcus.Click
        Me.SmartphoneTab1.SelectedIndex = 2
        pnl_Graph.Visible = False
        pnl_Config.Visible = True
    End Sub

    Private Sub mnu_MyWillcomForcus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_MyWillcomForcus.Click
        ' Only the tab index is set here; no panel visibility is changed by this handler.
        Me.SmartphoneTab1.SelectedIndex = 3
    End Sub
#End Region


End Class
