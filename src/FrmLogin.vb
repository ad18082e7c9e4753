' Login dialog for an Excel add-in. Init fills the system combo box and preselects the system
' remembered in a small text file. The Login button, or Enter in any input, runs Login. Login
' checks the fields in a fixed order, writes the chosen system code back to that file and hands
' over to WSLogin. WSLogin sends the credentials to the chosen system's server. On success it
' stores the session key and server URL in ClsKonstanter and ends the dialog with OK. The combo
' box has no items until Init has run.
Imports System.Text
Imports Microsoft.Office.Interop

Public Class FrmLogin
    Private cWebservice As New ClsWebservice
    ''' <summary>
    ''' Backs the combo box. Each entry pairs a code (WEBSYSTEM, the value member), a display name
    ''' (NAVN) and the base URL that WSLogin calls.
    ''' </summary>
    Private lstWebsystemer As New List(Of ClsWebsystem)
    Private ReadOnly httpServerURLDrift As String = My.Settings.httpServerURLDrift
    Private ReadOnly httpServerURLTest As String = My.Settings.httpServerURLTest
    ''' <summary>
    ''' A bare file name, so it is resolved against the process's current directory. Its first line
    ''' holds "[WEBSYSTEM]" followed by a system code, e.g. "[WEBSYSTEM]BSP".
    ''' </summary>
    Const brugerKonfigurationFilnavn As String = "NormezoWebDataBrugerKonfig.txt"
    ''' <summary>
    ''' Starts as Date's default value, the year 1. The first Shown event therefore always counts as
    ''' more than five minutes since the last login.
    ''' </summary>
    Dim datoSidsteLogin As Date = Nothing

    ' Form events:
    Public Sub Init()
        Dim sr As IO.StreamReader = Nothing
        Dim strSidsteWebsystem As String = Nothing
        ' Any failure here, including in the saved-file step, shows one critical message. The rest
        ' of the steps are skipped, but the form stays usable.
        Try
            ' Visning
            Me.lblVersion.Text = "Version " + My.Application.Info.Version.ToString
            ' Data
            lstWebsystemer.Add(New ClsWebsystem("BSK", "Regnskab / Kirkegård", httpServerURLDrift + "/bsk_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSP", "PlantSoft", httpServerURLDrift + "/bsp_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BM", "Opus2i", httpServerURLDrift + "/bm_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BP", "Provstisystem", httpServerURLDrift + "/bp_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKKBH", "Kirkegård Kommunal: København", httpServerURLDrift + "/bskkkbh_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKAARH", "Kirkegård Kommunal: Århus", httpServerURLDrift + "/bskkaarh_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKODEN", "Kirkegård Kommunal: Odense", httpServerURLDrift + "/bskkoden_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKAALB", "Kirkegård Kommunal: Aalborg", httpServerURLDrift + "/bskkaalb_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKRAND", "Kirkegård Kommunal: Randers", httpServerURLDrift + "/bskkrand_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BSKKESBJ", "Kirkegård Kommunal: Esbjerg", httpServerURLDrift + "/bskkesbj_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("BF", "Fælleskrematoriet Ringsted", httpServerURLDrift + "/bf_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("FAKK", "FAKK", httpServerURLDrift + "/fakk_xmldata"))
            lstWebsystemer.Add(New ClsWebsystem("DKTF", "DKTF", httpServerURLDrift + "/dktf_xmldata"))
            ' The test entries are offered only when this registry value exists under the current
            ' user's Excel add-in key. What the value contains is never read.
            Dim objAktiverTest As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\Excel\Addins", "DravoVo_TEST", Nothing)
            If Not IsNothing(objAktiverTest) Then
                ' This spacer has no code and no URL, so picking it makes Login ask the user to
                ' choose a system.
                lstWebsystemer.Add(New ClsWebsystem(Nothing, "--------------------------------------------------", Nothing)) ' Spacer
                ' Testmiljøet
                lstWebsystemer.Add(New ClsWebsystem("TESTBSK", "TEST Regnskab / Kirkegård", httpServerURLTest + "/bsk_xmldata"))
                lstWebsystemer.Add(New ClsWebsystem("TESTBSP", "TEST PlantSoft", httpServerURLTest + "/bsp_xmldata"))
                lstWebsystemer.Add(New ClsWebsystem("TESTBM", "TEST Opus2i", httpServerURLTest + "/bm_xmldata"))
                lstWebsystemer.Add(New ClsWebsystem("TESTBP", "TEST Provstisystem", httpServerURLTest + "/bp_xmldata"))
                lstWebsystemer.Add(New ClsWebsystem("TESTBSKK", "TEST Kommunal Kirkegård", httpServerURLTest + "/bskk_xmldata"))
                lstWebsystemer.Add(New ClsWebsystem("TESTBF", "TEST Fælleskrematoriet Ringsted", httpServerURLTest + "/bf_xmldata"))
            End If
            ' Binding the data source raises SelectedValueChanged. That sets the account-number
            ' field's Enabled state for the first entry before any saved choice is applied.
            Me.cboSystem.DataSource = lstWebsystemer
            Me.cboSystem.DisplayMember = "NAVN"
            Me.cboSystem.ValueMember = "WEBSYSTEM"
            ' Data til bruger
            If System.IO.File.Exists(brugerKonfigurationFilnavn) Then
                sr = New IO.StreamReader(brugerKonfigurationFilnavn)
                ' Only the first line is read, and the prefix is stripped to leave the code that
                ' Login wrote.
                strSidsteWebsystem = sr.ReadLine.Replace("[WEBSYSTEM]", "")
                sr.Close()
                sr = Nothing
                If strSidsteWebsystem <> "" Then
                    ' The ComboBox's normal SelectedValue matching does the lookup against the
                    ' WEBSYSTEM codes. Assigning the value also raises SelectedValueChanged, which
                    ' updates the account-number field.
                    Me.cboSystem.SelectedValue = strSidsteWebsystem
                End If
            End If
        Catch ex As Exception
            If Not IsNothing(sr) Then sr.Close()
            MsgBox("Der opstod en fejl ved initialisering: " + ex.Message, MsgBoxStyle.Critical, "Fejl")
        End Try
    End Sub

    Private Sub FrmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub FrmLogin_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' For example, a login at 10:00 and the dialog shown again at 10:07 gives 7 minutes. The
        ' password is then cleared and the info label hidden. Within five minutes the password
        ' from the last login is kept and the label says so.
        If DateDiff(DateInterval.Minute, datoSidsteLogin, Date.Now, FirstDayOfWeek.Monday) > 5 Then
            Me.lblAdgangskodeInfo.Visible = False
            Me.txtAdgangskode.Text = "" ' Brug brugeren for lang tid - slet adgangskode
        Else
            Me.lblAdgangskodeInfo.Visible = True
        End If
        ' Focus goes to the first field that still needs input. A disabled account-number field is
        ' passed over.
        If Me.txtKontonr.Enabled And Me.txtKontonr.Text = "" Then
            Me.txtKontonr.Focus()
        ElseIf Me.txtBrugernavn.Text = "" Then
            Me.txtBrugernavn.Focus()
        Else
            Me.txtAdgangskode.Focus()
        End If
    End Sub

    Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click
        Login()
    End Sub

    ' Brugerdefinerede procedurer:
    Public Sub Login()
        Dim objSystem As ClsWebsystem = Nothing
        Dim sw As System.IO.StreamWriter = Nothing
        Dim intKontonr As Integer = Nothing ' Kontonr skal være numerisk for at håndtere SQL injection
        Try
            ' SelectedItem is cast to ClsWebsystem here. A parse or cast failure leaves intKontonr
            ' at 0, and the checks below turn that into a message.
            objSystem = Me.cboSystem.SelectedItem
            If Me.txtKontonr.Enabled Then
                intKontonr = CInt(Me.txtKontonr.Text)
            End If
        Catch ex As Exception  ' Intet objekt blev valgt. Fejlen fanges i næste tjek.
        End Try

        Try
            If IsNothing(Me.cboSystem.SelectedValue) Then
                MsgBox("Vælg websystemet, som du vil logge på", MsgBoxStyle.Information, "Information")
            ElseIf Me.txtKontonr.Enabled And Me.txtKontonr.Text = "" Then
                MsgBox("Indtast kontonr", MsgBoxStyle.Information, "Information")
            ElseIf Me.txtKontonr.Enabled And intKontonr = 0 Then
                MsgBox("Kontonr. skal være numerisk", MsgBoxStyle.Information, "Information")
            ElseIf Me.txtBrugernavn.Text = "" Then
                MsgBox("Indtast brugernavn", MsgBoxStyle.Information, "Information")
            ElseIf Me.txtAdgangskode.Text = "" Then
                MsgBox("Indtast adgangskode", MsgBoxStyle.Information, "Information")
            ElseIf IsNothing(objSystem.Websystem) Then
                MsgBox("Vælg websystemet, som du vil logge på", MsgBoxStyle.Information, "Information")
            Else
                ' Data til bruger
                ' A system that can't be remembered is reported, and the login still goes on.
                Try
                    ' The file is overwritten, not appended to, so Init always sees only the most
                    ' recent choice. The Using block disposes the writer even if the write fails.
                    sw = New IO.StreamWriter(brugerKonfigurationFilnavn, False, System.Text.Encoding.Default)
                    Using sw
                        sw.WriteLine("[WEBSYSTEM]" & Me.cboSystem.SelectedValue)
                        sw.Flush()
                        sw.Close()
                    End Using
                Catch ex As Exception
                    MsgBox("Websystemet kunne ikke huskes til næste gang: " + ex.Message, MsgBoxStyle.Information, "Information")
                End Try
                ' Udfør webservice query
                Me.WSLogin(objSystem, Me.txtKontonr.Text, Me.txtBrugernavn.Text, Me.txtAdgangskode.Text)
            End If
        Catch ex As Exception
            ' Any exception from validation or the login call ends here with no message to the
            ' user.
            sw = Nothing
        End Try
    End Sub

    Public Sub WSLogin(ByVal InWebsystem As ClsWebsystem, ByVal InKontonr As String, ByVal InBrugernavn As String, ByVal InAdgangskode As String)
        Dim xResponse As XDocument = Nothing
        Dim strHTTPStatusCode As String = Nothing
        Dim strHTTPStatusDescription As String = Nothing
        Try
            ' The session key is cleared first, so a failed or aborted login never leaves the
            ' previous session's key in place.
            ClsKonstanter.sessionSessionsnoegle = Nothing
            ' Every path below, success, failure or exception, puts the Excel cursor back to
            ' default.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlWait
            ClsKonstanter.sessionServerURL = InWebsystem.HTTPServerURL
            ' Each call sends a new GUID and the client's version and computer name. The user name
            ' and password go through ClsBsUrlEncode before they are added to the query string,
            ' but the account number is added as it stands. Send's Boolean result chooses the
            ' branch. The response document and the status text are read from the variables passed
            ' in.
            If Me.cWebservice.Send(ClsKonstanter.sessionServerURL + "/Bs_wsxmldatagen_pck.Login?InKlientHTTP=" + System.Guid.NewGuid.ToString + "&InKontonr=" + InKontonr + "&InBrugernavn=" + ClsBsUrlEncode.Encode(InBrugernavn) + "&InAdgangskode=" + ClsBsUrlEncode.Encode(InAdgangskode) + "&InKlientVersion=" + My.Application.Info.Version.ToString + "&InKlientComputernavn=" + My.Computer.Name, xResponse, strHTTPStatusCode, strHTTPStatusDescription) Then
                ' The session key is the value at DATA/SESSION/NOEGLE in the returned XML. If that
                ' path is missing, the exception handler reports the error instead.
                ClsKonstanter.sessionSessionsnoegle = xResponse.Element("DATA").Element("SESSION").Element("NOEGLE").Value
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                ' This time is checked by FrmLogin_Shown the next time the dialog is shown.
                datoSidsteLogin = Date.Now

                ' When the form is shown modally, setting DialogResult closes it and returns OK to
                ' the code that opened it.
                Me.DialogResult = DialogResult.OK ' Det lykkedes at logge på. Informer AddIn-koden.
            Else
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                ' On failure, only the status description that came back from the send is shown to
                ' the user.
                MsgBox(strHTTPStatusDescription, MsgBoxStyle.Information, "Fejl ved login")
            End If
        Catch ex As Exception
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            MsgBox("Der opstod en fejl ved login: " + ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cboSystem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSystem.KeyDown
        ' The four KeyDown handlers give Enter in any input the same effect as clicking the login
        ' button.
        If e.KeyCode = Keys.Enter Then
            Login()
        End If
    End Sub

    Private Sub txtKontonr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKontonr.KeyDown
        If e.KeyCode = Keys.Enter Then
            Login()
        End If
    End Sub

    Private Sub txtBrugernavn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBrugernavn.KeyDown
        If e.KeyCode = Keys.Enter Then
            Login()
        End If
    End Sub

    Private Sub txtAdgangskode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAdgangskode.KeyDown
        If e.KeyCode = Keys.Enter Then
            Login()
        End If
    End Sub

    Private Sub cboSystem_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSystem.SelectedValueChanged
        ' SelectedValue is empty while the list is still being bound and when the spacer is
        ' selected. In those cases the field's Enabled state stays as it was.
        If Not IsNothing(Me.cboSystem.SelectedValue) Then
            ' The systems in this chain log in without an account number. The field is disabled
            ' for them, so Login skips both the parse and the account-number checks.
            If Me.cboSystem.SelectedValue.ToString = "BSKKODEN" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BSKKKBH" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BSKKAARH" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BSKKAALB" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BSKKRAND" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BSKKESBJ" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "BF" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "TESTBSKK" Then
                Me.txtKontonr.Enabled = False
            ElseIf Me.cboSystem.SelectedValue.ToString = "TESTBF" Then
                Me.txtKontonr.Enabled = False
            Else
                Me.txtKontonr.Enabled = True
            End If
        End If
    End Sub

    Private Sub lblVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVersion.Click
        ' Opens the update page in the default browser and then closes the login dialog.
        Process.Start("http://updates.webdata.example/opdateringer/bs/drift/webdata/webdata.htm")
        Me.Close()
    End Sub
End Class
