Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The start of the program and the device questions the forms ask.
''' </summary>
Public Module MainClass

    Public Enum Resolution
        HIGH
        NORMAL
    End Enum

    Public Enum Platform
        Smartphone
        PocketPC
    End Enum

    ''' <summary>The folder of PackeSta.exe, without a closing separator.</summary>
    Public Function GetAssmblyDirecrtory() As String
        Return Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>HIGH on a high-DPI (VGA, 192 DPI) screen.</summary>
    Public Function CheckResolution() As Resolution
        Using c As New Control, g As Graphics = c.CreateGraphics()
            If g.DpiX >= 192 Then
                Return Resolution.HIGH
            End If
        End Using
        Return Resolution.NORMAL
    End Function

    Public Function GetPlatform() As Platform
        If Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.Smartphone Then
            Return Platform.Smartphone
        End If
        Return Platform.PocketPC
    End Function

    ''' <summary>
    ''' The first launch (no config.xml) asks first, and on Yes writes config.xml and the data
    ''' folder; later launches open the form, which then minimizes itself.
    ''' </summary>
    Public Sub Main()
        Dim ConfigFileName As String = GetAssmblyDirecrtory() & "\config.xml"
        If File.Exists(ConfigFileName) Then
            Application.Run(New MainForm(False))
            Return
        End If

        If New warning().ShowDialog() <> DialogResult.Yes Then
            Return
        End If
        Directory.CreateDirectory(GetAssmblyDirecrtory() & "\data")
        Using fs As New FileStream(ConfigFileName, FileMode.Create)
            Dim serializer As New XmlSerializer(GetType(xmlClass))
            serializer.Serialize(fs, New xmlClass())
        End Using
        Application.Run(New MainForm(True))
    End Sub

End Module
