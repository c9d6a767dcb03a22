' Handles appending text to files, saving settings when the user leaves the settings tab, and
' keyboard navigation for the main form. WriteText writes a string in Shift-JIS to a file under
' the assembly directory, optionally only if the file already exists or after deleting it first.
' Selecting tab 2 sets TabFlag, and the next switch to another tab compares each settings control
' with the stored values in cls, calling ConfigSave only if one differs. Left and Right step
' between tabs, while on the settings tab Up, Down and Back send synthesized Tab or Shift+Tab
' keystrokes to move focus between fields.
Option Strict Off
Imports System.IO
Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FilePath is joined to the assembly directory by plain concatenation, with no separator added
    ''' here. ExistsCheck runs before ExistsDelete, so with both True a missing file returns at once
    ''' and an existing one is deleted and rewritten holding only mes.
    ''' </summary>
    Private Shared Sub WriteText(ByVal mes As String, _
                             ByVal FilePath As String, _
                             ByVal ExistsCheck As Boolean, _
                             ByVal ExistsDelete As Boolean)

        Dim sFilePath As String '書き込むファイルパス
        Dim enc As System.Text.Encoding
        Dim srWriter As StreamWriter = Nothing

        sFilePath = MainClass.GetAssmblyDirecrtory & FilePath

        If ExistsCheck AndAlso _
          (System.IO.File.Exists(sFilePath) = False) Then
            Return  'ファイルがない場合は何もしない
        End If

        If ExistsDelete AndAlso _
          System.IO.File.Exists(sFilePath) Then
            System.IO.File.Delete(sFilePath)    '既にファイルがあったら削除する  
        End If

        Try

            ' OpenOrCreate creates a missing file and opens an existing one without truncating it.
            Dim writeStream As System.IO.FileStream = New System.IO.FileStream _
                      (sFilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)

            enc = System.Text.Encoding.GetEncoding("Shift-JIS")

            srWriter = New StreamWriter(writeStream, enc)

            ' Seeking the base stream to its end before the first write makes each call append;
            ' without it, text would overwrite an existing file from its start.
            srWriter.BaseStream.Seek(0, SeekOrigin.End)

            ' テキストファイルに書く 
            srWriter.Write(mes)


        Catch ex As Exception
            ' A failure to open, encode or write is shown to the user in a dialog and not
            ' rethrown, so the caller gets no sign that nothing was written.
            MessageBox.Show(ex.Message, "ファイル書き込みエラー", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Error, _
                           MessageBoxDefaultButton.Button1)
        Finally
            ' Flush pushes buffered text into the file before Close, and closing the writer also
            ' closes the FileStream under it.
            If srWriter IsNot Nothing Then
                srWriter.Flush()
                srWriter.Close()
            End If

            If Not fs Is Nothing Then
                fs.Close()
            End If

        End Try

    End Sub

    Private Sub pb_Graph_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb_Graph.MouseUp
        Flag = False
    End Sub

    ''' <summary>
    ''' Every change of the selected tab runs ChangeSave, which only does work when entering or
    ''' leaving the settings tab.
    ''' </summary>
    Private Sub SmartphoneTab1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmartphoneTab1.SelectedIndexChanged
        ChangeSave()
    End Sub


    ''' <summary>
    ''' Works as a two-step latch. Selecting tab 2 only sets TabFlag, and the next selection of
    ''' another tab runs the comparison and clears it. While TabFlag is False, switches between
    ''' other tabs do nothing. Example: going from tab 2 to tab 0 after cmb_Plan was changed from
    ''' index 1 to 3 sets Change_Flag and calls ConfigSave once.
    ''' </summary>
    Private Sub ChangeSave()
        If SmartphoneTab1.SelectedIndex = 2 Then
            TabFlag = True
        ElseIf TabFlag = True Then
            Dim Change_Flag As Boolean
            Change_Flag = False

            ' The combo box index is compared directly with the stored plan value, so both must
            ' use the same numbering.
            If cls.Plan_Select <> cmb_Plan.SelectedIndex Then
                Change_Flag = True
            End If

            ' CLng needs numeric text here. A tab change by the menu does not move the focus, so
            ' it is moved off the field being edited first, whose Validating then fills or cleans it.
            SmartphoneTab1.Focus()
            If cls.Save_Second <> CLng(txt_Interval.Text) Then
                Change_Flag = True
            End If

            ' Each checkbox block sets the flag when the box and its stored Boolean disagree in
            ' either direction. No block ever clears the flag, so one difference is enough.
            If chk_Alert.Checked Then
                If cls.Alert_Check = False Then
                    Change_Flag = True
                End If
            Else
                If cls.Alert_Check Then
                    Change_Flag = True
                End If
            End If

            If cls.Alert_Manual1 <> CLng(txt_PacketAlert1.Text) Then
                Change_Flag = True
            End If

            If cls.Alert_Manual2 <> CLng(txt_PacketAlert2.Text) Then
                Change_Flag = True
            End If

            If chk_Registry.Checked Then
                If cls.Use_Registry = False Then
                    Change_Flag = True
                End If
            Else
                If cls.Use_Registry Then
                    Change_Flag = True
                End If
            End If

            If chk_Hide.Checked Then
                If cls.Hide_Check = False Then
                    Change_Flag = True
                End If
            Else
                If cls.Hide_Check Then
                    Change_Flag = True
                End If
            End If

            If chk_Interface.Checked Then
                If cls.Interface_Check = False Then
                    Change_Flag = True
                End If
            Else
                If cls.Interface_Check Then
                    Change_Flag = True
                End If
            End If

            ' ConfigSave runs at most once, however many settings differ.
            If Change_Flag Then
                Call ConfigSave()
            End If
            ' Clearing TabFlag stops later switches between other tabs from comparing again until
            ' tab 2 is selected once more.
            TabFlag = False
        End If
    End Sub

    ''' <summary>
    ''' On the settings tab, the arrow keys move focus inside the page, and the handler returns
    ''' before the tab navigation below. On any other tab, Left and Right step to the neighbouring
    ''' tab through tab_change.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ''ページの移動を行う上下左右が押されたら
        If SmartphoneTab1.SelectedIndex = 2 Then
            '設定画面のときは設定画面に対してアクションを取る
            If e.KeyCode = System.Windows.Forms.Keys.Up Then
                '上方向が押されたときはテキストボックスにtabで戻ってあげる。
                If txt_PacketAlert1.Focused Then
                    ' Shift is pressed before the Tab press and release and let go after them, so
                    ' the keystroke arrives as Shift+Tab and moves focus to the previous control
                    ' in tab order.
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, 0, 0)
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, KEYEVENTF_KEYUP, 0)
                End If
                If txt_PacketAlert2.Focused Then
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, 0, 0)
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, KEYEVENTF_KEYUP, 0)
                End If
                If txt_Interval.Focused Then
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, 0, 0)
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.ShiftKey), 0, KEYEVENTF_KEYUP, 0)
                End If
            End If

            If e.KeyCode = System.Windows.Forms.Keys.Down Then
                '下が押されたら
                If txt_PacketAlert1.Focused Then
                    ' A plain Tab press and release moves focus to the next control in tab order.
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                End If
                If txt_PacketAlert2.Focused Then
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                End If
                If txt_Interval.Focused Then
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                End If
            End If

            If e.KeyCode = System.Windows.Forms.Keys.Back Then
                ' Back on the plan combo box moves focus onward with Tab.
                If cmb_Plan.Focused Then
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, 0, 0) '押す
                    Call keybd_event(CByte(System.Windows.Forms.Keys.Tab), 0, KEYEVENTF_KEYUP, 0) '離す
                End If
            End If

            ' Returning here keeps Left and Right from switching tabs while the settings tab is
            ' shown.
            Exit Sub
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Left Then
            ' Left on the first tab (index 0) does nothing.
            If SmartphoneTab1.SelectedIndex > 0 Then
                tab_change(SmartphoneTab1.SelectedIndex - 1)
            End If
            Exit Sub
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Right Then
            ' The upper limit depends on the tab count: with 4 tabs the test is SelectedIndex < 4,
            ' and with any other count it is below 3. Example: with 3 tabs, index 2 is the last,
            ' so Right there does nothing.
            If SmartphoneTab1.TabCount = 4 Then
                If SmartphoneTab1.SelectedIndex < 4 Then
                    tab_change(SmartphoneTab1.SelectedIndex + 1)
                End If
            Else
                If SmartphoneTab1.SelectedIndex < 3 Then
                    tab_change(SmartphoneTab1.SelectedIndex + 1)
                End If
            End If
            Exit Sub
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(320, 213)
        Me.Name = "MainForm"
        Me.ResumeLayout(False)

    End Sub

End Class
