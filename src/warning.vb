' Builds a dialog that shows two pictures and the running assembly's version, sizes them and
' centres them on the primary screen, and returns the user's menu choice through DialogResult.
Imports System.Windows.Forms
Imports System.Drawing

Public Class warning
    Private m_Version As String = "1.0.0.0"

    Public Sub New()
        Me.InitializeComponent()

        Dim _an As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName()

        m_Version = _an.Version.Major & "." & _an.Version.Minor & "." & _an.Version.Build & "." & _an.Version.Revision & vbCrLf
        lbl_version.Text = "ver." & m_Version

        ' The 400x400 layout is used only on high-resolution screens wider than 400 pixels, and
        ' every other case falls back to 200x200. Each image is centred horizontally by
        ' subtracting half its width, e.g. a 480-pixel-wide area gives x = 240 - 200 = 40.
        If MainClass.CheckResolution() = MainClass.Resolution.HIGH Then
            If Screen.PrimaryScreen.WorkingArea.Width > 400 Then
                pb_Warning.Size = New Size(400, 400)
                pb_Warning.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 200, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 200)
                pb_Version.Size = New Size(400, 400)
                pb_Version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 200, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 200)

                ' The label sits 20 pixels in from the image's left edge and 300 down from its
                ' top, over its lower part, in a larger font sized for this layout.
                lbl_version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 200 + 20, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 200 + 300)
                lbl_version.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
                lbl_version.Size = New Size(120, 28)
            Else
                pb_Warning.Size = New Size(200, 200)
                ' The small layout subtracts 80 rather than half of 200, so the image sits 20
                ' pixels below the exact vertical centre. The label offsets, 10 and 150, are half
                ' those of the large layout.
                pb_Warning.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80)
                pb_Version.Size = New Size(200, 200)
                pb_Version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80)

                lbl_version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100 + 10, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80 + 150)
            End If
        Else
            pb_Warning.Size = New Size(200, 200)
            pb_Warning.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80)
            pb_Version.Size = New Size(200, 200)
            pb_Version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80)

            lbl_version.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - 100 + 10, Screen.PrimaryScreen.WorkingArea.Height \ 2 - 80 + 150)
        End If

        pb_Warning.SizeMode = PictureBoxSizeMode.StretchImage
        pb_Version.SizeMode = PictureBoxSizeMode.StretchImage

        ' No is preset here, so it stays the result unless a menu item sets another.
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' The result is set before Close so that it is the value returned to whoever showed the
        ' dialog. Dispose then releases the form at once.
        Me.DialogResult = DialogResult.Yes
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
        Me.Dispose()
    End Sub
End Class
