Imports System.IO
Imports System.Text

''' <summary>
''' A StringWriter that reports UTF-8, so the XML declaration matches the file File.WriteAllText writes.
''' </summary>
Public Class StringWriterUtf8
    Inherits StringWriter

    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            Return Encoding.UTF8
        End Get
    End Property
End Class
