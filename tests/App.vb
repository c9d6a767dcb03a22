Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization
Imports PackeSta

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's own code on a UI thread of its own, in the folder of PackeSta.exe, and
''' reaches its private members by name.
''' </summary>
Public Module App
    Public ReadOnly Folder As String = MainClass.GetAssmblyDirecrtory()
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>No config.xml, no data folder, no log: the program's first launch.</summary>
    Public Sub Reset()
        For Each name As String In {"config.xml", "log.txt"}
            File.Delete(Path.Combine(Folder, name))
        Next
        If Directory.Exists(Path.Combine(Folder, "data")) Then Directory.Delete(Path.Combine(Folder, "data"), True)
    End Sub

    ''' <summary>The files a first launch leaves, with the settings changed as asked.</summary>
    Public Sub Install(Optional ByVal change As Action(Of xmlClass) = Nothing)
        Reset()
        Directory.CreateDirectory(Path.Combine(Folder, "data"))
        Dim settings As New xmlClass()
        If change IsNot Nothing Then change(settings)
        Using fs As New FileStream(Path.Combine(Folder, "config.xml"), FileMode.Create)
            Dim serializer As New XmlSerializer(GetType(xmlClass))
            serializer.Serialize(fs, settings)
        End Using
    End Sub

    Public Function DataFile(ByVal monthsBack As Integer) As String
        Return Path.Combine(Folder, "data", Format(Now.AddMonths(-monthsBack), "yyyyMM") & ".dat")
    End Function

    ''' <summary>Writes a month's file as the program does: day,received,sent,web a line.</summary>
    Public Sub WriteMonth(ByVal monthsBack As Integer, ByVal ParamArray lines() As String)
        File.WriteAllText(DataFile(monthsBack), String.Join(vbCrLf, lines) & vbCrLf, System.Text.Encoding.GetEncoding(932))
    End Sub

    Private ReadOnly work As New System.Collections.Concurrent.BlockingCollection(Of Action)

    ''' <summary>
    ''' Runs the action on the one STA thread that runs all of the program's windows, as the
    ''' program's own main thread does (Mono sends a thread's quit message through the windows of
    ''' the thread that made the first one); rethrows its failure.
    ''' </summary>
    Public Sub OnUi(ByVal action As Action)
        Static ui As Thread
        If ui Is Nothing Then
            ui = New Thread(Sub()
                                For Each a As Action In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
            ui.IsBackground = True
            ui.SetApartmentState(ApartmentState.STA)
            ui.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        work.Add(Sub()
                     Try
                         action()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        If Not done.WaitOne(60000) Then Throw New TimeoutException("the UI thread did not end")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Opens a MainForm as a later launch does, runs the check on it while its message boxes are
    ''' answered as given, and closes it.
    ''' </summary>
    Public Sub WithMainForm(ByVal check As Action(Of MainForm, Boxes), ByVal ParamArray answers() As DialogResult)
        OnUi(Sub()
                 Using boxes As New Boxes(answers)
                     Dim form As New MainForm(False)
                     form.Show()
                     check(form, boxes)
                     form.Dispose()
                 End Using
             End Sub)
    End Sub

    ''' <summary>
    ''' Runs the program as MainClass.Main starts it, acting on its forms as Boxes.OtherForm does
    ''' while its message boxes are answered as given; returns the boxes with their texts.
    ''' </summary>
    Public Function RunProgram(ByVal act As Action(Of Form, Boxes), ByVal ParamArray answers() As DialogResult) As Boxes
        Dim boxes As Boxes = Nothing
        OnUi(Sub()
                 Using b As New Boxes(answers)
                     boxes = b
                     b.OtherForm = Sub(f) act(f, b)
                     MainClass.Main()
                 End Using
             End Sub)
        Return boxes
    End Function

    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim p As PropertyInfo = target.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(target, Nothing)
        Return target.GetType().GetField(name, Flags).GetValue(target)
    End Function

    Public Function Tabs(ByVal form As MainForm) As network.SmartphoneTab
        Return CType(Member(form, "SmartphoneTab1"), network.SmartphoneTab)
    End Function

    Public Sub SetMember(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, Flags).SetValue(target, value)
    End Sub

    Public Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>The text a uc_TextBox of the form shows.</summary>
    Public Function Shown(ByVal form As MainForm, ByVal name As String) As String
        Return CType(Member(form, name), uc_TextBox).TextValue
    End Function

    ''' <summary>
    ''' True once the window manager holds the window of this title as iconic (minimized); waits
    ''' a second at most.
    ''' </summary>
    Public Function Iconic(ByVal title As String) As Boolean
        For tries As Integer = 1 To 10
            If Run("xprop -name " & title & " WM_STATE").Contains("Iconic") Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Runs the command in sh, waits for its end and returns what it printed.</summary>
    Public Function Run(ByVal command As String) As String
        Dim shell As Process = Process.Start(New ProcessStartInfo("sh", "-c """ & command.Replace("""", "\""") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output As String = shell.StandardOutput.ReadToEnd()
        shell.WaitForExit()
        Return output
    End Function

    Public Function Click(ByVal form As Form, ByVal menuItem As String) As MenuItem
        Dim item As MenuItem = CType(Member(form, menuItem), MenuItem)
        item.PerformClick()
        Return item
    End Function
End Module

''' <summary>
''' Answers the message boxes that the program shows on this thread, in turn with the answers
''' queued (OK when none is), and keeps their texts.
''' </summary>
Public Class Boxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Called at each tick with the open forms that are not message boxes.</summary>
    Public OtherForm As Action(Of Form)
    Private ReadOnly answered As New HashSet(Of Form)
    Private acting As Boolean
    Private WithEvents ticker As New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}

    Public Sub New(ByVal ParamArray answers() As DialogResult)
        For Each a As DialogResult In answers
            Me.Answers.Enqueue(a)
        Next
    End Sub

    Private Sub ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        Dim forms() As Form = Application.OpenForms.Cast(Of Form)().ToArray()
        Dim boxes() As Form = forms.Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
        For Each box As Form In boxes
            If box.Visible AndAlso answered.Add(box) Then
                Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
        ' Other forms are acted on only once no box is open, as a user would, and outside this
        ' tick: a timer does not tick again while its handler runs, so a box that the action
        ' opens could not be answered from inside it.
        If boxes.Length > 0 OrElse OtherForm Is Nothing OrElse acting Then Return
        For Each f As Form In forms.Where(Function(x) x.IsHandleCreated)
            acting = True
            f.BeginInvoke(New Action(Sub()
                                         OtherForm(f)
                                         acting = False
                                     End Sub))
            Return
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Dispose()
    End Sub
End Class
