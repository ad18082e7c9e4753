' Stand-in for websystemernes XML-dataservice (<websystem>_xmldata), som DravoVo henter data fra.
' Svarer efter protokollen i ../shared/DESIGN.md med data fra XmlData.xml ved siden af programmet.
' Start: XmlDataServer.exe [port] - standard er port 8089 på localhost.
Imports System.Net
Imports System.Xml

Module XmlDataServer

    Private data As XElement
    ' Sessionsnøgle -> websystem
    Private ReadOnly sessioner As New Dictionary(Of String, String)

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "8089")
        data = XElement.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "XmlData.xml"))

        Dim lytter As New HttpListener
        lytter.Prefixes.Add("http://localhost:" & port & "/")
        lytter.Start()
        Console.WriteLine("XmlDataServer lytter på http://localhost:" & port & "/<websystem>_xmldata/")
        Do
            Dim kontekst As HttpListenerContext = lytter.GetContext()
            Try
                Besvar(kontekst)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            kontekst.Response.Close()
        Loop
    End Sub

    ' Formål: /<websystem>_xmldata/<service>?<parametre>
    Private Sub Besvar(ByVal kontekst As HttpListenerContext)
        Dim adresse() As String = kontekst.Request.RawUrl.Split("?"c)
        Dim dele() As String = adresse(0).Trim("/"c).Split("/"c)
        Dim parametre As New Dictionary(Of String, String)
        If adresse.Length > 1 Then
            For Each del As String In adresse(1).Split("&"c)
                Dim navnVaerdi() As String = del.Split("="c)
                parametre(navnVaerdi(0)) = WebUtility.UrlDecode(If(navnVaerdi.Length > 1, navnVaerdi(1), ""))
            Next
        End If

        If dele.Length <> 2 OrElse Not dele(0).EndsWith("_xmldata") Then
            kontekst.Response.StatusCode = 404
            Return
        End If
        Dim websystemNavn As String = dele(0).Substring(0, dele(0).Length - "_xmldata".Length)
        Dim websystem As XElement = data.<WEBSYSTEM>.FirstOrDefault(Function(w) w.@NAVN = websystemNavn)
        Dim service As String = dele(1)

        If service = "Bs_wsxmldatagen_pck.Login" Then
            Dim bruger As XElement = Nothing
            If websystem IsNot Nothing Then
                bruger = websystem.<BRUGER>.FirstOrDefault(Function(b) b.@BRUGERNAVN = Parameter(parametre, "InBrugernavn") AndAlso
                                                                       b.@ADGANGSKODE = Parameter(parametre, "InAdgangskode") AndAlso
                                                                       (b.@KONTONR Is Nothing OrElse b.@KONTONR = Parameter(parametre, "InKontonr")))
            End If
            If bruger Is Nothing Then
                Skriv(kontekst, "FEJL", "Forkert kontonr., brugernavn eller adgangskode")
            Else
                Dim noegle As String = Guid.NewGuid().ToString("N")
                sessioner(noegle) = websystemNavn
                Skriv(kontekst, "OK", Nothing, <SESSION><NOEGLE><%= noegle %></NOEGLE></SESSION>)
            End If
            Return
        End If

        Dim oversigt As Boolean = (service = "Bs_wsxmldatagen_pck.DataudtraekOversigt")
        Dim parametreTil As XElement = Nothing
        Dim udtraek As XElement = Nothing
        If websystem IsNot Nothing Then
            parametreTil = websystem.<DATAUDTRAEK>.FirstOrDefault(Function(d) d.<WEBSERVICE_PARAMETRE>.Value = service)
            udtraek = websystem.<DATAUDTRAEK>.FirstOrDefault(Function(d) d.<WEBSERVICE>.Value = service)
        End If
        If Not oversigt And parametreTil Is Nothing And udtraek Is Nothing Then
            kontekst.Response.StatusCode = 404
            Return
        End If

        Dim sessionWebsystem As String = Nothing
        If Not sessioner.TryGetValue(Parameter(parametre, "InSessionsnoegle"), sessionWebsystem) OrElse sessionWebsystem <> websystemNavn Then
            Skriv(kontekst, "FEJL", "Ukendt sessionsnøgle - log på igen")
        ElseIf oversigt Then
            Skriv(kontekst, "OK", Nothing, From d In websystem.<DATAUDTRAEK>
                                           Select <DATAUDTRAEK><%= d.<ID> %><%= d.<APPLIKATIONKODE> %><%= d.<NAVN> %><%= d.<BESKRIVELSE> %><%= d.<WEBSERVICE> %><%= d.<WEBSERVICE_PARAMETRE> %></DATAUDTRAEK>)
        ElseIf parametreTil IsNot Nothing Then
            Skriv(kontekst, "OK", Nothing, From p In parametreTil.<PARAMETER> Select <PARAMETER><%= p.Elements() %></PARAMETER>)
        Else
            ' Hver parameter afgrænser linjerne efter sin regel
            Dim linjer As List(Of XElement) = udtraek.<LINJE>.ToList()
            Try
                For Each p As XElement In udtraek.<PARAMETER>
                    Dim vaerdi As String = Parameter(parametre, p.<PARAMETER_NAVN>.Value)
                    linjer = linjer.Where(Function(l) Opfylder(p.@REGEL, l.Element(p.@FELT).Value, vaerdi)).ToList()
                Next
            Catch ex As Exception
                Skriv(kontekst, "FEJL", "Ugyldig parameter: " & ex.Message)
                Return
            End Try
            Skriv(kontekst, "OK", Nothing, <STATISTIK><ANTAL_LINJER><%= linjer.Count %></ANTAL_LINJER></STATISTIK>, udtraek.<LAYOUT>, linjer)
        End If
    End Sub

    Private Function Parameter(ByVal parametre As Dictionary(Of String, String), ByVal navn As String) As String
        Dim vaerdi As String = Nothing
        parametre.TryGetValue(navn, vaerdi)
        Return If(vaerdi, "")
    End Function

    Private Function Dato(ByVal tekst As String) As Date
        Return Date.ParseExact(tekst, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    ' Formål: AAR = datoen ligger i året, FRA = datoen er samme dag eller senere, LIG = samme værdi
    Private Function Opfylder(ByVal regel As String, ByVal felt As String, ByVal vaerdi As String) As Boolean
        Select Case regel
            Case "AAR"
                Return Dato(felt).Year = Integer.Parse(vaerdi)
            Case "FRA"
                Return Dato(felt) >= Dato(vaerdi)
            Case Else
                Return felt = vaerdi
        End Select
    End Function

    ' Formål: Skriver <DATA> med status og indhold - som ASCII med tegnreferencer for andre tegn
    Private Sub Skriv(ByVal kontekst As HttpListenerContext, ByVal kode As String, ByVal tekst As String, ParamArray indhold() As Object)
        Dim svar As New XElement("DATA", <STATUS><CODE><%= kode %></CODE></STATUS>, indhold)
        If tekst IsNot Nothing Then svar.Element("STATUS").Add(<TEXT><%= tekst %></TEXT>)
        kontekst.Response.ContentType = "text/xml; charset=us-ascii"
        Using skriver As XmlWriter = XmlWriter.Create(kontekst.Response.OutputStream, New XmlWriterSettings With {.Encoding = Text.Encoding.ASCII})
            svar.WriteTo(skriver)
        End Using
    End Sub

End Module
