Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents txt_ByteToday As uc_TextBox
    Friend WithEvents txt_ByteMonth3 As uc_TextBox
    Friend WithEvents txt_ByteMonth2 As uc_TextBox
    Friend WithEvents txt_ByteMonth1 As uc_TextBox
    Friend WithEvents txt_MoneyMonth3 As uc_TextBox
    Friend WithEvents txt_MoneyMonth2 As uc_TextBox
    Friend WithEvents txt_MoneyMonth1 As uc_TextBox
    Friend WithEvents txt_MoneyToday As uc_TextBox
    Friend WithEvents txt_PacketMonth3 As uc_TextBox
    Friend WithEvents txt_PacketMonth2 As uc_TextBox
    Friend WithEvents txt_PacketMonth1 As uc_TextBox
    Friend WithEvents txt_PacketToday As uc_TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents mnu_Left As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_version As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Tab As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Right As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Close As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Data As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_GetPacket As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Graph As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_ReDraw As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Config As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Save As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_MyWillcom As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_MyWillcomGet As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_End As System.Windows.Forms.MenuItem
    Private WithEvents txt_PacketTo2 As System.Windows.Forms.TextBox
    Private WithEvents txt_PacketTo1 As System.Windows.Forms.TextBox
    Private WithEvents lbl_MoneyParPacket4 As System.Windows.Forms.Label
    Private WithEvents lbl_packet4_From As System.Windows.Forms.Label
    Private WithEvents txt_PacketTo4 As System.Windows.Forms.TextBox
    Private WithEvents txt_Rate4 As System.Windows.Forms.TextBox
    Private WithEvents txt_PacketFrom4 As System.Windows.Forms.TextBox
    Private WithEvents lbl_MoneyParPacket3 As System.Windows.Forms.Label
    Private WithEvents lbl_packet3_From As System.Windows.Forms.Label
    Private WithEvents txt_PacketTo3 As System.Windows.Forms.TextBox
    Private WithEvents txt_Rate3 As System.Windows.Forms.TextBox
    Private WithEvents txt_PacketFrom3 As System.Windows.Forms.TextBox
    Private WithEvents lbl_MoneyParPacket2 As System.Windows.Forms.Label
    Private WithEvents lbl_packet2_From As System.Windows.Forms.Label
    Private WithEvents chk_Registry As System.Windows.Forms.CheckBox
    Private WithEvents lbl_MyWillcomTitle As System.Windows.Forms.Label
    Private WithEvents lbl_MyWillcomWarning As System.Windows.Forms.Label
    Friend WithEvents pnl_Graph As System.Windows.Forms.Panel
    Friend WithEvents mnu_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_DataForcus As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_GraphForcus As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_ConfigForcus As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_MyWillcomForcus As System.Windows.Forms.MenuItem
    Friend WithEvents pnl_Main As System.Windows.Forms.Panel
    Friend WithEvents pnl_Config As System.Windows.Forms.Panel
    Friend WithEvents pnl_MyWillcom As System.Windows.Forms.Panel
    Friend WithEvents SmartphoneTab1 As network.SmartphoneTab
#End Region

    Private Shared cls As New xmlClass()
    Private Shared FileName As String = ""
End Class
