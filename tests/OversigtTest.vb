''' <summary>
''' Logs in, works the data extract overview, and checks how it groups extracts, builds parameter
''' controls from the server's data, and handles errors and repeated use. Each test passes Koer the
''' login followed by Vaelg, Oversigt and Svar steps in the order the forms and messages are
''' expected to appear. State is captured inside the callbacks and asserted after the run.
''' </summary>
<Collection("Excel")>
Public Class OversigtTest

    <Fact>
    Sub Oversigten_grupperer_efter_applikationskode()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim grupper As List(Of String) = Nothing, udfoldet As Boolean
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(),
             Oversigt(Sub(o)
                          ' Each group is rendered as its text, ": ", then its children joined by
                          ' commas.
                          grupper = o.treeDataudtraek.Nodes.Cast(Of TreeNode).Select(Function(g) g.Text & ": " & String.Join(", ", g.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))).ToList()
                          ' Every group node must be expanded when the overview opens.
                          udfoldet = o.treeDataudtraek.Nodes.Cast(Of TreeNode).All(Function(g) g.IsExpanded)
                          o.cmdLuk.PerformClick()
                      End Sub))
        Assert.Equal({"Kirkegård: Gravsteder, Gravstedskort", "Regnskab: Posteringer, Indbetalinger", "Øvrige: Brugere"}, grupper)
        Assert.True(udfoldet)
    End Sub

    <Fact>
    Sub Websystem_uden_kontonr_har_sine_egne_udtraek()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim grupper As String = Nothing
        ' A system logged in without an account number gets its own set of extracts.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa("BSKKODEN", "", "odense", "Gravsted2"),
             Oversigt(Sub(o)
                          grupper = String.Join(", ", o.treeDataudtraek.Nodes.Cast(Of TreeNode).Select(Function(g) g.Text & "/" & g.Nodes(0).Text))
                          o.cmdLuk.PerformClick()
                      End Sub))
        Assert.Equal("kommunal Kirkegård/Begravelser", grupper)
    End Sub

    <Fact>
    Sub Parametre_bygges_med_serverens_graenser()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim kontroller As List(Of Control) = Nothing, aar As NumericUpDown = Nothing, hentAktiv As Boolean
        ' Parameter controls are captured after Gravsteder and again after Posteringer, which
        ' shows that the group box is rebuilt for each selection.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Vaelg("Gravsteder"),
             Oversigt(Sub(o) kontroller = o.grpDataudtraekParametre.Controls.Cast(Of Control).ToList()),
             Vaelg("Posteringer"),
             Oversigt(Sub(o)
                          aar = o.grpDataudtraekParametre.Controls.OfType(Of NumericUpDown).Single()
                          hentAktiv = o.cmdHentUdtraek.Enabled
                          o.cmdLuk.PerformClick()
                      End Sub))
        Dim dato As DateTimePicker = kontroller.OfType(Of DateTimePicker).Single()
        ' The date's value, minimum and maximum all come from the server's limits.
        Assert.Equal({#1/1/1850#, #1/1/1800#, #12/31/9998#}, {dato.Value.Date, dato.MinDate, dato.MaxDate})
        Assert.True(kontroller.OfType(Of CheckBox).Single().Checked)
        Assert.Equal({"Østre afdeling", "Søndre afdeling"}, kontroller.OfType(Of ComboBox).Single().Items.Cast(Of ClsComboboksElement).Select(Function(e) e.TEKST))
        ' Labels appear in the order of their parameters.
        Assert.Equal({"Erhvervet fra", "Aktive", "Afdeling"}, kontroller.OfType(Of Label).Select(Function(l) l.Text))
        ' The year spinner takes minimum 2000, maximum 2030 and value 2024 from the server.
        Assert.Equal({2000D, 2030D, 2024D}, {aar.Minimum, aar.Maximum, aar.Value})
        Assert.True(hentAktiv)
    End Sub

    <Fact>
    Sub Udtraek_uden_parametre_gruppe_og_ukendt_parametertype()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim hentAktiv As New List(Of Boolean), antalKontroller As New List(Of Integer)
        ' Records the fetch button state and control count after each selection.
        Dim status As Action(Of FrmDataudtraekOversigt) = Sub(o)
                                                             hentAktiv.Add(o.cmdHentUdtraek.Enabled)
                                                             antalKontroller.Add(o.grpDataudtraekParametre.Controls.Count)
                                                         End Sub
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(),
             Vaelg("Brugere"), Oversigt(status),
             Vaelg("Gravsteder"), Vaelg("Regnskab"), Oversigt(status),
             Vaelg("Gravstedskort"), Svar(), Oversigt(status), Luk())
        Assert.Equal({True, False, False}, hentAktiv)
        Assert.Equal({0, 0, 0}, antalKontroller)
        ' The type's name follows the message text after two line breaks.
        Assert.StartsWith("Klientversion: Denne version af GallaTec understøtter ikke parametertypen: " & vbCrLf & vbCrLf & "Windows.Forms.TrackBar", Beskeder.Single())
    End Sub

    <Fact>
    Sub Fejl_ved_parametre_tilbyder_serverens_XML()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim xml As String = Nothing
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(),
             Oversigt(Sub(o)
                          ' An invalid session key makes the parameter fetch for Gravsteder fail.
                          ClsKonstanter.sessionSessionsnoegle = "udloebet"
                          o.treeDataudtraek.SelectedNode = Node(o, "Gravsteder")
                      End Sub),
             Svar(), Svar("Yes"),
             Paa(Of FrmVisXML)(Sub(v)
                                   xml = v.txtXML.Text
                                   v.Close()
                               End Sub), Luk())
        Assert.Equal("Fejl: Der opstod en fejl ved hentning af parametre til dataudtræk: Ukendt sessionsnøgle - log på igen", Beskeder(0))
        ' The XML is shown with non-ASCII characters as numeric entities.
        Assert.Contains("<TEXT>Ukendt sessionsn&#xF8;gle - log p&#xE5; igen</TEXT>", xml)
    End Sub

    <Fact>
    Sub Luk_og_knappen_kan_bruges_igen()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim oversigter As New HashSet(Of FrmDataudtraekOversigt)
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Oversigt(Sub(o) oversigter.Add(o)), Luk())
        ' The second run logs in with the button, reusing the kept fields, and must get a new
        ' overview, so the set holds two forms.
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f) f.cmdLogin.PerformClick()), Oversigt(Sub(o) oversigter.Add(o)), Luk())
        Assert.Equal(2, oversigter.Count)
        Assert.All(oversigter, Sub(o) Assert.False(o.Visible))
    End Sub

End Class
