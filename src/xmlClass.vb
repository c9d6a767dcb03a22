''' <summary>
''' The settings kept in config.xml. A new one holds the defaults the form starts with.
''' </summary>
Public Class xmlClass
    Public Plan_Check As Boolean = False
    Public Plan_Select As Integer = 0
    Public Save_Second As Integer = 60
    Public Alert_Check As Boolean = False
    Public Alert_Manual1 As Long = 0
    Public Alert_Manual2 As Long = 0
    Public Use_Registry As Boolean = False
    Public Hide_Check As Boolean = False
    Public Interface_Check As Boolean = False
    Public User_ID As String = ""
    Public User_Password As String = ""
    Public User_Phone As String = ""
End Class
