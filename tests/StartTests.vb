Imports System.IO
Imports PackeSta

''' <summary>Job 1 (the start) and job 12 (closing and ending), through MainClass.Main.</summary>
Public Class StartTests

    <Fact>
    Public Sub FirstLaunchYesWritesTheFilesAndSaysSo()
        Reset()
        ' The callback is run with each form and the message-box texts so far; it answers the
        ' first-launch warning with MenuItem1, then clicks mnu_End once the main form is up after
        ' exactly one box.
        Dim boxes As Boxes = RunProgram(Sub(f, b)
                                            If TypeOf f Is warning AndAlso f.Visible Then Click(f, "MenuItem1")
                                            If TypeOf f Is MainForm AndAlso b.Texts.Count = 1 Then Click(f, "mnu_End")
                                        End Sub)
        ' The only box before ending is the notice that the initial files were created.
        Assert.StartsWith("初回起動のため初期ファイルを作成しました。", boxes.Texts(0))
        Assert.True(Directory.Exists(Path.Combine(Folder, "data")))
        Dim config As String = File.ReadAllText(Path.Combine(Folder, "config.xml"))
        ' The config.xml written on first launch holds a Save_Second of 60.
        Assert.Contains("<Save_Second>60</Save_Second>", config)
    End Sub

    <Fact>
    Public Sub FirstLaunchNoEndsWithNoFiles()
        Reset()
        RunProgram(Sub(f, b)
                       ' MenuItem2 declines the first-launch warning, and the checks below require
                       ' that nothing was written.
                       If TypeOf f Is warning AndAlso f.Visible Then Click(f, "MenuItem2")
                   End Sub)
        Assert.False(File.Exists(Path.Combine(Folder, "config.xml")))
        Assert.False(Directory.Exists(Path.Combine(Folder, "data")))
    End Sub

    <Fact>
    Public Sub LaterLaunchMinimizesItselfAndEndsOnlyAfterOk()
        Install()
        Dim states As New List(Of Boolean)
        Dim boxes As Boxes = RunProgram(Sub(f, b)
                                            ' states.Count = b.Texts.Count lets mnu_End be clicked
                                            ' again only after the previous confirmation was
                                            ' answered, and states.Count < 2 caps it at two
                                            ' clicks; the trailing Cancel and OK answer them in
                                            ' that order.
                                            If TypeOf f Is MainForm AndAlso Not CType(Member(f, "Timer1"), Timer).Enabled AndAlso states.Count = b.Texts.Count AndAlso states.Count < 2 Then
                                                ' Records whether the window is minimized at the
                                                ' moment of each click.
                                                states.Add(Iconic("パケ☆すた"))
                                                Click(f, "mnu_End")
                                            End If
                                        End Sub, DialogResult.Cancel, DialogResult.OK)
        ' Minimized at the start; the first 常駐終了 was cancelled and the program stayed; the
        ' second ended it.
        Assert.Equal({"常駐を終了します。よろしいですか？", "常駐を終了します。よろしいですか？"}, boxes.Texts)
        Assert.True(states(0))
    End Sub

    <Fact>
    Public Sub CloseMinimizesInsteadOfEnding()
        Install()
        WithMainForm(Sub(form, boxes)
                         CType(Member(form, "Timer1"), Timer).Enabled = False
                         Assert.False(Iconic("パケ☆すた"))
                         ' mnu_Close minimizes the form and keeps it alive, with no confirmation
                         ' box, unlike mnu_End.
                         Click(form, "mnu_Close")
                         Assert.False(form.IsDisposed)
                         Assert.True(Iconic("パケ☆すた"))
                         Assert.Empty(boxes.Texts)
                     End Sub)
    End Sub

End Class
