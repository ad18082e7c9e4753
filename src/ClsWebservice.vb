Public Class ClsWebservice

    ''' <summary>
    ''' The raw answer of the latest Send, shown by FrmVisXML when something goes wrong.
    ''' </summary>
    Public xmlDataBuffer As String = Nothing

    ' Parameter: InURL, OutXDokument, OutFejlkode, OutFejltekst
    ' Returnerer: True når DATA/STATUS/CODE er OK
    ' Formål: Sender forespørgsel til webservice og afkoder svaret
    Public Function Send(ByVal InURL As String, ByRef OutXDokument As XDocument, ByRef OutFejlkode As String, ByRef OutFejltekst As String) As Boolean

        Try
            xmlDataBuffer = Nothing
            Dim httpResp As System.Net.WebResponse = System.Net.WebRequest.Create(InURL).GetResponse()
            Using sr As New IO.StreamReader(httpResp.GetResponseStream())
                xmlDataBuffer = sr.ReadToEnd()
            End Using
            httpResp.Close()

            OutXDokument = XDocument.Parse(xmlDataBuffer)
            OutFejlkode = XMLElementData(OutXDokument.Element("DATA").Element("STATUS"), "CODE")
            OutFejltekst = XMLElementData(OutXDokument.Element("DATA").Element("STATUS"), "TEXT")
            Return OutFejlkode = "OK"

        Catch ex As System.Net.WebException When TypeOf ex.Response Is System.Net.HttpWebResponse
            ' Fejl fra HTTP-serveren
            OutFejlkode = CInt(DirectCast(ex.Response, System.Net.HttpWebResponse).StatusCode)
            OutFejltekst = DirectCast(ex.Response, System.Net.HttpWebResponse).StatusDescription
        Catch ex As Exception
            OutFejltekst = ex.Message
        End Try
        Return False

    End Function

    ' Parameter: InElement, InNavn
    ' Returnerer: Værdien af elementets barn - Nothing hvis det ikke findes
    Public Function XMLElementData(ByVal InElement As XElement, ByVal InNavn As String) As String

        If IsNothing(InElement.Element(InNavn)) Then
            Return Nothing
        Else
            Return InElement.Element(InNavn).Value
        End If

    End Function

End Class
