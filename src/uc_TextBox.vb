' A user control that holds a text value, starting at "0" as its designer default, and copies
' every assignment into its label lbl.
Imports System.ComponentModel
Public Class uc_TextBox

    Private textMessage As String = "0"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    <DefaultValue("0")> _
     Public Property TextValue() As String
        Get
            Return textMessage
        End Get
        Set(ByVal Value As String)
            textMessage = Value
            lbl.Text = Value
        End Set
    End Property

End Class
