''' <summary>
''' The settings that frmMain saves to and reads from settings.xml.
''' </summary>
Public Class clsIGRSettings
    Public GetURL As String
    Public SaveToPath As String
    Public NumberOfImages As Integer
End Class
