Imports PackeSta

''' <summary>Job 8: moving between tabs.</summary>
Public Class TabTests

    Private Shared Function Panels(ByVal form As MainForm) As Boolean()
        Return {"pnl_Main", "pnl_Graph", "pnl_Config"}.Select(Function(name) CType(Member(form, name), Panel).Visible).ToArray()
    End Function

    Private Shared Sub Press(ByVal form As MainForm, ByVal key As Keys)
        Invoke(form, "MainForm_KeyDown", form, New KeyEventArgs(key))
    End Sub

    <Fact>
    Public Sub TapSoftKeyArrowsAndMenuItemsMoveBetweenTabs()
        Install()
        WithMainForm(Sub(form, boxes)
                         Dim strip As network.SmartphoneTab = Tabs(form)
                         ' A tap on the middle third of the strip.
                         Invoke(strip, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, strip.Width \ 2, 5, 0))
                         Assert.Equal({False, True, False}, Panels(form))
                         Click(form, "mnu_Right")
                         Assert.Equal(2, strip.SelectedIndex)
                         ' Left and Right do not leave the settings tab; タブ移動 wraps from it to the first.
                         Press(form, Keys.Left)
                         Assert.Equal({False, False, True}, Panels(form))
                         Click(form, "mnu_Right")
                         Assert.Equal({True, False, False}, Panels(form))
                         Press(form, Keys.Left)
                         Assert.Equal(0, strip.SelectedIndex)
                         Press(form, Keys.Right)
                         Assert.Equal({False, True, False}, Panels(form))
                         Click(form, "mnu_ConfigForcus")
                         Assert.Equal({False, False, True}, Panels(form))
                         Click(form, "mnu_DataForcus")
                         Assert.Equal({True, False, False}, Panels(form))
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Back, pressed on the X server as a user presses it, on the plan box of the program that
    ''' MainClass.Main runs; the window is first shown again as README.md shows it.
    ''' </summary>
    <Fact>
    Public Sub BackLeavesThePlanBoxWithThePlanKept()
        Install(Sub(settings) settings.Plan_Select = 2)
        Dim pressedAt As Date = Date.MaxValue
        Dim kept() As Boolean = Nothing
        Dim boxes As Boxes = RunProgram(Sub(f, b)
                                            If CType(Member(f, "Timer1"), Timer).Enabled OrElse kept IsNot Nothing Then Return
                                            Dim plan As ComboBox = CType(Member(f, "cmb_Plan"), ComboBox)
                                            Dim interval As TextBox = CType(Member(f, "txt_Interval"), TextBox)
                                            If pressedAt = Date.MaxValue Then
                                                Click(f, "mnu_ConfigForcus")
                                                Run("xdotool windowactivate --sync $(xwininfo -root -tree | grep -a '""パケ☆すた""' | awk '{print $1}')")
                                                plan.Focus()
                                                Run("xdotool key BackSpace")
                                                pressedAt = Now
                                            ElseIf interval.Focused OrElse Now > pressedAt.AddSeconds(5) Then
                                                kept = {interval.Focused, plan.SelectedIndex = 2}
                                                Click(f, "mnu_DataForcus")
                                                Click(f, "mnu_End")
                                            End If
                                        End Sub)
        Assert.Equal({True, True}, kept)
        ' Only 常駐終了 asked: the tab change found no setting changed.
        Assert.Equal({"常駐を終了します。よろしいですか？"}, boxes.Texts)
    End Sub

End Class
