<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class warning
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(warning))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.pb_Warning = New System.Windows.Forms.PictureBox
        Me.pb_Version = New System.Windows.Forms.PictureBox
        Me.lbl_version = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "はい"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "いいえ"
        '
        'pb_Warning
        '
        Me.pb_Warning.Image = CType(resources.GetObject("pb_Warning.Image"), System.Drawing.Image)
        Me.pb_Warning.Location = New System.Drawing.Point(0, 0)
        Me.pb_Warning.Name = "pb_Warning"
        Me.pb_Warning.Size = New System.Drawing.Size(200, 200)
        '
        'pb_Version
        '
        Me.pb_Version.Image = CType(resources.GetObject("pb_Version.Image"), System.Drawing.Image)
        Me.pb_Version.Location = New System.Drawing.Point(0, 0)
        Me.pb_Version.Name = "pb_Version"
        Me.pb_Version.Size = New System.Drawing.Size(200, 200)
        Me.pb_Version.Visible = False
        '
        'lbl_version
        '
        Me.lbl_version.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lbl_version.Location = New System.Drawing.Point(13, 149)
        Me.lbl_version.Name = "lbl_version"
        Me.lbl_version.Size = New System.Drawing.Size(60, 14)
        Me.lbl_version.Text = "ver.0.0.0.0"
        Me.lbl_version.Visible = False
        '
        'warning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(176, 180)
        Me.Controls.Add(Me.lbl_version)
        Me.Controls.Add(Me.pb_Version)
        Me.Controls.Add(Me.pb_Warning)
        Me.Menu = Me.mainMenu1
        Me.Name = "warning"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pb_Warning As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents pb_Version As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_version As System.Windows.Forms.Label

End Class
