Imports Microsoft.Office.Interop

<Collection("Excel")>
Public Class HentTest

    <Fact>
    Sub Hent_i_aktivt_ark_med_talformater()
        ' NyAddIn clears Beskeder and the session key and gives a fresh stub Excel whose only
        ' sheet, Ark1, is active.
        Dim addIn As ThisAddIn = NyAddIn()
        Dim ark As Excel.Worksheet = addIn.Application.ActiveSheet
        Dim trin As String() = Nothing
        ' F9 lies outside the one-line result, so finding it empty at the end shows that the
        ' active sheet is cleared before the import, not only written over.
        ark.Range("F9").Value = New Object(,) {{"gammelt"}}
        ' The timer in Koer runs these steps in order while HentDataudtraek's modal dialogs are
        ' open. The only numeric parameter control is set to 2023, and Yes answers the overwrite
        ' question that an import into the active sheet brings.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Posteringer"),
             Oversigt(Sub(o) o.grpDataudtraekParametre.Controls.OfType(Of NumericUpDown).Single().Value = 2023),
             Hent(), Svar("Yes"),
             Function()
                 ' Polled every 100 ms. It returns False until the import label reads Udført, and
                 ' only then copies the labels of the two earlier steps for the assertion below.
                 Dim d As FrmDownloadXMLData = Application.OpenForms.OfType(Of FrmDownloadXMLData).FirstOrDefault()
                 If d Is Nothing OrElse d.lblImporterXML.Text <> "Udført" Then Return False
                 trin = {d.lblDanUdtraekPaaServer.Text, d.lblDownloadUdtraek.Text}
                 Return True
             End Function, Svar(), Luk())
        Assert.Equal({"Udført", "Udført"}, trin)
        Assert.Equal({"Bekræft overskrivning: Eksisterende data i det aktive ark vil blive overskrevet" & vbCrLf & vbCrLf & "Vil du fortsætte?",
                      "Information: 1 linje(r) er blevet importeret"}, Beskeder)
        Assert.Equal({"Konto", "Tekst", "Bogført", "Beløb"}, {Celle(addIn, "A1"), Celle(addIn, "B1"), Celle(addIn, "C1"), Celle(addIn, "D1")})
        Assert.Equal({"0101", "Gravstedsleje", #1/3/2023#, 1180D}, {Celle(addIn, "A2"), Celle(addIn, "B2"), Celle(addIn, "C2"), Celle(addIn, "D2")})
        ' Read through ark.Celler because the stub's Range.NumberFormat cannot be read. The text
        ' format @ is what keeps account 0101 with its leading zero.
        Assert.Equal({"@", "dd-MM-yyyy", "#,##0.00"}, {ark.Celler((2, 1)).NumberFormat, ark.Celler((2, 3)).NumberFormat, ark.Celler((2, 4)).NumberFormat})
        ' Only one line comes back, so row 3 under the header and that line stays empty.
        Assert.Null(Celle(addIn, "A3"))
        Assert.Null(Celle(addIn, "F9"))
    End Sub

    <Fact>
    Sub Hent_i_nyt_ark_kraever_et_navn()
        Dim addIn As ThisAddIn = NyAddIn()
        ' Et svar i UTF-8: æ, ø og å bevares
        Dim utf8 As String = "<DATA><STATUS><CODE>OK</CODE></STATUS><STATISTIK><ANTAL_LINJER>1</ANTAL_LINJER></STATISTIK><LAYOUT><KOLONNER>" &
                             "<KOLONNE><NAVN>Navn</NAVN><DATATYPE>TEKST</DATATYPE></KOLONNE></KOLONNER></LAYOUT><LINJE><NAVN>Søren Åberg</NAVN></LINJE></DATA>"
        ' An empty sheet name only brings a message: the three sheet names asserted below show
        ' that no sheet was made for it. A new sheet brings no overwrite question, so each Hent
        ' here is followed by a single Svar.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Brugere"), Hent(nytArk:=""), Svar(), Hent(nytArk:="Brugere"), Svar(),
             Oversigt(Sub(o) ClsKonstanter.sessionServerURL = Svarer(utf8)), Hent(nytArk:="Tegn"), Svar(), Luk())
        Assert.Equal({"Information: Du skal angive et navn for det nye ark", "Information: 2 linje(r) er blevet importeret", "Information: 1 linje(r) er blevet importeret"}, Beskeder)
        Assert.Equal({"Ark1", "Brugere", "Tegn"}, addIn.Application.Worksheets.Select(Function(a) a.Name))
        Assert.Equal("Tegn", addIn.Application.ActiveSheet.Name)
        ' Worksheets is a zero-based List in the stub, so index 1 is the Brugere sheet, whose row
        ' 3 keeps æ, ø and å sent by the ASCII server.
        Assert.Equal({"søren å", "Søren Åberg"}, {addIn.Application.Worksheets(1).Range("A3").Value, addIn.Application.Worksheets(1).Range("B3").Value})
        ' A2 of the active Tegn sheet comes from the UTF-8 answer of Svarer, which the test sets
        ' as the session's server address just before the last Hent.
        Assert.Equal("Søren Åberg", Celle(addIn, "A2"))
    End Sub

    <Fact>
    Sub Parametrene_afgraenser_udtraekket()
        Dim addIn As ThisAddIn = NyAddIn()
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Gravsteder"),
             Oversigt(Sub(o)
                          o.grpDataudtraekParametre.Controls.OfType(Of DateTimePicker).Single().Value = #1/1/1920#
                          o.grpDataudtraekParametre.Controls.OfType(Of ComboBox).Single().SelectedValue = "B"
                      End Sub),
             Hent(), Svar("Yes"), Svar(), Luk())
        ' Beskeder(0) is the overwrite question answered Yes, so index 1 holds the import count.
        Assert.Equal("Information: 1 linje(r) er blevet importeret", Beskeder(1))
        Assert.Equal({"0007", "Karen Lund", #10/20/1930#, "J", "B", 2100.75D}, {"A2", "B2", "C2", "D2", "E2", "F2"}.Select(Function(a) Celle(addIn, a)))
    End Sub

    <Fact>
    Sub Datoer_foer_1900_udskiftes_og_markeres()
        Dim addIn As ThisAddIn = NyAddIn()
        ' The first two replacement dates are refused with a message each: 31-12-1899 lies before
        ' the 01-01-1900 cut-off, and 31-02-1950 is no real date. Only 01-06-1950 goes on to the
        ' overwrite question.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Gravsteder"),
             Hent(udskiftDato:="31-12-1899"), Svar(), Hent(udskiftDato:="31-02-1950"), Svar(),
             Hent(udskiftDato:="01-06-1950"), Svar("Yes"), Svar(), Luk())
        Assert.Equal({"DravoVo: Dato til udskiftning af datoer må ikke være før 01-01-1900",
                      "DravoVo: Dato til udskiftning af datoer før 01-01-1900 er ikke valid"}, Beskeder.Take(2))
        ' After the two refusals, index 2 is the overwrite question, so the import message is at
        ' index 3.
        Assert.Equal("Information: 2 linje(r) er blevet importeret" & vbCrLf & vbCrLf & "VIGTIGT! Dataene indeholder datoer før 01-01-1900. Vær derfor opmærksom, at 1 dato(er) er blevet udskiftet med (01-06-1950)", Beskeder(3))
        ' Row 2's original date 03-04-1890 is replaced by the chosen date, coloured red and given
        ' a note with the original. Row 3's 1975 date is kept and gets no colour.
        Dim tidlig As Excel.Celle = addIn.Application.ActiveSheet.Celler((2, 3))
        Assert.Equal({#6/1/1950#, System.Drawing.Color.Red, "Oprindelig dato:" & vbCrLf & "03-04-1890"}, {tidlig.Value, tidlig.Color, tidlig.Note})
        Assert.Equal(#6/15/1975#, Celle(addIn, "C3"))
        Assert.Null(addIn.Application.ActiveSheet.Celler((3, 3)).Color)
    End Sub

    <Fact>
    Sub Serverens_fejlstatus_vises()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim frigivet As Boolean
        ' Derefter kan serveren ikke nås: downloadvinduet lukkes, og Excel kan bruges igen
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Brugere"),
             Oversigt(Sub(o) ClsKonstanter.sessionSessionsnoegle = "udloebet"), Hent(), Svar("Yes"), Svar(),
             Oversigt(Sub(o) ClsKonstanter.sessionServerURL = "http://localhost:1/bsk_xmldata"), Hent(), Svar("Yes"), Svar(),
             Function()
                 ' Read inside a step while the overview is still open, so it checks that
                 ' Interactive and the cursor are restored right after the failed download, not
                 ' only when the dialogs close.
                 frigivet = addIn.Application.Interactive And addIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                 Return Not Application.OpenForms.OfType(Of FrmDownloadXMLData).Any()
             End Function, Luk())
        ' The made-up session key makes the server answer FEJL, and its TEXT is shown below the
        ' add-in's own line.
        Assert.Equal("Fejl: Der opstod en fejl ved hetning af dataudtræk" & vbCrLf & vbCrLf & "Ukendt sessionsnøgle - log på igen", Beskeder(1))
        ' Nothing is expected to answer on port 1, so only the message title is checked.
        Assert.StartsWith("DravoVo: ", Beskeder(3))
        Assert.True(frigivet)
    End Sub

    <Fact>
    Sub Data_der_ikke_kan_laeses_vises_som_XML()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim xml As String = Nothing
        ' The Indbetalinger data holds the text "tolv kr." in BELOEB, and the import reports an
        ' error. Answering Yes to the next question opens FrmVisXML, whose text the posted step
        ' copies before closing the window.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Indbetalinger"), Hent(), Svar("Yes"), Svar(), Svar("Yes"),
             Paa(Of FrmVisXML)(Sub(v)
                                   xml = v.txtXML.Text
                                   v.Close()
                               End Sub), Luk())
        Assert.StartsWith("Fejl: Der opstod en fejl ved import af XML-data: ", Beskeder(1))
        Assert.Equal("Information: Vis XML-data fra serveren?", Beskeder(2))
        Assert.StartsWith("<?xml version=""1.0"" encoding=""us-ascii""?><DATA><STATUS><CODE>OK</CODE></STATUS>", xml)
        Assert.Contains("<BELOEB>tolv kr.</BELOEB>", xml)
    End Sub

End Class
