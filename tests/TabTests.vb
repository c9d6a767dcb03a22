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

End Class
