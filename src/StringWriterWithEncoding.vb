''' <summary>
''' A StringWriter that reports the given Encoding instead of UTF-16.
''' </summary>
Public Class StringWriterWithEncoding
    Inherits System.IO.StringWriter

    Private _encoding As System.Text.Encoding

    Public Sub New(sb As System.Text.StringBuilder, encoding As System.Text.Encoding)
        MyBase.New(sb)
        _encoding = encoding
    End Sub

    Public Overrides ReadOnly Property Encoding As System.Text.Encoding
        Get
            Return _encoding
        End Get
    End Property

End Class
