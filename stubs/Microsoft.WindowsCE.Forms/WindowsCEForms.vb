' Stand-in for the .NET Compact Framework assembly Microsoft.WindowsCE.Forms, which cannot be had
' off the phone. It holds only the members PackeSta calls: a LogFont for the graph's font, and the
' device's platform, answered as a Pocket PC (a touch screen), the kind of device this host stands in for.
Namespace Microsoft.WindowsCE.Forms

    Public Enum LogFontQuality
        [Default] = 0
        ClearType = 5
    End Enum

    Public Class LogFont
        Public Height As Integer
        Public Width As Integer
        Public Quality As LogFontQuality
        Public FaceName As String
    End Class

    Public Enum WinCEPlatform
        WinCEGeneric = 0
        PocketPC = 1
        Smartphone = 2
    End Enum

    Public NotInheritable Class SystemSettings
        Public Shared ReadOnly Property Platform() As WinCEPlatform
            Get
                Return WinCEPlatform.PocketPC
            End Get
        End Property
    End Class

End Namespace
