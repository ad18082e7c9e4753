''' <summary>
''' Drives the login dialog through HentDataudtraek and checks what the dialog shows, what it
''' validates, and what a login leaves behind: the session key, the server address, the remembered
''' web system and the kept password. Each test builds a fresh add-in with NyAddIn and hands Koer
''' the entry point followed by steps that act on the dialogs and messages in the order the test
''' expects them. Values are captured inside the form callbacks and asserted only after Koer
''' returns. Messages are checked through Beskeder, where each appears as its title, a colon and its
''' text.
''' </summary>
<Collection("Excel")>
Public Class LoginTest

    <Fact>
    Sub Start_forbereder_logindialogen()
        ' The last used web system is preset so the test can check that the dialog preselects it.
        Dim addIn As ThisAddIn = NyAddIn(sidsteWebsystem:="BSKKODEN")
        Dim antal As Integer, version As String = Nothing, valgt As String = Nothing
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f)
                                                                   antal = f.cboSystem.Items.Count
                                                                   version = f.lblVersion.Text
                                                                   valgt = f.cboSystem.SelectedValue
                                                                   ' Closing the dialog ends the run without any login.
                                                                   f.Close()
                                                               End Sub))
        ' Without test systems the list has 13 entries; with them it grows to 20 (see
        ' Testsystemer_fra_registreringsdatabasen).
        Assert.Equal(13, antal)
        Assert.Matches("^Version \d+\.\d+\.\d+\.\d+$", version)
        Assert.Equal("BSKKODEN", valgt)
    End Sub

    <Fact>
    Sub Login_med_Enter_husker_session_og_websystem()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim grupper As Integer
        ' Brugernavn og adgangskode med tegn, som skal URL-kodes
        Koer(AddressOf addIn.HentDataudtraek,
             Paa(Of FrmLogin)(Sub(f)
                                  f.txtKontonr.Text = "1002"
                                  f.txtBrugernavn.Text = "søren å"
                                  f.txtAdgangskode.Text = "æ&ø=å +1"
                                  ' Pressing Enter in the password field has to submit the login
                                  ' the same way the login button does.
                                  Udloes(f.txtAdgangskode, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                              End Sub),
             Oversigt(Sub(o)
                          grupper = o.treeDataudtraek.Nodes.Count
                          o.cmdLuk.PerformClick()
                      End Sub))
        ' A successful login stores a 32-character session key and the server address for later
        ' calls.
        Assert.Equal(32, ClsKonstanter.sessionSessionsnoegle.Length)
        Assert.Equal("http://localhost:8089/bsk_xmldata", ClsKonstanter.sessionServerURL)
        ' The web system is remembered as a "[WEBSYSTEM]" line in the config file; Trim drops the
        ' trailing line break.
        Assert.Equal("[WEBSYSTEM]BSK", IO.File.ReadAllText("NormezoWebDataBrugerKonfig.txt").Trim())
        ' The three groups match those checked in Oversigten_grupperer_efter_applikationskode.
        Assert.Equal(3, grupper)
        ' Kan websystemet ikke huskes, får brugeren besked og logges på alligevel
        IO.File.Delete("NormezoWebDataBrugerKonfig.txt")
        ' A directory with the config file's name makes writing the file fail, which drives the
        ' error path.
        IO.Directory.CreateDirectory("NormezoWebDataBrugerKonfig.txt")
        Try
            Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Svar(), Luk())
        Finally
            ' Removing the directory in Finally lets later tests write the config file again, even
            ' if the run fails.
            IO.Directory.Delete("NormezoWebDataBrugerKonfig.txt")
        End Try
        ' Single also proves that this was the only message shown.
        Assert.StartsWith("Information: Websystemet kunne ikke huskes til næste gang: ", Beskeder.Single())
    End Sub

    <Fact>
    Sub Loginfelter_tjekkes()
        Dim addIn As ThisAddIn = NyAddIn(testsystemer:=True)
        Dim udenKontonr As New List(Of String)
        ' Each failed attempt is followed by Svar to dismiss its message. The order of the
        ' expected messages shows the checks: account number present, then numeric, then user
        ' name, then password. For BSKKODEN the empty account number is not reported, so the user
        ' name check comes first.
        Koer(AddressOf addIn.HentDataudtraek,
             LogPaa("BSK", "", "jens", "x"), Svar(),
             LogPaa("BSK", "12a", "jens", "x"), Svar(),
             LogPaa("BSK", "1001", "", "x"), Svar(),
             LogPaa("BSK", "1001", "jens", ""), Svar(),
             LogPaa("BSKKODEN", "", "", "x"), Svar(),
             Paa(Of FrmLogin)(Sub(f)
                                  ' Index 13 is the entry with no web system, so the login must
                                  ' ask for a web system to be chosen.
                                  f.cboSystem.SelectedIndex = 13
                                  f.cmdLogin.PerformClick()
                              End Sub), Svar(),
             Paa(Of FrmLogin)(Sub(f)
                                  ' Selecting each system in turn shows whether the dialog
                                  ' disables the account number field for it.
                                  For Each system As ClsWebsystem In f.cboSystem.Items
                                      f.cboSystem.SelectedItem = system
                                      If Not f.txtKontonr.Enabled Then udenKontonr.Add(system.Websystem)
                                  Next
                                  f.Close()
                              End Sub))
        Assert.Equal({"Information: Indtast kontonr", "Information: Kontonr. skal være numerisk", "Information: Indtast brugernavn",
                      "Information: Indtast adgangskode", "Information: Indtast brugernavn", "Information: Vælg websystemet, som du vil logge på"}, Beskeder)
        ' Nine systems, including two test systems, log in without an account number.
        Assert.Equal({"BSKKKBH", "BSKKAARH", "BSKKODEN", "BSKKAALB", "BSKKRAND", "BSKKESBJ", "BF", "TESTBSKK", "TESTBF"}, udenKontonr)
    End Sub

    <Fact>
    Sub Afvist_login_viser_serverens_tekst()
        Dim addIn As ThisAddIn = NyAddIn()
        ' A wrong password makes the server reject the login, and its text is shown after "Fejl
        ' ved login: ".
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(adgangskode:="forkert"), Svar(), Paa(Of FrmLogin)(Sub(f) f.Close()))
        Assert.Equal({"Fejl ved login: Forkert kontonr., brugernavn eller adgangskode"}, Beskeder)
        ' A rejected login leaves no session key behind.
        Assert.Null(ClsKonstanter.sessionSessionsnoegle)
    End Sub

    <Fact>
    Sub Adgangskoden_bliver_i_5_minutter_efter_login()
        Dim addIn As ThisAddIn = NyAddIn()
        Dim foer As String = Nothing, efter As String = Nothing, infoEfter As Boolean
        ' This text is put into the field before the first run to show that opening the dialog
        ' without a prior login clears it.
        addIn.frmLoginDialog.txtAdgangskode.Text = "gammel"
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f) foer = f.txtAdgangskode.Text), LogPaa(), Luk())
        ' The second run comes right after a login, so the password used there should still be in
        ' the field.
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f)
                                                                   efter = f.txtAdgangskode.Text
                                                                   ' The info label is visible only when a kept
                                                                   ' password is shown.
                                                                   infoEfter = f.lblAdgangskodeInfo.Visible
                                                                   f.Close()
                                                               End Sub))
        Assert.Equal("", foer)
        Assert.Equal("Hemmelig1", efter)
        Assert.True(infoEfter)
    End Sub

    <Fact>
    Sub Testsystemer_fra_registreringsdatabasen()
        Dim addIn As ThisAddIn = NyAddIn(testsystemer:=True)
        Dim systemer As List(Of ClsWebsystem) = Nothing
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f)
                                                                   systemer = f.cboSystem.Items.Cast(Of ClsWebsystem).ToList()
                                                                   f.Close()
                                                               End Sub))
        Assert.Equal(20, systemer.Count)
        ' Entry 13 has no web system and separates the 13 regular systems from the six test
        ' systems that follow: 13 + 1 + 6 = 20.
        Assert.Null(systemer(13).Websystem)
        Assert.Equal({"TESTBSK", "TESTBSP", "TESTBM", "TESTBP", "TESTBSKK", "TESTBF"}, systemer.Skip(14).Select(Function(s) s.Websystem))
    End Sub

    <Fact>
    Sub Versionslabel_aabner_opdateringssiden_og_lukker()
        ' Mono kører en webadresse som en relativ sti: en stand-in for browseren ligger der
        Dim browser As String = "http:/updates.webdata.example/opdateringer/bs/drift/webdata/webdata.htm"
        ' The script's path is created as directories, so that the page address resolves to it
        ' when it is started.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(browser))
        ' When run, the script only creates a marker file, which shows that the update page was
        ' opened.
        IO.File.WriteAllText(browser, "#!/bin/sh" & vbLf & "touch opdateringsside.aabnet" & vbLf)
        Process.Start("chmod", "+x " & browser).WaitForExit()
        ' Deleting any leftover marker keeps a file from an earlier run from making the test pass.
        IO.File.Delete("opdateringsside.aabnet")
        Dim addIn As ThisAddIn = NyAddIn()
        ' One login first, so the next run opens the dialog in its state after a login.
        Koer(AddressOf addIn.HentDataudtraek, LogPaa(), Luk())
        ' Knappen igen efter et login: lukkes dialogen med versionslabelen, vises ingen oversigt
        Dim oversigtVist As Boolean
        Dim vagt As New Timer With {.Interval = 100}
        ' The timer polls every 100 ms, and Or keeps a single sighting of an overview form true.
        AddHandler vagt.Tick, Sub() oversigtVist = oversigtVist Or Application.OpenForms.OfType(Of FrmDataudtraekOversigt).Any()
        vagt.Start()
        Koer(AddressOf addIn.HentDataudtraek, Paa(Of FrmLogin)(Sub(f) Udloes(f.lblVersion, "OnClick", EventArgs.Empty)))
        vagt.Stop()
        ' Waits so the started script has time to create the marker before it is checked.
        Threading.Thread.Sleep(500)
        Assert.True(IO.File.Exists("opdateringsside.aabnet"))
        Assert.False(addIn.frmLoginDialog.Visible)
        Assert.False(oversigtVist)
    End Sub

End Class
