''' <summary>
''' Holds an ID and its display text, both set by the constructor.
''' </summary>
Public Class ClsComboboksElement

    Public Property ID As String
    Public Property TEKST As String

    Public Sub New(ByVal InID As String, ByVal InTekst As String)
        ID = InID
        TEKST = InTekst
    End Sub

End Class
