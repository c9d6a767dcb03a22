' Keeps per-day traffic files for each month under the assembly's data folder, draws three months
' of them as a bar chart, and runs two timers, one for the first-run notice and one for counting
' connection traffic. packet_dv reads one month's comma-separated file into a DataView with date,
' receive, sent and web columns. packet_save rewrites the current month's file from such a view
' and puts new totals in today's line. GraphDrow scales the PrePreMonth, PreMonth and NowMonth
' views and the month sums into a bitmap shown by pb_Graph. Timer2 reads connection counts from
' the registry and passes matching interfaces' statistics to Packet_Count. Each routine shows any
' error in a message box and adds it to log.txt through WriteText.
Option Explicit On

Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Imports System.Drawing.Text
Imports Microsoft.Win32
Imports Microsoft.WindowsCE.Forms
Imports System.Threading


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "Definitions"

#End Region

#Region "プログラム"
    ''' <summary>
    ''' Reads data\yyyymm.dat beside the assembly. Each line should hold four comma-separated fields
    ''' in column order, and ItemArray converts them to the column types. A line with more fields
    ''' than columns, or text that cannot convert, raises an error that the Catch handles. A missing
    ''' file gives an empty view.
    ''' </summary>
    Private Function packet_dv(ByVal yyyymm As String) As DataView

        Dim DbData As DataTable = New DataTable
        Dim DbDataRow As DataRow

        Try

            '基本情報のデータテーブルを作る
            'データテーブルにデータ項目を定義する
            DbData.Columns.Add(New DataColumn("date", GetType(Integer)))
            DbData.Columns.Add(New DataColumn("receive", GetType(Int64)))
            DbData.Columns.Add(New DataColumn("sent", GetType(Int64)))
            DbData.Columns.Add(New DataColumn("web", GetType(Int64)))
            ' FileName is a field that packet_save also sets, so it holds whichever path was built
            ' last.
            FileName = MainClass.GetAssmblyDirecrtory() & "\data\" & yyyymm & ".dat"

            'ファイルの存在判定
            If File.Exists(FileName) = True Then   '正常に動作するファイル

                ' The stream is kept in the Shared fs, so the Finally block below closes it also when
                ' a line fails to read.
                fs = New FileStream(FileName, FileMode.OpenOrCreate, FileAccess.Read)
                Dim sr As New StreamReader(fs, enc_jis)

                Dim fields(), strData As String

                Do While sr.EndOfStream = False
                    strData = sr.ReadLine

                    fields = strData.Split(",")

                    DbDataRow = DbData.NewRow

                    'データテーブルにデータを追加する
                    DbDataRow.ItemArray = fields
                    DbData.Rows.Add(DbDataRow)

                Loop
                fs.Close()
                fs = Nothing

                sr.Close()
                sr = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim str As String
            ' Each log entry is the routine name, the time, a marker run and the message, then a
            ' blank line. Every handler in this class calls WriteText with False, False.
            str = "■packet_dv■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            Call WriteText(str, "\log.txt", False, False)
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

        End Try
        ' The view is built after the Try, so it is returned whether the file was read, missing or
        ' failed partway. On failure it holds the rows read before the error.
        packet_dv = New DataView(DbData)

    End Function

    ''' <summary>
    ''' Rewrites the current month's file. If the file exists, rows of packet_dv dated before today
    ''' are copied back in date order, then a line with the given totals for today is appended.
    ''' Example on day 15 with rows for days 1 to 15: days 1 to 14 are kept and day 15 is replaced.
    ''' If the file does not exist, the new file holds only today's line. The Sort and RowFilter set
    ''' here remain on the caller's view.
    ''' </summary>
    Private Sub packet_save(ByVal packet_dv As DataView, ByVal receive As Int64, ByVal sent As Int64, ByVal web As Int64)
        Dim blnRtn As Boolean = True
        Dim strb As New StringBuilder

        Try
            ' The month comes from the clock, not from the view, so the view passed in should hold
            ' the current month's rows.
            FileName = MainClass.GetAssmblyDirecrtory() & "\data\" & Format(Now(), "yyyyMM") & ".dat"

            'ファイルの存在判定
            If File.Exists(FileName) = True Then   '正常に動作するファイル

                ' After the delete, the earlier rows exist only in packet_dv until the writer
                ' below stores them again.
                File.Delete(FileName)

                If Not packet_dv Is Nothing Then

                    packet_dv.Sort = "date"

                    'フィルタをかける
                    packet_dv.RowFilter = "date < '" & Now.Day.ToString & "' "

                    Dim intCnt As Integer
                    If packet_dv.Count > 0 Then
                        For intCnt = 0 To packet_dv.Count - 1
                            ' Fields are written in the order date, receive, sent, web, which is
                            ' the column order packet_dv expects when it reads the file back.
                            strb.Append(packet_dv.Item(intCnt).Row.Item("date") & "," & _
                            packet_dv.Item(intCnt).Row.Item("receive") & "," & _
                            packet_dv.Item(intCnt).Row.Item("sent") & "," & _
                            packet_dv.Item(intCnt).Row.Item("web") & vbCrLf)
                        Next
                    End If

                End If

            End If

            ' The date field is only the day of the month, which matches the date values copied
            ' above.
            strb.Append(Now.Day.ToString & "," & receive & "," & sent & "," & web & vbCrLf)

            ' Append is False, so the whole file is replaced by the built text.
            Dim sw As New StreamWriter(FileName, False, Encoding.GetEncoding(932))   '932(shift_jis)
            sw.Write(strb.ToString)
            sw.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim str As String
            str = "■packet_save■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            Call WriteText(str, "\log.txt", False, False)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the three-month chart into a new bitmap shown by pb_Graph. The x axis has 96 day
    ''' slots: the month before last starts at slot 0, last month at 32 and the current month at 64,
    ''' and each slot is Graph_Scale pixels wide. All bar heights share one KB-per-pixel figure
    ''' taken from the largest month sum. Two gridlines mark a rounded value and half of it.
    ''' </summary>
    Private Sub GraphDrow()
        '色の設定
        Dim StringColor As Color = Color.Black '文字

        Dim SolidColor As Color = Color.LightYellow '塗りつぶし
        Dim BackLineColor As Color = Color.LightGray         '背景

        Dim objGrp As Graphics = Nothing

        Dim intSum As Long = 0

        Dim objMsgFont As New LogFont
        objMsgFont.Quality = LogFontQuality.ClearType
        objMsgFont.FaceName = "Tahoma"
        objMsgFont.Width = 6
        objMsgFont.Height = 12
        Dim gf As Font = New Font(objMsgFont.FaceName, objMsgFont.Height, GraphicsUnit.Pixel)

        Dim ThinPen As New Pen(StringColor, 1)
        Dim ThickPen As New Pen(StringColor, 2)
        Dim RunningTotalPen As New Pen(Color.Red, 1)

        Dim BackLinePen As New Pen(BackLineColor, 1)
        Dim intKBPerPixel As Long

        Dim cnt As Integer
        Dim intMargin As Integer = 10
        Dim DrawRect As Rectangle
        Dim RectWidth As Integer = 10
        Dim RectHeigh As Integer = 5
        Dim UnderSpace As Integer = 60


        Dim strLabel As String
        Dim Point1 As Point
        Dim FillBrush As SolidBrush

        ' 前々月データ
        Dim wkPrePreData As Int64
        Dim wkPrePreTime As Integer
        Dim wkPrePrePoint() As Drawing.Point


        ' 前月データ
        Dim wkPreData As Int64
        Dim wkPreTime As Integer
        Dim wkPrePoint() As Drawing.Point

        ' 今月データ
        Dim wkNowData As Int64
        Dim wkNowTime As Integer
        Dim wkNowPoint() As Drawing.Point

        ' UnderSpace is the room below the frame for month labels. It is 20 only on HIGH
        ' resolution screens whose working-area width plus height is at most 1000, and 60
        ' otherwise.
        Select Case MainClass.CheckResolution()
            Case MainClass.Resolution.HIGH
                ' ★グラフレイアウト
                If Screen.PrimaryScreen.WorkingArea.Width + _
                    Screen.PrimaryScreen.WorkingArea.Height > 1000 Then
                    UnderSpace = 60
                Else
                    UnderSpace = 20
                End If
            Case Else

                UnderSpace = 60
        End Select

        Dim Graph_Top As Integer
        Dim Graph_Bottom As Integer
        Dim Graph_Left As Integer
        Dim Graph_Right As Integer

        Dim Graph_Hight As Integer
        Dim Graph_Width As Integer
        Dim Graph_Scale As Integer      '1日に対して何ピクセルか?


        ' This Graph_Width is only a first estimate. The scale choice below replaces it with an
        ' exact multiple of 96.
        Graph_Width = pb_Graph.Width - RectHeigh - intMargin   '横96日
        Graph_Hight = pb_Graph.Height - RectWidth - UnderSpace '縦は可変(下は数字が入る)

        Graph_Left = intMargin                                  '左上
        Graph_Right = pb_Graph.Width - intMargin                '右上
        Graph_Bottom = pb_Graph.Height - UnderSpace             '両下
        Graph_Top = RectWidth

        ' Picks the largest per-day width from 2 to 8 pixels whose 96 slots fit the estimate.
        ' Example: a 380 px box gives 380 - 5 - 10 = 365, which exceeds 288 but not 384, so
        ' Graph_Scale is 3 and the frame is 288 px wide. At 288 or less the scale is 2 and the
        ' frame is 192 px, whatever the box width.
        Graph_Scale = 2
        If Graph_Width > 764 Then
            Graph_Scale = 8
            Graph_Width = 96 * 8

        ElseIf Graph_Width > 96 * 7 Then
            Graph_Scale = 7
            Graph_Width = 96 * 7

        ElseIf Graph_Width > 96 * 6 Then
            Graph_Scale = 6
            Graph_Width = 96 * 6

        ElseIf Graph_Width > 96 * 5 Then
            Graph_Scale = 5
            Graph_Width = 96 * 5

        ElseIf Graph_Width > 96 * 4 Then
            Graph_Scale = 4
            Graph_Width = 96 * 4

        ElseIf Graph_Width > 96 * 3 Then
            Graph_Scale = 3
            Graph_Width = 96 * 3
        Else '96 * 2
            Graph_Scale = 2
            Graph_Width = 96 * 2

        End If

        ' Graph_Right follows the snapped width, so the gridlines end at the frame edge and not at
        ' the box edge.
        Graph_Right = Graph_Width + Graph_Left

        Dim RunningTotal As Int64 = 0

        Try
            'サイズに応じて固定をずらせるように
            pb_Graph.BackColor = Color.White

            ' The bitmap is assigned to pb_Graph before drawing, so all drawing through objGrp
            ' appears in the picture box. A new bitmap is made on every call.
            Dim bmp As Bitmap = New Bitmap(pb_Graph.Width, pb_Graph.Height)
            pb_Graph.Image = bmp
            objGrp = Graphics.FromImage(bmp)

            objGrp.Clear(Color.Transparent)

            objGrp.DrawRectangle(ThickPen, Graph_Left, Graph_Top, Graph_Width, Graph_Hight)

            ' Month labels sit under slots 15, 45 and 75, near the middle of each month block.
            ' AddMonths handles the year change, so in January the labels read 11, 12 and 1.
            objGrp.DrawString(Now.AddMonths(-2).Month.ToString & "月", gf, New SolidBrush(Color.Black), Graph_Scale * 15 + Graph_Left + 1, Graph_Bottom + 10)
            objGrp.DrawString(Now.AddMonths(-1).Month.ToString & "月", gf, New SolidBrush(Color.Black), Graph_Scale * 45 + Graph_Left + 1, Graph_Bottom + 10)
            objGrp.DrawString(Now.AddMonths(0).Month.ToString & "月", gf, New SolidBrush(Color.Black), Graph_Scale * 75 + Graph_Left + 1, Graph_Bottom + 10)
            ' The ticks at slots 32 and 64 mark where last month and the current month begin.
            objGrp.DrawLine(ThinPen, Graph_Scale * 32 + Graph_Left + 1, Graph_Bottom, Graph_Scale * 32 + Graph_Left + 1, Graph_Bottom + 10)
            objGrp.DrawLine(ThinPen, Graph_Scale * 64 + Graph_Left + 1, Graph_Bottom, Graph_Scale * 64 + Graph_Left + 1, Graph_Bottom + 10)

            ' MAX設定各月のサム比較して大きい数字の月をセット
            '  KB単位
            If PrePreMonthSum < PreMonthSum Then
                If PreMonthSum < (NowMonthSum + ReceiveDataSum + SentDataSum) Then
                    If ((NowMonthSum + ReceiveDataSum + SentDataSum) \ 1024) <> 0 Then
                        intSum = (NowMonthSum + ReceiveDataSum + SentDataSum) \ 1024
                    End If
                Else
                    If (PreMonthSum \ 1024) <> 0 Then
                        intSum = PreMonthSum \ 1024
                    End If
                End If

            Else
                If PrePreMonthSum < (NowMonthSum + ReceiveDataSum + SentDataSum) Then
                    If ((NowMonthSum + ReceiveDataSum + SentDataSum) \ 1024) <> 0 Then
                        intSum = (NowMonthSum + ReceiveDataSum + SentDataSum) \ 1024
                    End If
                Else
                    If (PrePreMonthSum \ 1024) <> 0 Then
                        intSum = PrePreMonthSum \ 1024
                    Else

                        'すべて０のときは、今日の総和を基準とする
                        If (NowMonthSum + ReceiveDataSum + SentDataSum) = 0 Then

                            If ((ReceiveDataSum + SentDataSum) \ 1024) <> 0 Then
                                intSum = (ReceiveDataSum + SentDataSum) \ 1024
                            End If

                        End If

                    End If
                End If
            End If

            ' A largest month of 30,000 KB over a 150 px frame gives 200 KB per pixel of bar
            ' height. Below Graph_Hight KB it is 0, and only the frame and month labels are drawn.
            intKBPerPixel = intSum \ Graph_Hight
            If intKBPerPixel = 0 Then
                objGrp.Dispose()
                gf.Dispose()
                ThinPen.Dispose()
                ThickPen.Dispose()
                RunningTotalPen.Dispose()
                Exit Sub
            End If

            'KB単位に修正
            strLabel = (CInt(Strings.Left(intSum.ToString, 1)) - 1).ToString
            For cnt = 1 To (intSum.ToString.Length - 1)
                strLabel &= "0"
            Next
            ' The gridline is one step of the leading digit below the largest month, 2,000 KB for
            ' 3,500 KB. A month that starts with 1 steps down to the digit below: 900 KB for 1,500 KB.
            If strLabel.StartsWith("0") Then strLabel = "9" & Mid(strLabel, 3)

            ' The red line starts at the bottom-left corner of the block for the month before
            ' last.
            Point1 = New Point(intMargin + 1, Graph_Bottom)

            ' The gridline sits label \ intKBPerPixel pixels above the bottom, so 2,000 KB at 200
            ' KB/px is 10 px. Its text is placed at Graph_Hight - px + 10, which equals
            ' Graph_Bottom - px, so the top of the text meets the line.
            objGrp.DrawLine(BackLinePen, intMargin + 1, CInt(Graph_Bottom - (CLng(strLabel) \ intKBPerPixel)), Graph_Right - 1, CInt(Graph_Bottom - (CLng(strLabel) \ intKBPerPixel)))
            objGrp.DrawString(FormatNumber(CInt(strLabel), 0, TriState.True, TriState.False, TriState.True) & " KB", gf, New SolidBrush(Color.Black), intMargin + 5, Graph_Hight - ((CLng(strLabel) \ intKBPerPixel)) + 10)

            ' The second gridline is at half that height and shows half the value. Integer
            ' division drops any remainder, so 900 KB gives 450 KB.
            objGrp.DrawLine(BackLinePen, intMargin + 1, CInt(Graph_Bottom - (CLng(strLabel) \ intKBPerPixel \ 2)), Graph_Right - 1, CInt(Graph_Bottom - (CLng(strLabel) \ intKBPerPixel \ 2)))
            objGrp.DrawString(FormatNumber(CInt(strLabel) \ 2, 0, TriState.True, TriState.False, TriState.True) & " KB", gf, New SolidBrush(Color.Black), intMargin + 5, Graph_Hight - ((CLng(strLabel) \ intKBPerPixel \ 2)) + 10)


            ' 前々月の分表示
            For wkPrePreTime = 0 To PrePreMonth.Count - 1
                ' Bytes \ intKBPerPixel \ 1024 gives bar height in pixels: 2,048,000 bytes
                ' at 200 KB/px gives 10 px.
                wkPrePreData = (CLng(PrePreMonth.Item(wkPrePreTime).Row.Item("receive")) + CLng(PrePreMonth.Item(wkPrePreTime).Row.Item("sent"))) \ intKBPerPixel \ 1024
                ' The month's running pixel total draws the red line. It is reset, and
                ' Point1 is moved to the block's start, at each new month.
                RunningTotal = RunningTotal + wkPrePreData
                ' Each bar is Graph_Scale wide at slot date and rises wkPrePreData pixels from
                ' Graph_Bottom. The web column does not count toward the height.
                DrawRect = New Rectangle(CLng(PrePreMonth.Item(wkPrePreTime).Row.Item("date")) * Graph_Scale + Graph_Left + 1, Graph_Bottom - wkPrePreData, Graph_Scale, wkPrePreData)
                FillBrush = New SolidBrush(SolidColor)
                objGrp.FillRectangle(FillBrush, DrawRect)
                objGrp.DrawRectangle(ThinPen, DrawRect)
                ' Each red segment joins the previous point to this day's running total, so days
                ' without rows become one straight slope.
                wkPrePrePoint = New System.Drawing.Point() {Point1, New Point(CLng(PrePreMonth.Item(wkPrePreTime).Row.Item("date")) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)}

                objGrp.DrawLines(RunningTotalPen, wkPrePrePoint)
                Point1 = New Point(CLng(PrePreMonth.Item(wkPrePreTime).Row.Item("date")) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)
            Next

            ' 前月の分表示
            RunningTotal = 0
            ' Last month's block starts at slot 32, and its red line starts at that block's
            ' bottom-left corner.
            Point1 = New Point(32 * Graph_Scale + Graph_Left + 1, Graph_Bottom)
            For wkPreTime = 0 To PreMonth.Count - 1
                wkPreData = (CLng(PreMonth.Item(wkPreTime).Row.Item("receive")) + CLng(PreMonth.Item(wkPreTime).Row.Item("sent"))) \ intKBPerPixel \ 1024
                RunningTotal = RunningTotal + wkPreData
                ' Adding 32 places day 1 at slot 33 and day 31 at slot 63.
                DrawRect = New Rectangle((CLng(PreMonth.Item(wkPreTime).Row.Item("date")) + 32) * Graph_Scale + Graph_Left + 1, Graph_Bottom - wkPreData, Graph_Scale, wkPreData)
                FillBrush = New SolidBrush(SolidColor)
                objGrp.FillRectangle(FillBrush, DrawRect)
                objGrp.DrawRectangle(ThinPen, DrawRect)
                wkPrePoint = New System.Drawing.Point() {Point1, New Point((CLng(PreMonth.Item(wkPreTime).Row.Item("date")) + 32) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)}

                objGrp.DrawLines(RunningTotalPen, wkPrePoint)
                Point1 = New Point((CLng(PreMonth.Item(wkPreTime).Row.Item("date")) + 32) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)
            Next

            ' 今月の分表示
            RunningTotal = 0
            ' The current month's line starts at slot 64, and its days occupy slots 65 onward.
            Point1 = New Point(64 * Graph_Scale + Graph_Left + 1, Graph_Bottom)
            ' Today's row is shown and later rows are hidden. The filter stays set on NowMonth
            ' after this call.
            NowMonth.RowFilter = "date <= '" & Now().Day.ToString & "'"
            For wkNowTime = 0 To NowMonth.Count - 1
                wkNowData = (CLng(NowMonth.Item(wkNowTime).Row.Item("receive")) + CLng(NowMonth.Item(wkNowTime).Row.Item("sent"))) \ intKBPerPixel \ 1024
                RunningTotal = RunningTotal + wkNowData
                DrawRect = New Rectangle((CLng(NowMonth.Item(wkNowTime).Row.Item("date")) + 64) * Graph_Scale + Graph_Left + 1, Graph_Bottom - wkNowData, Graph_Scale, wkNowData)
                FillBrush = New SolidBrush(SolidColor)
                objGrp.FillRectangle(FillBrush, DrawRect)
                objGrp.DrawRectangle(ThinPen, DrawRect)
                wkNowPoint = New System.Drawing.Point() {Point1, New Point((CLng(NowMonth.Item(wkNowTime).Row.Item("date")) + 64) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)}

                objGrp.DrawLines(RunningTotalPen, wkNowPoint)
                Point1 = New Point((CLng(NowMonth.Item(wkNowTime).Row.Item("date")) + 64) * Graph_Scale + Graph_Left + 1, Graph_Bottom - RunningTotal)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim str As String
            str = "■GraphDrow■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            Call WriteText(str, "\log.txt", False, False)
        Finally
            objGrp.Dispose()
            gf.Dispose()
            ThinPen.Dispose()
            ThickPen.Dispose()
            RunningTotalPen.Dispose()
            GC.Collect()
        End Try

    End Sub

#End Region

#Region "OS制御"

    ''' <summary>
    ''' While ConfigFlag is False, the first tick that finds the form visible calls ShowWindow with
    ''' command 6 on the form's handle and then stops the timer. If the form is not visible, the
    ''' timer keeps running and later ticks try again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try
            If ConfigFlag = False Then
                If Me.Visible = True Then
                    ShowWindow(CInt(Me.Handle), 6)
                    Timer1.Enabled = False
                End If
                '設定ファイルができた後の処理


            Else
                ' The timer is stopped before the modal message box, because a form timer keeps
                ' ticking while the box is open and would show the box again.
                Timer1.Enabled = False
                MessageBox.Show("初回起動のため初期ファイルを作成しました。" & vbCrLf & "次回の起動からは起動時自動的にフォームは閉じられます。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If

            GC.Collect()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim str As String
            str = "■Timer1_Tick■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            Call WriteText(str, "\log.txt", False, False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' On each tick, reads the Count value under the modem and cellular connection state keys. If
    ''' either value is "1", walks the network interfaces and passes the chosen ones' statistics to
    ''' Packet_Count together with the HKCU Software\PackeSta key. The registry keys are closed in
    ''' Finally on every path.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Dim wkimodemsistate_count As String = ""
        Dim wkigprsstate_count As String = ""
        Dim intControl As Integer = 0

        ' CreateSubKey opens the key for writing and creates it on first use.
        Dim pktFolder As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\PackeSta")
        'レ一ドオンリ一で開く
        Dim imodemsistate_key As RegistryKey = Registry.LocalMachine.OpenSubKey("System\state\Connections\Modem")
        Dim igprsstate_key As RegistryKey = Registry.LocalMachine.OpenSubKey("System\state\Connections\Cellular")

        Try
            If imodemsistate_key IsNot Nothing Then
                ' If the key has no Count value, ToString fails. The Catch then shows and logs the
                ' error, and no traffic is counted on that tick.
                wkimodemsistate_count = imodemsistate_key.GetValue("Count").ToString()
                imodemsistate_key.Close()

            End If

            If igprsstate_key IsNot Nothing Then
                wkigprsstate_count = igprsstate_key.GetValue("Count").ToString()
                igprsstate_key.Close()

            End If

            If wkimodemsistate_count = "1" Or wkigprsstate_count = "1" Then
                '各インターフェイスの取得

                Dim ni() As network.NetworkInterface = network.NetworkInterface.GetAllNetworkInterfaces()
                ' intControl numbers the interfaces from 1, in the order GetAllNetworkInterfaces
                ' returns them.
                intControl = 0
                For Each n As network.NetworkInterface In ni
                    '各種情報の取得
                    Dim ip As network.IPInterfaceStatistics = n.GetIPInterfaceProperties.GetIPInterfaceStatistics

                    intControl = intControl + 1
                    If chk_Interface.Checked = True Then
                        ' With chk_Interface checked, only the second interface is counted,
                        ' whatever its type.
                        If intControl = 2 Then
                            Packet_Count(ip, pktFolder)

                        End If
                    Else
                        ' Otherwise every PPP interface and every interface of type 48 is counted,
                        ' so more than one interface can feed Packet_Count in a single tick.
                        If ip.TypeOfInterface = network.InterfaceType.Ppp Or ip.TypeOfInterface = 48 Then
                            Packet_Count(ip, pktFolder)

                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim str As String
            str = "■Timer2_Tick■" & Now() & "■■■■■■■■■■■■■■■" & vbCrLf & ex.Message & vbCrLf & vbCrLf
            Call WriteText(str, "\log.txt", False, False)

        Finally
            If pktFolder IsNot Nothing Then
                pktFolder.Close()
                pktFolder = Nothing
            End If
            If imodemsistate_key IsNot Nothing Then imodemsistate_key.Close()
            If igprsstate_key IsNot Nothing Then igprsstate_key.Close()
        End Try

    End Sub

End Class
