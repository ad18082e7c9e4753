''' <summary>
''' Calls ClsWebservice.Send against the test server and checks that on failure it returns False and
''' reports a code and text for three kinds of error. The code and text are read after each call, so
''' Send fills them through its reference parameters.
''' </summary>
<Collection("Excel")>
Public Class WebserviceTest

    <Fact>
    Sub Send_giver_status_og_tekst_ved_fejl()
        NyAddIn()
        Dim send = Function(url As String) As String()
                       Dim xml As XDocument = Nothing, kode As String = Nothing, tekst As String = Nothing
                       Assert.False(New ClsWebservice().Send(url, xml, kode, tekst))
                       Return {kode, tekst}
                   End Function
        ' An error reported by the service itself gives the code FEJL and the server's text.
        Assert.Equal({"FEJL", "Ukendt sessionsnøgle - log på igen"}, send("http://localhost:8089/bsk_xmldata/Bs_wsxmldatagen_pck.DataudtraekOversigt?InSessionsnoegle=x"))
        ' An HTTP error gives its status code and reason phrase.
        Assert.Equal({"404", "Not Found"}, send("http://localhost:8089/bsk_xmldata/Bs_wsxmldatagen_pck.Ukendt"))
        Dim afvist As String() = send("http://localhost:1/bsk_xmldata/Bs_wsxmldatagen_pck.Login")
        ' With no server listening on port 1, there is no code but there is a nonempty text.
        Assert.Null(afvist(0))
        Assert.NotEmpty(afvist(1))
    End Sub

End Class
