' Holds the designer half of a Windows Mobile form. It covers disposal and the control fields,
' plus Win32 window-message and virtual-key constants, shared XML serializer and file-stream
' fields, and native imports from CoreDll.dll for sending key presses and changing window
' visibility. The controls are WithEvents fields, so Handles clauses in the partial class bind
' their events.
Imports System.Xml                   'XML関連
Imports System.Xml.Serialization     'XMLのシリアライズ関連
Imports System.IO                    'ファイルIO関連
Imports Microsoft.WindowsCE.Forms
Imports network
Imports System.Runtime.InteropServices
Imports System.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Releases the designer container before the base form, and only when disposing is True,
    ''' because during finalization managed components may already be gone.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing until the designer adds a component, so the check avoids a null
        ' call.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the native window handle is always released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Container for designer-created components, disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new control to one moves its Handles-bound
    ''' event handlers to that control.
    ''' </summary>
    Private WithEvents lbl_ConfigPlan As System.Windows.Forms.Label
    Private WithEvents lbl_ByteMonth3 As System.Windows.Forms.Label
    Private WithEvents lbl_ByteMonth2 As System.Windows.Forms.Label
    Private WithEvents lbl_ByteMonth1 As System.Windows.Forms.Label
    Private WithEvents lbl_ByteToday As System.Windows.Forms.Label
    Private WithEvents lbl_Byte As System.Windows.Forms.Label
    Private WithEvents lbl_Packet As System.Windows.Forms.Label
    Private WithEvents lbl_Monay As System.Windows.Forms.Label
    Private WithEvents lbl_Plan As System.Windows.Forms.Label
    Private WithEvents pb_Graph As System.Windows.Forms.PictureBox
    Private WithEvents lbl_PacketAlert2 As System.Windows.Forms.Label
    Private WithEvents txt_PacketAlert2 As System.Windows.Forms.TextBox
    Private WithEvents lbl_PacketAlert1 As System.Windows.Forms.Label
    Private WithEvents chk_Alert As System.Windows.Forms.CheckBox
    Private WithEvents chk_Hide As System.Windows.Forms.CheckBox
    Private WithEvents chk_Interface As System.Windows.Forms.CheckBox
    Private WithEvents lbl_Interval_second As System.Windows.Forms.Label
    Private WithEvents txt_PacketAlert1 As System.Windows.Forms.TextBox
    Private WithEvents lbl_Interval As System.Windows.Forms.Label
    Private WithEvents txt_Interval As System.Windows.Forms.TextBox
    Private WithEvents txt_Rate2 As System.Windows.Forms.TextBox
    Private WithEvents txt_PacketFrom2 As System.Windows.Forms.TextBox
    Private WithEvents lbl_packet1_From As System.Windows.Forms.Label
    Private WithEvents txt_Rate1 As System.Windows.Forms.TextBox
    Private WithEvents txt_PacketFrom1 As System.Windows.Forms.TextBox
    Private WithEvents lbl_MoneyParPacket1 As System.Windows.Forms.Label
    Private WithEvents cmb_Plan As System.Windows.Forms.ComboBox
    Private WithEvents lbl_Phone As System.Windows.Forms.Label
    Private WithEvents lbl_Pass As System.Windows.Forms.Label
    Private WithEvents lbl_ID As System.Windows.Forms.Label
    Private WithEvents txt_Phone As System.Windows.Forms.TextBox
    Private WithEvents txt_Pass As System.Windows.Forms.TextBox
    Private WithEvents txt_ID As System.Windows.Forms.TextBox
#End Region

#Region "変数"
    ''' <summary>
    ''' Message identifiers carry the standard Win32 values, for example WM_KEYDOWN 0x100 and
    ''' WM_KEYUP 0x101.
    ''' </summary>
    Const WM_SYSKEYDOWN As Int32 = &H104
    Const WM_KEYDOWN As Int32 = &H100
    Const WM_KEYUP As Int32 = &H101
    Const WM_COMMAND As Int32 = &H111
    Const WM_SETTEXT As Int32 = &HC

    ''' <summary>
    ''' Virtual-key codes must stay within 0 to 255, since keybd_event takes the key as a Byte.
    ''' </summary>
    Const VK_SHIFT As Int32 = &H10
    Const VK_DOWN As Int32 = &H28
    Const VK_UP As Int32 = &H26
    Const VK_TAB As Int32 = &H9
    Const VK_RETURN As Int32 = &HD
    Const VK_F2 As Int32 = &H71
    Const VK_V As Int32 = &H56
    Const VK_OK1 As Int32 = 92
    Const VK_OK2 As Int32 = 117

    Const VK_CONTROL As Int32 = &H11
    ''' <summary>
    ''' Passed as dwFlags to keybd_event to send a key release, so a full keystroke takes two calls:
    ''' one with flags 0 and one with this flag.
    ''' </summary>
    Const KEYEVENTF_KEYUP As Int32 = &H2
    '-------------------------
    'AgentPackeStaのためのno_tokei.xmlの内容を読み込んでXlsファイルを作る変数
    Private Shared serializer As System.Xml.Serialization.XmlSerializer
    ''' <summary>
    ''' Shared fields are common to every MainForm instance, so one serializer and one open stream
    ''' serve them all.
    ''' </summary>
    Private Shared fs As System.IO.FileStream

    '-------------------------
    'インターフェースのバイト数を表示するための変数

    '-------------------------
    'Statistics.dbにアクセスし、パケット料金を計算して
    '計算した結果をグラフに表示するための変数 
    '--------------------------
    'パケット料金のアラートを出す時の回数を計算する為の変数
    '----------------------
    'Config.xmlファイル名称
    '----------------------
    'アプリケーションを閉じるときに
    'xmlファイルにアクセスしないフラグ
    Private Flag As Boolean
    'グローバル変数（ドラッグ開始位置）
    Private ScrollPt As Point
    'Tabダイアログを閉じる為のフラグ
#End Region

    ''' <summary>
    ''' Byte parameters receive the virtual-key constants above; dwExtraInfo is passed through to
    ''' the key event unchanged.
    ''' </summary>
    Private Declare Sub keybd_event Lib "CoreDll.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' hWnd is declared as a 32-bit Integer, which matches handle size on Windows CE. The return
    ''' value reports whether the window was visible before the call.
    ''' </summary>
    Private Declare Function ShowWindow Lib "CoreDll.dll" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Boolean
End Class
