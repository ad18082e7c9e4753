Public Class ClsBsUrlEncode

    ' Parameter: InTekst
    ' Returnerer: URL-kodet tekst
    ' Formål: & = + mellemrum og æøå når frem til serveren uændret
    Public Shared Function Encode(ByVal InTekst As String) As String
        Return Uri.EscapeDataString(InTekst)
    End Function

End Class
