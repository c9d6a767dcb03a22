' Builds the main window at startup and fills it from three sources: a comma-separated plan list,
' an XML settings file and monthly packet files. plan_dv turns plan.dat into a DataView whose
' rows, sorted by id, fill the plan combo box. The settings file then chooses the combo index and
' the other options. MainForm_Load next totals received and sent bytes for this month and the two
' before it. It then calls Get_Plan and GraphDrow, and only after that starts both timers.
' Get_Plan needs plan_data and cmb_Plan filled first, because it filters plans by the selected
' combo index.
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "変数"
#End Region

#Region "コントロール"

#End Region

#Region "プラン読込"
    ''' <summary>
    ''' Reads plan.dat beside the assembly into a three-column table (id, plan_name, plan) and wraps
    ''' it in a DataView. A missing file gives an empty view without any message. On an exception
    ''' the error is shown and logged, and the returned view still holds the rows added before the
    ''' failure, so the caller always receives a view.
    ''' </summary>
    Private Function plan_dv() As DataView
        Dim dt As New DataTable
        Try
            dt.Columns.Add(New DataColumn("id", GetType(Integer)))
            dt.Columns.Add(New DataColumn("plan_name", GetType(String)))
            dt.Columns.Add(New DataColumn("plan", GetType(String)))
            Dim dr As DataRow
            Dim fi() As String
            ' FileName is a shared field that MainForm_Load later reuses for the monthly data
            ' paths.
            FileName = GetAssmblyDirecrtory() & "\plan.dat"
            If File.Exists(FileName) Then
                Using f As New FileStream(FileName, FileMode.OpenOrCreate, FileAccess.Read), reader As New StreamReader(f, enc_jis)
                    Do Until reader.EndOfStream
                        ' Fields map by position to id, plan_name and plan, so the line
                        ' "0,Basic,0-100:0.1" gives id 0. A line with more comma-separated values
                        ' than the three columns makes the ItemArray assignment throw, which ends
                        ' reading in the Catch below.
                        fi = reader.ReadLine.Split(",")
                        dr = dt.NewRow
                        ' The id text is converted to Integer on assignment; a non-numeric id
                        ' throws and stops the load at that line.
                        dr.ItemArray = fi
                        dt.Rows.Add(dr)
                    Loop
                End Using
            End If
        Catch ex As Exception
            ' Every handler in this class follows the same pattern: show the message, then append
            ' a block headed by the method name and the current time to log.txt through WriteText.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim ErrLogText = "■plan_dv■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            WriteText(ErrLogText, "\log.txt", False, False)
        End Try
        Dim dv As New DataView(dt)
        Return dv

    End Function
#End Region

#Region "起動時処理"
    ''' <summary>
    ''' Works in two separate Try blocks. The first lays out the tabs and loads the plans and
    ''' settings. The second loads the traffic totals, prices the plan and starts the timers, and it
    ''' runs even when the first block failed.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '起動時処理
        Try
            'Tab追加
            SmartphoneTab1.AddTab(0, "データ", Nothing, pnl_Main)
            SmartphoneTab1.AddTab(1, "グラフ", Nothing, pnl_Graph)
            SmartphoneTab1.AddTab(2, "設定", Nothing, pnl_Config)

            '機種によってタブを消す
            If GetPlatform() <> Platform.Smartphone Then
                ' Off the smartphone platform, the panel holding the ID, password and phone fields
                ' is built in code. Its layout stays suspended until ResumeLayout(False) at the
                ' end of this branch, and that call does not force an immediate layout pass.
                pnl_MyWillcom.SuspendLayout()
                ' The top menu starts disabled, along with its fetch item. Both sub-items are
                ' added before their texts are set.
                mnu_MyWillcom.Enabled = False

                '上部メニュー追加
                mnu_MyWillcom.MenuItems.Add(mnu_MyWillcomGet)
                mnu_MyWillcom.MenuItems.Add(mnu_MyWillcomForcus)

                mnu_MyWillcom.Text = "取得"
                mnu_MyWillcomGet.Enabled = False
                mnu_MyWillcomGet.Text = "データ取得"
                mnu_MyWillcomForcus.Text = "このタブへ移動"

                'MyWillcomテキストボックス
                txt_ID.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                txt_ID.Location = New System.Drawing.Point(108, 41)
                txt_ID.Name = "txt_ID"
                txt_ID.Size = New System.Drawing.Size(100, 16)
                txt_ID.TabIndex = 0

                txt_Pass.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                txt_Pass.Location = New System.Drawing.Point(108, 63)
                txt_Pass.Name = "txt_Pass"
                ' ChrW(42) is the asterisk, so the password box masks what is typed.
                txt_Pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
                txt_Pass.Size = New System.Drawing.Size(100, 16)
                txt_Pass.TabIndex = 1

                txt_Phone.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                txt_Phone.Location = New System.Drawing.Point(108, 85)
                txt_Phone.Name = "txt_Phone"
                txt_Phone.Size = New System.Drawing.Size(100, 16)
                txt_Phone.TabIndex = 2

                'MyWillcomラベル
                lbl_MyWillcomTitle.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                lbl_MyWillcomTitle.Location = New System.Drawing.Point(43, 19)
                lbl_MyWillcomTitle.Name = "lbl_MyWillcomTitle"
                lbl_MyWillcomTitle.Size = New System.Drawing.Size(147, 10)
                lbl_MyWillcomTitle.Text = "MyWillcomデータ取得"

                lbl_MyWillcomWarning.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                lbl_MyWillcomWarning.Location = New System.Drawing.Point(43, 141)
                lbl_MyWillcomWarning.Name = "lbl_MyWillcomWarning"
                lbl_MyWillcomWarning.Size = New System.Drawing.Size(153, 25)
                lbl_MyWillcomWarning.Text = "この機能はまだ開発中のため動きません"

                lbl_Phone.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                lbl_Phone.Location = New System.Drawing.Point(41, 85)
                lbl_Phone.Name = "lbl_Phone"
                lbl_Phone.Size = New System.Drawing.Size(59, 12)
                lbl_Phone.Text = "電話番号"

                lbl_Pass.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                lbl_Pass.Location = New System.Drawing.Point(43, 63)
                lbl_Pass.Name = "lbl_Pass"
                lbl_Pass.Size = New System.Drawing.Size(59, 12)
                lbl_Pass.Text = "パスワード"

                lbl_ID.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
                lbl_ID.Location = New System.Drawing.Point(43, 41)
                lbl_ID.Name = "lbl_ID"
                lbl_ID.Size = New System.Drawing.Size(59, 12)
                lbl_ID.Text = "メールアドレス"

                'MyWillcomパネル
                pnl_MyWillcom.Controls.Add(lbl_MyWillcomTitle)
                pnl_MyWillcom.Controls.Add(txt_ID)
                pnl_MyWillcom.Controls.Add(lbl_MyWillcomWarning)
                pnl_MyWillcom.Controls.Add(txt_Pass)
                pnl_MyWillcom.Controls.Add(lbl_Phone)
                pnl_MyWillcom.Controls.Add(txt_Phone)
                pnl_MyWillcom.Controls.Add(lbl_Pass)
                pnl_MyWillcom.Controls.Add(lbl_ID)
                ' Location and Size are set first, after which Dock Fill and the tab control's
                ' client size decide the final area. The panel starts hidden.
                pnl_MyWillcom.Location = New System.Drawing.Point(0, 0)
                pnl_MyWillcom.Name = "pnl_MyWillcom"
                pnl_MyWillcom.Size = New System.Drawing.Size(800, 400)
                pnl_MyWillcom.Dock = DockStyle.Fill
                pnl_MyWillcom.Size = SmartphoneTab1.ClientSize
                pnl_MyWillcom.Visible = False
                pnl_MyWillcom.ResumeLayout(False)
            Else
                '■Smartphone機種の場合
                Dim c As Control
                ' On the smartphone platform, every control on pnl_Main except lbl_Plan moves up
                ' 30 pixels, so a control at Y=50 ends at Y=20.
                For Each c In pnl_Main.Controls
                    If c.Name <> "lbl_Plan" Then
                        c.Location = New Point(c.Location.X, c.Location.Y - 30)
                    End If
                Next
            End If

            ' lbl_Plan keeps its place and goes to the back, so the controls above it in the
            ' z-order draw over it.
            lbl_Plan.SendToBack()
            ' All three tab panels take the tab control's client area.
            pnl_Main.Size = SmartphoneTab1.ClientSize
            pnl_Graph.Size = SmartphoneTab1.ClientSize
            pnl_Config.Size = SmartphoneTab1.ClientSize

            SmartphoneTab1.SendToBack()
            SmartphoneTab1.ResumeLayout(False)
            SmartphoneTab1.Focus()
            ' Selecting index 0 and showing pnl_Main makes the data tab the visible one at
            ' startup.
            SmartphoneTab1.SelectedIndex = 0
            pnl_Main.Visible = True

            '設定ファイル
            Dim i As Integer
            ' plan_data is sorted by id before it fills the combo, so combo index i is the i-th
            ' plan in id order. Get_Plan later filters by id equal to the selected index, which
            ' finds the same plan only while the ids run 0, 1, 2 with no gaps.
            plan_data = plan_dv()
            plan_data.Sort = "id"
            If plan_data.Count > 0 Then
                For i = 0 To plan_data.Count - 1
                    ' Each short letter-and-colon prefix, such as "W:", is replaced by a bracketed
                    ' label for display only; the stored plan_name is left unchanged.
                    cmb_Plan.Items.Add(plan_data(i).Row("plan_name").ToString.Replace("W:", "【ウィルコム】").Replace("D:", "【ドコモ】").Replace("A:", "【au】").Replace("S:", "【ソフトバンク】").Replace("E:", "【イーモバイル】"))
                Next
            Else
                MessageBox.Show("ファイルがありません")
            End If
            If File.Exists(ConfigFileName) = True Then
                ' An fs left open earlier is closed before the settings file is opened again.
                If Not fs Is Nothing Then '1.ファイルを開く
                    fs.Close()
                    fs = Nothing
                End If
                fs = New FileStream(ConfigFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)

                'XmlSerializerオブジェクトを作成
                'オブジェクトの型を指定する
                serializer = New XmlSerializer(GetType(xmlClass))
                ' Deserialize reads the whole XML into cls, and cls is read again in the second
                ' block to set the interval for Timer2.
                cls = DirectCast(serializer.Deserialize(fs), xmlClass)

                ' A non-numeric Plan_Select is reset to 0 before it is used as the combo index. An
                ' index past the last plan still throws and goes to the Catch.
                If IsNumeric(cls.Plan_Select) = False Then
                    cls.Plan_Select = 0
                End If
                cmb_Plan.SelectedIndex = cls.Plan_Select
                txt_Interval.Text = cls.Save_Second
                If cls.Alert_Check = False Then
                    chk_Alert.Checked = False
                Else
                    chk_Alert.Checked = True
                End If
                txt_PacketAlert1.Text = cls.Alert_Manual1
                txt_PacketAlert2.Text = cls.Alert_Manual2
                If cls.Use_Registry = False Then
                    chk_Registry.Checked = False
                Else
                    chk_Registry.Checked = True
                End If
                ' The window title is set here only when hiding is off.
                If cls.Hide_Check = False Then
                    chk_Hide.Checked = False
                    Me.Text = "パケ☆すた"
                Else
                    chk_Hide.Checked = True
                End If
                If cls.Interface_Check = False Then
                    chk_Interface.Checked = False
                Else
                    chk_Interface.Checked = True
                End If

                ' The account fields are filled from the settings on both platforms.
                txt_ID.Text = cls.User_ID
                txt_Pass.Text = cls.User_Password
                txt_Phone.Text = cls.User_Phone

            Else
                MessageBox.Show("ファイルがありません")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim ErrLogText = "■MainForm_Load①■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            WriteText(ErrLogText, "\log.txt", False, False)
        Finally
            '2.開いたファイルを閉じる
            If Not fs Is Nothing Then
                ' The Finally closes fs and drops the serializer whether or not deserialization
                ' succeeded, so the settings file is not left open.
                fs.Close()
                fs = Nothing
            End If

            '4.使用を終了する
            If Not serializer Is Nothing Then
                serializer = Nothing
            End If
        End Try

        ' The monthly totals come from data\yyyyMM.dat files through packet_dv. A missing file
        ' leaves that month's fields as they were.
        Try
            '2ヶ月前
            Dim i As Integer
            ' AddMonths handles the year boundary, so in January this names November of the
            ' previous year.
            FileName = GetAssmblyDirecrtory() & "\data\" & Format(Now.AddMonths(-2), "yyyyMM") & ".dat"
            If File.Exists(FileName) Then
                PrePreMonth = packet_dv(Format(Now.AddMonths(-2), "yyyyMM"))
                If PrePreMonth.Count > 0 Then
                    For i = 0 To PrePreMonth.Count - 1
                        ' Each row adds its receive and sent bytes to the running total kept in
                        ' the field.
                        PrePreMonthSum = PrePreMonthSum + CLng(PrePreMonth(i).Row("receive")) + CLng(PrePreMonth(i).Row("sent"))
                    Next
                    ' Kilobytes and packets both use integer division, so 300000 bytes shows as
                    ' 292 (300000 \ 1024) and as 2343 packets (300000 \ 128).
                    txt_ByteMonth3.TextValue = FormatNumber(PrePreMonthSum \ 1024, 0, TriState.True, TriState.False, TriState.True)
                    txt_PacketMonth3.TextValue = PrePreMonthSum \ 128
                End If
            End If

            '前月
            FileName = GetAssmblyDirecrtory() & "\data\" & Format(Now.AddMonths(-1), "yyyyMM") & ".dat"
            If File.Exists(FileName) Then
                PreMonth = packet_dv(Format(Now.AddMonths(-1), "yyyyMM"))
                If PreMonth.Count > 0 Then
                    For i = 0 To PreMonth.Count - 1
                        PreMonthSum = PreMonthSum + CLng(PreMonth(i).Row("receive")) + CLng(PreMonth(i).Row("sent"))
                    Next
                    txt_ByteMonth2.TextValue = FormatNumber(PreMonthSum \ 1024, 0, TriState.True, TriState.False, TriState.True)
                    txt_PacketMonth2.TextValue = PreMonthSum \ 128
                End If
            End If

            '今月
            FileName = GetAssmblyDirecrtory() & "\data\" & Format(Now.AddMonths(0), "yyyyMM") & ".dat"
            If File.Exists(FileName) Then
                NowMonth = packet_dv(Format(Now.AddMonths(0), "yyyyMM"))
                ' Today's row is found by matching the date column to the day number. Only the
                ' first match is used, and its values replace the day totals instead of adding to
                ' them.
                NowMonth.RowFilter = "date = '" & Now.Day.ToString & "'"
                If NowMonth.Count > 0 Then

                    ReceiveDataSum = CLng(NowMonth(0).Row("receive"))
                    SentDataSum = CLng(NowMonth(0).Row("sent"))
                    txt_ByteToday.TextValue = FormatNumber((ReceiveDataSum + SentDataSum) \ 1024, 0, TriState.True, TriState.False, TriState.True)
                    txt_PacketToday.TextValue = (ReceiveDataSum + SentDataSum) \ 128
                End If

                ' The filter then switches to days before today, so the month figure leaves out
                ' today. With no earlier rows, both month fields show 0.
                NowMonth.RowFilter = "date < '" & Now.Day.ToString & "'"
                If NowMonth.Count > 0 Then
                    For i = 0 To NowMonth.Count - 1
                        NowMonthSum = NowMonthSum + CLng(NowMonth(i).Row("receive")) + CLng(NowMonth(i).Row("sent"))
                    Next
                    txt_ByteMonth1.TextValue = FormatNumber(NowMonthSum \ 1024, 0, TriState.True, TriState.False, TriState.True)
                    txt_PacketMonth1.TextValue = NowMonthSum \ 128
                Else
                    txt_ByteMonth1.TextValue = 0
                    txt_PacketMonth1.TextValue = 0
                End If
            End If
            ' Get_Plan and GraphDrow run only after the totals are on screen and the plan combo
            ' has its selection.
            Get_Plan()
            GraphDrow()
            '開始ボタン処理
            Timer1.Interval = 100
            Timer1.Enabled = True
            ' The saved seconds become milliseconds: a value of 60 gives 60000. Timer1, by
            ' comparison, ticks every 100 ms.
            Timer2.Interval = (cls.Save_Second) * 1000
            Timer2.Enabled = True

            Me.ResumeLayout(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim ErrLogText = "■MainForm_Load②■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            WriteText(ErrLogText, "\log.txt", False, False)
        End Try


    End Sub
#End Region

#Region "月額プラン調査"
    ''' <summary>
    ''' Rebuilds the plan text in lbl_Plan and sets the four money fields for the plan whose id
    ''' equals the combo's selected index. The RowFilter set here stays on plan_data after the
    ''' method returns.
    ''' </summary>
    Private Sub Get_Plan()
        Dim sb As New System.Text.StringBuilder
        Dim arrStep() As String
        Try
            ' Each money field starts at "0", so any field that Get_Packet leaves unchanged ends
            ' up showing "定額内" below.
            txt_MoneyToday.TextValue = "0"
            txt_MoneyMonth1.TextValue = "0"
            txt_MoneyMonth2.TextValue = "0"
            txt_MoneyMonth3.TextValue = "0"
            plan_data.RowFilter = "id ='" & cmb_Plan.SelectedIndex.ToString & "'"
            If plan_data.Count > 0 Then
                sb.Append(plan_data(0).Row("plan_name").ToString.Replace("W:", "【ウィルコム】").Replace("D:", "【ドコモ】").Replace("A:", "【au】").Replace("S:", "【ソフトバンク】").Replace("E:", "【イーモバイル】") & vbCrLf)
                ' The plan column holds steps separated by semicolons, each written as
                ' digits-digits:decimal. For example, "0-100:0.1;100-200:0.05" gives two steps.
                arrStep = plan_data(0).Row("plan").ToString.Split(";")
                Dim StepText As String
                For Each StepText In arrStep
                    Dim regK As New System.Text.RegularExpressions.Regex( _
                        "(?<1>[0-9]*)-(?<2>[0-9]*):(?<3>[0-9.]*)" _
                        , _
                        System.Text.RegularExpressions.RegexOptions.Compiled Or _
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase _
                    )
                    Dim mat As System.Text.RegularExpressions.Match = regK.Match(StepText)
                    ' Each match passes its two digit groups, the decimal text and the shared
                    ' builder to Get_Packet. Because every group uses *, empty groups also match,
                    ' and one step string can hold several matches.
                    While mat.Success
                        Get_Packet(mat.Groups(1).Value, mat.Groups(2).Value, mat.Groups(3).Value, sb)
                        mat = mat.NextMatch()
                    End While
                Next
            End If
            ' Any decimal part is cut off, not rounded, so "123.9" becomes "123".
            If InStr(txt_MoneyToday.TextValue, ".") > 0 Then
                txt_MoneyToday.TextValue = Microsoft.VisualBasic.Left(txt_MoneyToday.TextValue.ToString, txt_MoneyToday.TextValue.ToString.IndexOf("."))
            End If
            If InStr(txt_MoneyMonth1.TextValue, ".") > 0 Then
                txt_MoneyMonth1.TextValue = Microsoft.VisualBasic.Left(txt_MoneyMonth1.TextValue.ToString, txt_MoneyMonth1.TextValue.ToString.IndexOf("."))
            End If
            If InStr(txt_MoneyMonth2.TextValue, ".") > 0 Then
                txt_MoneyMonth2.TextValue = Microsoft.VisualBasic.Left(txt_MoneyMonth2.TextValue.ToString, txt_MoneyMonth2.TextValue.ToString.IndexOf("."))
            End If
            If InStr(txt_MoneyMonth3.TextValue, ".") > 0 Then
                txt_MoneyMonth3.TextValue = Microsoft.VisualBasic.Left(txt_MoneyMonth3.TextValue.ToString, txt_MoneyMonth3.TextValue.ToString.IndexOf("."))
            End If
            ' A field still at "0" after the cut shows "定額内", and so does one that was "0.4".
            If txt_MoneyToday.TextValue = "0" Then
                txt_MoneyToday.TextValue = "定額内"
            End If
            If txt_MoneyMonth1.TextValue = "0" Then
                txt_MoneyMonth1.TextValue = "定額内"
            End If
            If txt_MoneyMonth2.TextValue = "0" Then
                txt_MoneyMonth2.TextValue = "定額内"
            End If
            If txt_MoneyMonth3.TextValue = "0" Then
                txt_MoneyMonth3.TextValue = "定額内"
            End If

            ' The label shows the display name line followed by whatever Get_Packet appended to
            ' the builder.
            lbl_Plan.Text = sb.ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim ErrLogText = "■Get_Plan■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            WriteText(ErrLogText, "\log.txt", False, False)
        End Try
    End Sub
#End Region


End Class
