''' <summary>
''' Plain holder of six string properties describing one data extract and its web services.
''' </summary>
Public Class ClsDataudtraek

    Public Property ID As String
    Public Property Applikationkode As String
    Public Property Navn As String
    Public Property Beskrivelse As String
    Public Property Webservice As String
    Public Property WebserviceParametre As String

End Class
