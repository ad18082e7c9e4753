''' <summary>
''' Holds a web system's code, name and HTTP server URL, set together by the constructor but
''' writable afterwards.
''' </summary>
Public Class ClsWebsystem

    Public Property Websystem As String
    Public Property Navn As String
    Public Property HTTPServerURL As String

    Public Sub New(ByVal InWebsystem As String, ByVal InNavn As String, ByVal InHTTPServerURL As String)
        Websystem = InWebsystem
        Navn = InNavn
        HTTPServerURL = InHTTPServerURL
    End Sub

End Class
