''' <summary>
''' The posters' names that fetchImages writes to IGEntries.xml.
''' </summary>
Public Class clsOutputXML
    Public Entries() As clsXMLEntry
End Class

Public Class clsXMLEntry
    Public InstaUsername As String
End Class
