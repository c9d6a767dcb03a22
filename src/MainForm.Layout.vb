' Builds the main window, which shows data volume, packet counts and cost, and declares the
' per-instance fields the rest of the form works with. The window has a two-key soft-key menu, a
' tab strip and three full-size panels: a usage table, a scrollable graph picture and a settings
' form. The constructor picks a font size from the screen first, then creates every control,
' builds the menu tree and places controls in design units. Last, the form scales those units by
' DPI. Layout is suspended before any property is set and resumed only after the last control is
' added. The usage table is a grid of three columns (data amount, packet count, money) by four
' rows (today, this month up to yesterday, last month, the month before).
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports System.Security.Cryptography

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' FirstFlag is only stored in ConfigFlag here, and nothing in the build below reads it. Field
    ''' initializers, including FontSize = 6 and ConfigFlag = False, run right after MyBase.New(),
    ''' so every assignment in this body overrides them.
    ''' </summary>
    Public Sub New(ByVal FirstFlag As Boolean)
        MyBase.New()

        ConfigFlag = FirstFlag
        ' The font size must be settled before any control is created, because each Font below
        ' takes FontSize's value when it is constructed; changing FontSize later would not resize
        ' existing text. VB's And evaluates both operands, so the screen width is read even when
        ' the resolution is not HIGH. Example: a HIGH screen 480 pixels wide gets 12, while one
        ' 240 wide gets 6.
        If MainClass.CheckResolution = MainClass.Resolution.HIGH And Screen.PrimaryScreen.WorkingArea.Width > 400 Then
            '大きい画面の場合はフォントサイズを大きく
            FontSize = 12
        Else
            '小さい画面の場合はフォントサイズを小さく
            FontSize = 6
        End If

        ' Every control object is created before any property is set or any control is parented,
        ' so the later Add calls never receive a Nothing reference.
        Me.mnu_version = New System.Windows.Forms.MenuItem
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnu_Left = New System.Windows.Forms.MenuItem
        Me.mnu_Data = New System.Windows.Forms.MenuItem
        Me.mnu_GetPacket = New System.Windows.Forms.MenuItem
        Me.mnu_Delete = New System.Windows.Forms.MenuItem
        Me.mnu_DataForcus = New System.Windows.Forms.MenuItem
        Me.mnu_Graph = New System.Windows.Forms.MenuItem
        Me.mnu_ReDraw = New System.Windows.Forms.MenuItem
        Me.mnu_GraphForcus = New System.Windows.Forms.MenuItem
        Me.mnu_Config = New System.Windows.Forms.MenuItem
        Me.mnu_Save = New System.Windows.Forms.MenuItem
        Me.mnu_ConfigForcus = New System.Windows.Forms.MenuItem
        Me.mnu_MyWillcom = New System.Windows.Forms.MenuItem
        Me.mnu_MyWillcomGet = New System.Windows.Forms.MenuItem
        Me.mnu_MyWillcomForcus = New System.Windows.Forms.MenuItem
        Me.mnu_End = New System.Windows.Forms.MenuItem
        Me.mnu_Right = New System.Windows.Forms.MenuItem
        Me.mnu_Close = New System.Windows.Forms.MenuItem
        Me.lbl_ByteMonth3 = New System.Windows.Forms.Label
        Me.lbl_ByteMonth2 = New System.Windows.Forms.Label
        Me.lbl_ByteMonth1 = New System.Windows.Forms.Label
        Me.lbl_ByteToday = New System.Windows.Forms.Label
        Me.lbl_ConfigPlan = New System.Windows.Forms.Label
        Me.lbl_Byte = New System.Windows.Forms.Label
        Me.lbl_Packet = New System.Windows.Forms.Label
        Me.lbl_Monay = New System.Windows.Forms.Label
        Me.lbl_Plan = New System.Windows.Forms.Label
        Me.pnl_Graph = New System.Windows.Forms.Panel
        Me.pb_Graph = New System.Windows.Forms.PictureBox
        Me.chk_Registry = New System.Windows.Forms.CheckBox
        Me.chk_Hide = New System.Windows.Forms.CheckBox
        Me.chk_Interface = New System.Windows.Forms.CheckBox
        Me.txt_Interval = New System.Windows.Forms.TextBox
        Me.lbl_PacketAlert2 = New System.Windows.Forms.Label
        Me.txt_PacketAlert2 = New System.Windows.Forms.TextBox
        Me.lbl_PacketAlert1 = New System.Windows.Forms.Label
        Me.chk_Alert = New System.Windows.Forms.CheckBox
        Me.lbl_Interval_second = New System.Windows.Forms.Label
        Me.txt_PacketAlert1 = New System.Windows.Forms.TextBox
        Me.lbl_Interval = New System.Windows.Forms.Label
        Me.cmb_Plan = New System.Windows.Forms.ComboBox
        Me.lbl_MyWillcomTitle = New System.Windows.Forms.Label
        Me.lbl_MyWillcomWarning = New System.Windows.Forms.Label
        Me.lbl_Phone = New System.Windows.Forms.Label
        Me.lbl_Pass = New System.Windows.Forms.Label
        Me.lbl_ID = New System.Windows.Forms.Label
        Me.txt_Phone = New System.Windows.Forms.TextBox
        Me.txt_Pass = New System.Windows.Forms.TextBox
        Me.txt_ID = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.pnl_Main = New System.Windows.Forms.Panel
        Me.txt_MoneyMonth3 = New uc_TextBox
        Me.txt_MoneyMonth2 = New uc_TextBox
        Me.txt_MoneyMonth1 = New uc_TextBox
        Me.txt_MoneyToday = New uc_TextBox
        Me.txt_PacketMonth3 = New uc_TextBox
        Me.txt_PacketMonth2 = New uc_TextBox
        Me.txt_PacketMonth1 = New uc_TextBox
        Me.txt_PacketToday = New uc_TextBox
        Me.txt_ByteToday = New uc_TextBox
        Me.txt_ByteMonth3 = New uc_TextBox
        Me.txt_ByteMonth1 = New uc_TextBox
        Me.txt_ByteMonth2 = New uc_TextBox
        Me.SmartphoneTab1 = New Network.SmartphoneTab
        Me.pnl_Config = New System.Windows.Forms.Panel
        Me.pnl_MyWillcom = New System.Windows.Forms.Panel
        ' Layout stays suspended on the tab strip, the two panels and the form until the end of
        ' the constructor, so docking and scaling run once, after all sizes and children are in
        ' place, rather than after every assignment.
        Me.SmartphoneTab1.SuspendLayout()
        Me.pnl_Main.SuspendLayout()
        Me.pnl_Graph.SuspendLayout()
        Me.pnl_Config.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.mnu_Left)
        ' The left soft key opens a cascading menu and the right one is a single tab-moving
        ' command. Items appear in the order of the Add calls, so Close comes first, then the
        ' resident-exit item, then the three tab submenus.
        Me.mainMenu1.MenuItems.Add(Me.mnu_Right)
        Me.mnu_Left.Text = "メニュー"
        Me.mnu_Right.Text = "タブ移動"
        Me.mnu_Left.MenuItems.Add(Me.mnu_Close)
        Me.mnu_Left.MenuItems.Add(Me.mnu_End)
        Me.mnu_Left.MenuItems.Add(Me.mnu_Data)
        Me.mnu_Left.MenuItems.Add(Me.mnu_Graph)
        Me.mnu_Left.MenuItems.Add(Me.mnu_Config)
        Me.mnu_Close.Text = "閉じる"
        Me.mnu_End.Text = "常駐終了"
        Me.mnu_Data.Text = "データ"
        Me.mnu_Graph.Text = "グラフ"
        Me.mnu_Config.Text = "設定"
        ' Each tab submenu pairs that tab's own actions with a last item that moves to the tab:
        ' refetch and purge of data older than three months, redraw, and save settings with
        ' version info.
        Me.mnu_Data.MenuItems.Add(Me.mnu_GetPacket)
        Me.mnu_Data.MenuItems.Add(Me.mnu_Delete)
        Me.mnu_Data.MenuItems.Add(Me.mnu_DataForcus)
        Me.mnu_Graph.MenuItems.Add(Me.mnu_ReDraw)
        Me.mnu_Graph.MenuItems.Add(Me.mnu_GraphForcus)
        Me.mnu_Config.MenuItems.Add(Me.mnu_Save)
        Me.mnu_Config.MenuItems.Add(Me.mnu_version)
        Me.mnu_Config.MenuItems.Add(Me.mnu_ConfigForcus)
        Me.mnu_GetPacket.Text = "再取得"
        Me.mnu_Delete.Text = "3ヶ月以上前データ削除"
        Me.mnu_DataForcus.Text = "このタブへ移動"
        Me.mnu_ReDraw.Text = "再描画"
        Me.mnu_GraphForcus.Text = "このタブへ移動"
        Me.mnu_Save.Text = "設定保存"
        Me.mnu_version.Text = "バージョン情報"
        Me.mnu_ConfigForcus.Text = "このタブへ移動"
        '
        'SmartphoneTab1
        '
        Me.SmartphoneTab1.Dock = System.Windows.Forms.DockStyle.Bottom
        ' Docked to the bottom, the strip keeps its 25-unit height while its width follows the
        ' form, so 800 is only a starting width.
        Me.SmartphoneTab1.Location = New System.Drawing.Point(0, 0)
        Me.SmartphoneTab1.Name = "SmartphoneTab1"
        Me.SmartphoneTab1.Size = New System.Drawing.Size(800, 25)
        Me.SmartphoneTab1.TabIndex = 0
        Me.SmartphoneTab1.Text = "SmartphoneTab1"
        Me.SmartphoneTab1.TabStop = True
        ' The three panels are added here as children of the tab strip, and each is also added to
        ' the form's own Controls further down.
        Me.SmartphoneTab1.Controls.Add(Me.pnl_Main)
        Me.SmartphoneTab1.Controls.Add(Me.pnl_Graph)
        Me.SmartphoneTab1.Controls.Add(Me.pnl_Config)
        '
        'lbl_Plan
        '
        Me.lbl_Plan.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' The plan label runs from x 4 to 224, spanning the table below it, and sits above the
        ' column headers at y 70.
        Me.lbl_Plan.Location = New System.Drawing.Point(4, 4)
        Me.lbl_Plan.Name = "lbl_Plan"
        Me.lbl_Plan.Size = New System.Drawing.Size(220, 40)
        Me.lbl_Plan.Text = "プラン"
        '
        'lbl_Byte
        '
        Me.lbl_Byte.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' Column headers share y 70 and start where their column of value boxes starts: bytes at
        ' 44 against boxes at 45, packets at 115 and money at 172.
        Me.lbl_Byte.Location = New System.Drawing.Point(44, 70)
        Me.lbl_Byte.Name = "lbl_Byte"
        Me.lbl_Byte.Size = New System.Drawing.Size(68, 9)
        Me.lbl_Byte.Text = "データ量(KB)"
        '
        'lbl_Packet
        '
        Me.lbl_Packet.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_Packet.Location = New System.Drawing.Point(115, 70)
        Me.lbl_Packet.Name = "lbl_Packet"
        Me.lbl_Packet.Size = New System.Drawing.Size(39, 9)
        Me.lbl_Packet.Text = "パケット数"
        '
        'lbl_Monay
        '
        Me.lbl_Monay.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_Monay.Location = New System.Drawing.Point(172, 70)
        Me.lbl_Monay.Name = "lbl_Monay"
        Me.lbl_Monay.Size = New System.Drawing.Size(41, 9)
        Me.lbl_Monay.Text = "換算（円）"
        '
        'lbl_ByteToday
        '
        Me.lbl_ByteToday.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' Row labels are right-aligned and all end at x 43, two units left of the value boxes at
        ' 45: 20 + 23 = 43 here, -1 + 44 for this month, 20 + 23 for last month and 10 + 33 for
        ' the month before.
        Me.lbl_ByteToday.Location = New System.Drawing.Point(20, 84)
        Me.lbl_ByteToday.Name = "lbl_ByteToday"
        Me.lbl_ByteToday.Size = New System.Drawing.Size(23, 9)
        Me.lbl_ByteToday.Text = "本日"
        Me.lbl_ByteToday.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_ByteMonth1
        '
        Me.lbl_ByteMonth1.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' Starting at x -1 lets the 44-unit width still end at 43. The label is 18 high because
        ' its text takes two lines, this month and the note that it runs to yesterday, and it
        ' lines up with the box at y 95.
        Me.lbl_ByteMonth1.Location = New System.Drawing.Point(-1, 95)
        Me.lbl_ByteMonth1.Name = "lbl_ByteMonth1"
        Me.lbl_ByteMonth1.Size = New System.Drawing.Size(44, 18)
        Me.lbl_ByteMonth1.Text = "       今月" & vbCrLf & "(昨日まで)"
        Me.lbl_ByteMonth1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_ByteMonth2
        '
        Me.lbl_ByteMonth2.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' Single-line row labels sit four units below the top of their boxes (84 against 80, 114
        ' against 110, 129 against 125), which centres them on the 16-high boxes.
        Me.lbl_ByteMonth2.Location = New System.Drawing.Point(20, 114)
        Me.lbl_ByteMonth2.Name = "lbl_ByteMonth2"
        Me.lbl_ByteMonth2.Size = New System.Drawing.Size(23, 9)
        Me.lbl_ByteMonth2.Text = "前月"
        Me.lbl_ByteMonth2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_ByteMonth3
        '
        Me.lbl_ByteMonth3.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_ByteMonth3.Location = New System.Drawing.Point(10, 129)
        Me.lbl_ByteMonth3.Name = "lbl_ByteMonth3"
        Me.lbl_ByteMonth3.Size = New System.Drawing.Size(33, 9)
        Me.lbl_ByteMonth3.Text = "前々月"
        Me.lbl_ByteMonth3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txt_ByteToday
        '
        Me.txt_ByteToday.BackColor = System.Drawing.Color.White
        ' The value boxes show their text through their lbl member, whose font is two points
        ' larger than the plain labels: 14 on large screens, 8 otherwise.
        Me.txt_ByteToday.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        ' Boxes in a column share x and step down 15 units per row (80, 95, 110, 125), one less
        ' than their 16-unit height, so neighbouring boxes overlap by one unit.
        Me.txt_ByteToday.Location = New System.Drawing.Point(45, 80)
        Me.txt_ByteToday.Name = "txt_ByteToday"
        Me.txt_ByteToday.Size = New System.Drawing.Size(68, 16)
        ' Tab indices run down each column in turn: bytes 54 to 57, packets 66 to 69, money 70 to
        ' 73.
        Me.txt_ByteToday.TabIndex = 54
        '
        'txt_ByteMonth1
        '
        Me.txt_ByteMonth1.BackColor = System.Drawing.Color.White
        Me.txt_ByteMonth1.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_ByteMonth1.Location = New System.Drawing.Point(45, 95)
        Me.txt_ByteMonth1.Name = "txt_ByteMonth1"
        Me.txt_ByteMonth1.Size = New System.Drawing.Size(68, 16)
        Me.txt_ByteMonth1.TabIndex = 55
        '
        'txt_ByteMonth2
        '
        Me.txt_ByteMonth2.BackColor = System.Drawing.Color.White
        Me.txt_ByteMonth2.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_ByteMonth2.Location = New System.Drawing.Point(45, 110)
        Me.txt_ByteMonth2.Name = "txt_ByteMonth2"
        Me.txt_ByteMonth2.Size = New System.Drawing.Size(68, 16)
        Me.txt_ByteMonth2.TabIndex = 56
        '
        'txt_ByteMonth3
        '
        Me.txt_ByteMonth3.BackColor = System.Drawing.Color.White
        Me.txt_ByteMonth3.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_ByteMonth3.Location = New System.Drawing.Point(45, 125)
        Me.txt_ByteMonth3.Name = "txt_ByteMonth3"
        Me.txt_ByteMonth3.Size = New System.Drawing.Size(68, 16)
        Me.txt_ByteMonth3.TabIndex = 57
        '
        'txt_PacketToday
        '
        Me.txt_PacketToday.BackColor = System.Drawing.Color.White
        Me.txt_PacketToday.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        ' Packet boxes are 55 wide from x 115, ending at 170, just left of the money column at
        ' 172.
        Me.txt_PacketToday.Location = New System.Drawing.Point(115, 80)
        Me.txt_PacketToday.Name = "txt_PacketToday"
        Me.txt_PacketToday.Size = New System.Drawing.Size(55, 16)
        Me.txt_PacketToday.TabIndex = 66
        '
        'txt_PacketMonth1
        '
        Me.txt_PacketMonth1.BackColor = System.Drawing.Color.White
        Me.txt_PacketMonth1.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_PacketMonth1.Location = New System.Drawing.Point(115, 95)
        Me.txt_PacketMonth1.Name = "txt_PacketMonth1"
        Me.txt_PacketMonth1.Size = New System.Drawing.Size(55, 16)
        Me.txt_PacketMonth1.TabIndex = 67
        '
        'txt_PacketMonth2
        '
        Me.txt_PacketMonth2.BackColor = System.Drawing.Color.White
        Me.txt_PacketMonth2.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_PacketMonth2.Location = New System.Drawing.Point(115, 110)
        Me.txt_PacketMonth2.Name = "txt_PacketMonth2"
        Me.txt_PacketMonth2.Size = New System.Drawing.Size(55, 16)
        Me.txt_PacketMonth2.TabIndex = 68
        '
        'txt_PacketMonth3
        '
        Me.txt_PacketMonth3.BackColor = System.Drawing.Color.White
        Me.txt_PacketMonth3.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_PacketMonth3.Location = New System.Drawing.Point(115, 125)
        Me.txt_PacketMonth3.Name = "txt_PacketMonth3"
        Me.txt_PacketMonth3.Size = New System.Drawing.Size(55, 16)
        Me.txt_PacketMonth3.TabIndex = 69
        '
        'txt_MoneyToday
        '
        Me.txt_MoneyToday.BackColor = System.Drawing.Color.White
        Me.txt_MoneyToday.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        ' Money boxes end at 172 + 48 = 220, inside the 224 reached by the plan label above.
        Me.txt_MoneyToday.Location = New System.Drawing.Point(172, 80)
        Me.txt_MoneyToday.Name = "txt_MoneyToday"
        Me.txt_MoneyToday.Size = New System.Drawing.Size(48, 16)
        Me.txt_MoneyToday.TabIndex = 70
        '
        'txt_MoneyMonth1
        '
        Me.txt_MoneyMonth1.BackColor = System.Drawing.Color.White
        Me.txt_MoneyMonth1.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_MoneyMonth1.Location = New System.Drawing.Point(172, 95)
        Me.txt_MoneyMonth1.Name = "txt_MoneyMonth1"
        Me.txt_MoneyMonth1.Size = New System.Drawing.Size(48, 16)
        Me.txt_MoneyMonth1.TabIndex = 71
        '
        'txt_MoneyMonth2
        '
        Me.txt_MoneyMonth2.BackColor = System.Drawing.Color.White
        Me.txt_MoneyMonth2.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_MoneyMonth2.Location = New System.Drawing.Point(172, 110)
        Me.txt_MoneyMonth2.Name = "txt_MoneyMonth2"
        Me.txt_MoneyMonth2.Size = New System.Drawing.Size(48, 16)
        Me.txt_MoneyMonth2.TabIndex = 72
        '
        'txt_MoneyMonth3
        '
        Me.txt_MoneyMonth3.BackColor = System.Drawing.Color.White
        Me.txt_MoneyMonth3.lbl.Font = New System.Drawing.Font("Tahoma", FontSize + 2, System.Drawing.FontStyle.Regular)
        Me.txt_MoneyMonth3.Location = New System.Drawing.Point(172, 125)
        Me.txt_MoneyMonth3.Name = "txt_MoneyMonth3"
        Me.txt_MoneyMonth3.Size = New System.Drawing.Size(48, 16)
        Me.txt_MoneyMonth3.TabIndex = 73
        '
        'pnl_Graph
        '
        Me.pnl_Graph.AutoScroll = True
        Me.pnl_Graph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Graph.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Graph.Name = "pnl_Graph"
        Me.pnl_Graph.Size = New System.Drawing.Size(240, 480)
        Me.pnl_Graph.Controls.Add(Me.pb_Graph)
        '
        'pb_Graph
        '
        Me.pb_Graph.Location = New System.Drawing.Point(0, 0)
        Me.pb_Graph.Name = "pb_Graph"
        ' The graph size comes from the screen's working area rather than from the panel, less a
        ' margin chosen per case. A HIGH screen whose width plus height exceeds 1000 loses 30 by
        ' 105. A smaller HIGH screen loses 15 by 35 on the Smartphone platform and 15 by 55
        ' otherwise, and any other resolution loses 20 by 105. Example: a HIGH working area of 480
        ' by 696 sums to 1176, so the picture becomes 450 by 591.
        Select Case MainClass.CheckResolution()
            Case MainClass.Resolution.HIGH
                If Screen.PrimaryScreen.WorkingArea.Width + Screen.PrimaryScreen.WorkingArea.Height > 1000 Then
                    Me.pb_Graph.Size = New System.Drawing.Size(Screen.PrimaryScreen.WorkingArea.Width - 30, Screen.PrimaryScreen.WorkingArea.Height - 105)
                ElseIf MainClass.GetPlatform() = MainClass.Platform.Smartphone Then
                    Me.pb_Graph.Size = New System.Drawing.Size(Screen.PrimaryScreen.WorkingArea.Width - 15, Screen.PrimaryScreen.WorkingArea.Height - 35)
                Else
                    Me.pb_Graph.Size = New System.Drawing.Size(Screen.PrimaryScreen.WorkingArea.Width - 15, Screen.PrimaryScreen.WorkingArea.Height - 55)
                End If
            Case Else
                Me.pb_Graph.Size = New System.Drawing.Size(Screen.PrimaryScreen.WorkingArea.Width - 20, Screen.PrimaryScreen.WorkingArea.Height - 105)
        End Select
        '
        'lbl_ConfigPlan
        '
        Me.lbl_ConfigPlan.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_ConfigPlan.Location = New System.Drawing.Point(9, 10)
        Me.lbl_ConfigPlan.Name = "lbl_ConfigPlan"
        Me.lbl_ConfigPlan.Size = New System.Drawing.Size(47, 9)
        Me.lbl_ConfigPlan.Text = "プラン選択"
        '
        'cmb_Plan
        '
        Me.cmb_Plan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Plan.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.cmb_Plan.Location = New System.Drawing.Point(60, 5)
        Me.cmb_Plan.Name = "cmb_Plan"
        Me.cmb_Plan.Size = New System.Drawing.Size(166, 17)
        Me.cmb_Plan.TabIndex = 1
        '
        'lbl_Interval
        '
        Me.lbl_Interval.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_Interval.Location = New System.Drawing.Point(9, 30)
        Me.lbl_Interval.Name = "lbl_Interval"
        Me.lbl_Interval.Size = New System.Drawing.Size(47, 9)
        Me.lbl_Interval.Text = "保存の間隔"
        '
        'txt_Interval
        '
        Me.txt_Interval.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' The save interval is typed as text in seconds, as the label placed right after the box
        ' at x 120 shows.
        Me.txt_Interval.Location = New System.Drawing.Point(60, 27)
        Me.txt_Interval.Name = "txt_Interval"
        Me.txt_Interval.Size = New System.Drawing.Size(60, 17)
        Me.txt_Interval.TabIndex = 16
        '
        'lbl_Interval_second
        '
        Me.lbl_Interval_second.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_Interval_second.Location = New System.Drawing.Point(120, 30)
        Me.lbl_Interval_second.Name = "lbl_Interval_second"
        Me.lbl_Interval_second.Size = New System.Drawing.Size(16, 9)
        Me.lbl_Interval_second.Text = "秒"
        '
        'chk_Alert
        '
        Me.chk_Alert.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.chk_Alert.Location = New System.Drawing.Point(6, 45)
        Me.chk_Alert.Name = "chk_Alert"
        Me.chk_Alert.Size = New System.Drawing.Size(73, 20)
        Me.chk_Alert.TabIndex = 17
        Me.chk_Alert.Text = "アラート使用"
        '
        'txt_PacketAlert1
        '
        Me.txt_PacketAlert1.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' Both alert thresholds start at "0". With their labels they read as an alert from one
        ' packet count upward, then one every given number of packets.
        Me.txt_PacketAlert1.Location = New System.Drawing.Point(80, 47)
        Me.txt_PacketAlert1.Name = "txt_PacketAlert1"
        Me.txt_PacketAlert1.Size = New System.Drawing.Size(39, 16)
        Me.txt_PacketAlert1.TabIndex = 18
        Me.txt_PacketAlert1.Text = "0"
        '
        'lbl_PacketAlert1
        '
        Me.lbl_PacketAlert1.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_PacketAlert1.Location = New System.Drawing.Point(120, 47)
        Me.lbl_PacketAlert1.Name = "lbl_PacketAlert1"
        Me.lbl_PacketAlert1.Size = New System.Drawing.Size(30, 18)
        Me.lbl_PacketAlert1.Text = "パケット" & vbCrLf & "以上"
        '
        'txt_PacketAlert2
        '
        Me.txt_PacketAlert2.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.txt_PacketAlert2.Location = New System.Drawing.Point(151, 47)
        Me.txt_PacketAlert2.Name = "txt_PacketAlert2"
        Me.txt_PacketAlert2.Size = New System.Drawing.Size(39, 16)
        Me.txt_PacketAlert2.TabIndex = 19
        Me.txt_PacketAlert2.Text = "0"
        '
        'lbl_PacketAlert2
        '
        Me.lbl_PacketAlert2.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.lbl_PacketAlert2.Location = New System.Drawing.Point(196, 47)
        Me.lbl_PacketAlert2.Name = "lbl_PacketAlert2"
        Me.lbl_PacketAlert2.Size = New System.Drawing.Size(32, 18)
        Me.lbl_PacketAlert2.Text = "パケット" & vbCrLf & "ごと"
        '
        'chk_Registry
        '
        Me.chk_Registry.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        ' The three check boxes stack every 20 units (65, 85, 105), and each is 20 high, so they
        ' sit edge to edge.
        Me.chk_Registry.Location = New System.Drawing.Point(6, 65)
        Me.chk_Registry.Name = "chk_Registry"
        Me.chk_Registry.Size = New System.Drawing.Size(152, 20)
        Me.chk_Registry.TabIndex = 20
        Me.chk_Registry.Text = "ﾚｼﾞｽﾄﾘを使用する(rltoday向け)"
        '
        'chk_Hide
        '
        Me.chk_Hide.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.chk_Hide.Location = New System.Drawing.Point(6, 85)
        Me.chk_Hide.Name = "chk_Hide"
        Me.chk_Hide.Size = New System.Drawing.Size(152, 20)
        Me.chk_Hide.TabIndex = 21
        Me.chk_Hide.Text = "ﾌﾟﾛｸﾞﾗﾑ一覧から非表示にする"
        '
        'chk_Interface
        '
        Me.chk_Interface.Font = New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Regular)
        Me.chk_Interface.Location = New System.Drawing.Point(6, 105)
        Me.chk_Interface.Name = "chk_Interface"
        Me.chk_Interface.Size = New System.Drawing.Size(152, 20)
        Me.chk_Interface.TabIndex = 22
        Me.chk_Interface.Text = "T-01A系"
        '
        'pnl_Config
        '
        Me.pnl_Config.Controls.Add(Me.cmb_Plan)
        Me.pnl_Config.Controls.Add(Me.chk_Registry)
        Me.pnl_Config.Controls.Add(Me.chk_Hide)
        Me.pnl_Config.Controls.Add(Me.chk_Interface)
        Me.pnl_Config.Controls.Add(Me.lbl_ConfigPlan)
        Me.pnl_Config.Controls.Add(Me.txt_Interval)
        Me.pnl_Config.Controls.Add(Me.lbl_Interval)
        Me.pnl_Config.Controls.Add(Me.txt_PacketAlert1)
        Me.pnl_Config.Controls.Add(Me.lbl_Interval_second)
        Me.pnl_Config.Controls.Add(Me.chk_Alert)
        Me.pnl_Config.Controls.Add(Me.lbl_PacketAlert1)
        Me.pnl_Config.Controls.Add(Me.txt_PacketAlert2)
        Me.pnl_Config.Controls.Add(Me.lbl_PacketAlert2)
        Me.pnl_Config.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Config.Name = "pnl_Config"
        Me.pnl_Config.Size = New System.Drawing.Size(10, 10)
        Me.pnl_Config.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Config.AutoScroll = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 60000
        '
        'pnl_Main
        '
        Me.pnl_Main.Controls.Add(Me.lbl_Plan)
        Me.pnl_Main.Controls.Add(Me.lbl_Monay)
        Me.pnl_Main.Controls.Add(Me.txt_MoneyMonth3)
        Me.pnl_Main.Controls.Add(Me.lbl_Packet)
        Me.pnl_Main.Controls.Add(Me.txt_MoneyMonth2)
        Me.pnl_Main.Controls.Add(Me.lbl_Byte)
        Me.pnl_Main.Controls.Add(Me.txt_MoneyMonth1)
        Me.pnl_Main.Controls.Add(Me.lbl_ByteToday)
        Me.pnl_Main.Controls.Add(Me.txt_MoneyToday)
        Me.pnl_Main.Controls.Add(Me.lbl_ByteMonth1)
        Me.pnl_Main.Controls.Add(Me.txt_PacketMonth3)
        Me.pnl_Main.Controls.Add(Me.lbl_ByteMonth2)
        Me.pnl_Main.Controls.Add(Me.txt_PacketMonth2)
        Me.pnl_Main.Controls.Add(Me.lbl_ByteMonth3)
        Me.pnl_Main.Controls.Add(Me.txt_PacketMonth1)
        Me.pnl_Main.Controls.Add(Me.txt_PacketToday)
        Me.pnl_Main.Controls.Add(Me.txt_ByteToday)
        Me.pnl_Main.Controls.Add(Me.txt_ByteMonth3)
        Me.pnl_Main.Controls.Add(Me.txt_ByteMonth1)
        Me.pnl_Main.Controls.Add(Me.txt_ByteMonth2)
        Me.pnl_Main.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Main.Name = "pnl_Main"
        ' The 0 by 0 size is replaced once Fill docking lays the panel out.
        Me.pnl_Main.Size = New System.Drawing.Size(0, 0)
        Me.pnl_Main.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'MainForm
        '
        If MainClass.CheckResolution() = MainClass.Resolution.HIGH And Screen.PrimaryScreen.WorkingArea.Width > 400 Then
            Me.AutoScaleDimensions = New System.Drawing.SizeF(48.0F, 48.0F)
        Else
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        End If
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(0, 0)
        ' The tab strip is added first and the three panels after it, each of them docked Fill.
        Me.Controls.Add(Me.SmartphoneTab1)
        Me.Controls.Add(Me.pnl_Main)
        Me.Controls.Add(Me.pnl_Graph)
        Me.Controls.Add(Me.pnl_Config)
        ' KeyPreview routes key presses to the form's own key events before the focused control
        ' gets them, so form-wide keys work whichever control has focus.
        Me.KeyPreview = True
        ' Assigning the menu here puts its two top items on the soft keys.
        Me.Menu = Me.mainMenu1
        Me.Name = "MainForm"
        Me.Text = ""
        ' Resuming with False applies pending layout without forcing an immediate pass. The form
        ' is resumed last, so its scaling covers children that are already complete.
        Me.pnl_Main.ResumeLayout(False)
        Me.pnl_Graph.ResumeLayout(False)
        Me.pnl_Config.ResumeLayout(False)
        Me.SmartphoneTab1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Declared WithEvents so methods can bind to this menu's events through Handles clauses.
    ''' </summary>
    Friend WithEvents mainMenu1 As System.Windows.Forms.MainMenu

#End Region


    'フォームがロードされたときのタブを指定
    Public ConfigFlag As Boolean = False
    'デフォルトのフォントサイズ
    Private FontSize As Single = 6
    'デフォルトのエンコーディング
    Private enc_jis As Encoding = Encoding.GetEncoding("Shift-JIS")
    '新API用変数
    Private ReceiveData As Long = 0
    ''' <summary>
    ''' Like ReceiveData, each counter and its Sum start at 0 for every new form. Long holds totals
    ''' beyond Integer's limit of 2,147,483,647.
    ''' </summary>
    Private SentData As Long = 0
    Private ReceiveDataSum As Long = 0
    Private SentDataSum As Long = 0
    ''' <summary>
    ''' A DataView created with no table attached yields no rows until a table is assigned.
    ''' </summary>
    Private plan_data As DataView = New DataView
    ''' <summary>
    ''' PrePreMonth, PreMonth and NowMonth match the table rows for the month before last, last
    ''' month and this month up to yesterday. Each is paired with a Long sum that starts at 0.
    ''' </summary>
    Private PrePreMonth As DataView = New DataView
    Private PrePreMonthSum As Long = 0
    Private PreMonth As DataView = New DataView
    Private PreMonthSum As Long = 0
    Private NowMonth As DataView = New DataView
    Private NowMonthSum As Long = 0
    ''' <summary>
    ''' Holds the day of the month as unpadded text, for example "7" on the 7th, taken when the
    ''' instance is built and unchanged until reassigned. Inside this class, an unqualified Today
    ''' names this string field rather than the Visual Basic date property.
    ''' </summary>
    Private Today As String = Now.Day.ToString
    'アラートをON/OFF
    Private CheckAlertCount As Integer = 0
    'アプリ設定用XMLファイルのパス
    Private ConfigFileName = MainClass.GetAssmblyDirecrtory() & "\config.xml"
    'TextBoxのイベントを防ぐフラグ
    Private TabFlag As Boolean = False

End Class
