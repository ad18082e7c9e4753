' Fills a tree with the data extracts a web service returns, grouped under parent nodes by
' application code. Selecting an extract triggers a second call that builds one input control per
' parameter in grpDataudtraekParametre and records it in lstParameterUI. The fetch button then
' turns those controls into query-string segments and hands the final URL to FrmDownloadXMLData.
' Init must run first to fill the tree. The fetch button is disabled on each selection and
' re-enabled only when parameter loading finishes or the extract needs no parameters.
Imports System.Xml
Imports System.Xml.Serialization


Public Class FrmDataudtraekOversigt

    ''' <summary>
    ''' One shared client serves both the overview call and the parameter call; its xmlDataBuffer is
    ''' what gets shown in FrmVisXML after a parameter-loading failure.
    ''' </summary>
    Private cWebservice As New ClsWebservice
    ''' <summary>
    ''' Holds only the input controls, not their labels, in the order the server listed the
    ''' parameters; DanParametreURL reads it in that order and NulstilParametreForm empties it.
    ''' </summary>
    Private lstParameterUI As New List(Of Control)

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Initialisering af formen
    Public Sub Init()

        ' Indstil Excel-options
        Call IndstilExcelIndstillinger()

        ' Hent webservice-data
        WSDataudtraekOversigt()

    End Sub

    ' Parameter: InDato = DD-MM-YYYY
    ' Returnerer: Dato
    ' Formål: Cast fra streng til dato
    Private Function CastTilDato(ByVal InDato As String) As Nullable(Of Date)

        ' Nothing and "" both yield a null date; any other text must match dd-MM-yyyy exactly or
        ' ParseExact throws, and callers rely on catching that exception to detect bad input.
        If IsNothing(InDato) Then
            Return Nothing
        Else
            If InDato = "" Then
                Return Nothing
            Else
                Return Date.ParseExact(InDato, "dd-MM-yyyy", Nothing)
            End If
        End If

    End Function

    ''' <summary>
    ''' Group parent nodes, created lazily by TilfoejNode on the first extract of each group.
    ''' Several codes share nodeBSK or nodeBM, so whichever of those codes arrives first names the
    ''' node: if a BSC extract comes before any BSK one, the shared node reads "Krematorie" and
    ''' later BSK and BSKK extracts land under it too.
    ''' </summary>
    Private nodeBSF As TreeNode
    Private nodeBSK As TreeNode
    Private nodeBSP As TreeNode
    Private nodeBP As TreeNode
    Private nodeBM As TreeNode
    Private nodeDIV As TreeNode

    ''' <summary>
    ''' InNode is ByRef so the form field itself receives the new parent node; passed ByVal, the
    ''' field would stay Nothing and every extract would create its own top-level node.
    ''' </summary>
    Private Sub TilfoejNode(ByRef InNode As TreeNode, ByVal InNodeNavn As String, ByVal InClsDataudtraek As ClsDataudtraek)
        Dim nodeDataudtraek As TreeNode = Nothing

        ' Opret parent-node hvis det er nødvendigt
        If IsNothing(InNode) Then
            ' InNodeNavn matters only here, when the group's first extract creates the parent.
            InNode = New TreeNode
            InNode.Text = InNodeNavn
            treeDataudtraek.Nodes.Add(InNode)
        End If

        nodeDataudtraek = New TreeNode
        nodeDataudtraek.Text = InClsDataudtraek.Navn
        ' The Tag carries the whole extract object, which AfterSelect and the fetch button read
        ' back; parent nodes have no Tag, which is how those handlers tell them apart.
        nodeDataudtraek.Tag = InClsDataudtraek
        InNode.Nodes.Add(nodeDataudtraek)

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Henter og indlæser liste over dataudtræk
    Private Sub WSDataudtraekOversigt()

        Try
            Dim xDokument As XDocument = Nothing
            Dim fejlkode, fejltekst As String
            fejlkode = Nothing : fejltekst = Nothing

            ' Each request gets a fresh GUID as InKlientHTTP plus the session key. Send returns
            ' True on success and fills xDokument through its ByRef argument; on failure it fills
            ' fejltekst instead.
            If cWebservice.Send(ClsKonstanter.sessionServerURL & "/Bs_wsxmldatagen_pck.DataudtraekOversigt?" & _
                                "InKlientHTTP=" & System.Guid.NewGuid.ToString & "&" & _
                                "InSessionsnoegle=" & ClsKonstanter.sessionSessionsnoegle, xDokument, fejlkode, fejltekst) Then

                Dim dataudtraek As XElement = Nothing
                Dim objDataudtraek As ClsDataudtraek = Nothing

                ' Expects a DATA root with DATAUDTRAEK children. A missing child element makes
                ' .Value throw, which ends the loop in the Catch; extracts already added stay in
                ' the tree.
                For Each dataudtraek In xDokument.Element("DATA").Elements("DATAUDTRAEK")

                    objDataudtraek = New ClsDataudtraek
                    objDataudtraek.ID = dataudtraek.Element("ID").Value
                    objDataudtraek.Applikationkode = dataudtraek.Element("APPLIKATIONKODE").Value
                    objDataudtraek.Navn = dataudtraek.Element("NAVN").Value
                    objDataudtraek.Beskrivelse = dataudtraek.Element("BESKRIVELSE").Value
                    objDataudtraek.Webservice = dataudtraek.Element("WEBSERVICE").Value
                    objDataudtraek.WebserviceParametre = dataudtraek.Element("WEBSERVICE_PARAMETRE").Value

                    ' Codes are compared case-sensitively, and any code not listed here falls
                    ' through to the "Øvrige" group.
                    If objDataudtraek.Applikationkode = "BSF" Then
                        Call TilfoejNode(nodeBSF, "Regnskab", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSK" Then
                        Call TilfoejNode(nodeBSK, "Kirkegård", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSC" Then
                        Call TilfoejNode(nodeBSK, "Krematorie", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSKK" Then
                        Call TilfoejNode(nodeBSK, "kommunal Kirkegård", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSP" Then
                        Call TilfoejNode(nodeBSP, "PlantSoft", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BP" Then
                        Call TilfoejNode(nodeBP, "Provstisystem", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BM" Then
                        Call TilfoejNode(nodeBM, "Opus2i", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSR" Then
                        Call TilfoejNode(nodeBM, "Ressource", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BSPR" Then
                        Call TilfoejNode(nodeBM, "PlanTid", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "BF" Then
                        Call TilfoejNode(nodeBM, "Fælleskrematoriet", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "FAKK" Then
                        Call TilfoejNode(nodeBM, "FAKK", objDataudtraek)

                    ElseIf objDataudtraek.Applikationkode = "DKTF" Then
                        Call TilfoejNode(nodeBM, "DKTF", objDataudtraek)

                    Else
                        Call TilfoejNode(nodeDIV, "Øvrige", objDataudtraek)

                    End If

                Next

            Else
                ' On a failed call the tree stays empty, but ExpandAll below still runs.
                MsgBox(fejltekst, MsgBoxStyle.Information, "Fejl ved hentning af oversigt")
            End If

            ' Udvid treenode
            treeDataudtraek.ExpandAll()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' Parameter: InCheckboks = NOTE: ByRef for CompactFramework
    ' Returnerer: J/N
    ' Formål: Henter værdi fra checkboks-kontrol
    Private Function CheckboksVaerdiJN(ByRef InCheckboks As CheckBox) As String

        ' The J/N pair matches the server's encoding, where a standard value of "J" marks a
        ' checkbox as checked.
        If InCheckboks.Checked Then
            Return "J"
        Else
            Return "N"
        End If

    End Function

    ' Parameter: N/A
    ' Returnerer: Streng til angivelse af parametre
    ' Formål: Danner URL med parametre
    Private Function DanParametreURL() As String

        ' Starts as Nothing, which & treats as empty, so with no parameter controls the result is
        ' Nothing and adds nothing to the URL. Each segment starts with "&" so the result can be
        ' appended straight after the session key. For example, a NumericUpDown tagged P1 holding
        ' 5 and a checked checkbox tagged P2 give "&P1=5&P2=J".
        Dim parameterURL As String = Nothing

        For Each controlUI As Control In lstParameterUI

            ' NumericUpDown
            If controlUI.GetType.ToString = "System.Windows.Forms.NumericUpDown" Then
                parameterURL &= "&" & DirectCast(controlUI, NumericUpDown).Tag.ToString & "=" & DirectCast(controlUI, NumericUpDown).Value

                ' DateTimePicker
            ElseIf controlUI.GetType.ToString = "System.Windows.Forms.DateTimePicker" Then
                ' ToShortDateString follows the machine's regional short-date format, so the text
                ' sent depends on local settings.
                parameterURL &= "&" & DirectCast(controlUI, DateTimePicker).Tag.ToString & "=" & DirectCast(controlUI, DateTimePicker).Value.ToShortDateString

                ' CheckBox
            ElseIf controlUI.GetType.ToString = "System.Windows.Forms.CheckBox" Then
                parameterURL &= "&" & DirectCast(controlUI, CheckBox).Tag.ToString & "=" & CheckboksVaerdiJN(DirectCast(controlUI, CheckBox))

                ' ComboBox
            ElseIf controlUI.GetType.ToString = "System.Windows.Forms.ComboBox" Then
                ' SelectedValue is the element's ID, because WSDataudtraekParametre set
                ' ValueMember to "ID".
                parameterURL += "&" & DirectCast(controlUI, ComboBox).Tag.ToString & "=" & DirectCast(controlUI, ComboBox).SelectedValue

            End If

        Next

        Return parameterURL

    End Function

    Private Sub cmdLuk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLuk.Click
        ' Setting DialogResult closes the form when it is shown modally.
        DialogResult = DialogResult.OK

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Knap til at hente udtræk
    Private Sub cmdHentUdtraek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHentUdtraek.Click

        Dim datasetURL As String = Nothing
        Dim downloadXMLData As FrmDownloadXMLData = Nothing

        ' Hent det valgte dataudtræk
        Dim objDataudtraek As ClsDataudtraek = treeDataudtraek.SelectedNode.Tag

        ' Afstem dato-udskiftning
        If Not String.IsNullOrEmpty(txtExcelUdskiftDatoerFoerSkaeringsdato.Text) Then

            ' An unparsable replacement date throws inside CastTilDato and is reported as invalid.
            ' The cut-off constant goes through the same parser, so it must also be in dd-MM-yyyy
            ' form. A date earlier than the cut-off is rejected.
            Try
                ' NOTE: VB 2008 understøtter ikke <= >= brugt med Nullable(Of Date) - derfor Date.Compare
                If CastTilDato(txtExcelUdskiftDatoerFoerSkaeringsdato.Text) < CastTilDato(ClsKonstanter.excelSkaeringsdato) Then
                    MsgBox("Dato til udskiftning af datoer må ikke være før " & ClsKonstanter.excelSkaeringsdato)
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("Dato til udskiftning af datoer før " & ClsKonstanter.excelSkaeringsdato & " er ikke valid")
                Exit Sub
            End Try

        End If

        ' A parent group node has no Tag, so selecting one leads to the "choose an extract"
        ' message.
        If Not IsNothing(objDataudtraek) Then

            ' Nulstil Excel
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Every exit path below clears this status text again.
            Globals.ThisAddIn.Application.StatusBar = "Henter data fra server - vent venligst..."

            downloadXMLData = New FrmDownloadXMLData
            ' Uses the extract's own web-service path, then the parameter segments from the
            ' current controls, so the controls must still match the selected extract.
            datasetURL = ClsKonstanter.sessionServerURL & "/" & objDataudtraek.Webservice & "?" & _
                         "InKlientHTTP=" & System.Guid.NewGuid.ToString & "&" & _
                         "InSessionsnoegle=" & ClsKonstanter.sessionSessionsnoegle & DanParametreURL()

            ' Importer data i nyt ark
            If rdbExcelImporterDataINytArk.Checked Then

                ' Vis form til download
                If txtNytArkNavn.Text <> "" Then
                    ' The new sheet name and the replacement-date text go to the download form;
                    ' the active-sheet branch passes Nothing as the sheet name.
                    downloadXMLData.Init(datasetURL, txtNytArkNavn.Text, txtExcelUdskiftDatoerFoerSkaeringsdato.Text)
                Else
                    MsgBox("Du skal angive et navn for det nye ark", MsgBoxStyle.Information, "Information")
                    Globals.ThisAddIn.Application.StatusBar = ""
                    Exit Sub
                End If

                ' Importer data i aktiv ark
            Else

                ' Vis advarsel for at slette data?
                If MsgBox("Eksisterende data i det aktive ark vil blive overskrevet" & vbCrLf & vbCrLf & _
                          "Vil du fortsætte?", MsgBoxStyle.YesNo, "Bekræft overskrivning") = MsgBoxResult.Yes Then

                    ' Vis form til download
                    downloadXMLData.Init(datasetURL, Nothing, txtExcelUdskiftDatoerFoerSkaeringsdato.Text)
                Else
                    ' Declining the overwrite prompt leaves downloadXMLData created but never
                    ' shown or disposed.
                    Globals.ThisAddIn.Application.StatusBar = ""
                    Exit Sub
                End If
            End If

            ' Åbn form til download
            downloadXMLData.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
            ' explicitly here.
            downloadXMLData.Dispose()

            ' Opdater status-bar
            Globals.ThisAddIn.Application.StatusBar = ""


        Else
            MsgBox("Du skal vælge et dataudtræk i listen", MsgBoxStyle.Information, "Information")

        End If

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Indstiller options for Excel
    Private Sub IndstilExcelIndstillinger()

        ' Indstil Excel-options
        txtNytArkNavn.Enabled = rdbExcelImporterDataINytArk.Checked

        ' Runs on every radio-button change as well as in Init, so a replacement date the user
        ' typed is reset to the cut-off each time the import target is switched.
        lblExcelUdskiftDatoerFoerSkaeringsdato.Text = "Datoer før " & ClsKonstanter.excelSkaeringsdato & " udskiftes med"
        txtExcelUdskiftDatoerFoerSkaeringsdato.Text = ClsKonstanter.excelSkaeringsdato

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Skift options ved køb eller fravalg af radiobutton
    Private Sub rdbExcelImporterDataINytArk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbExcelImporterDataINytArk.CheckedChanged
        ' Switching between the two radio buttons raises CheckedChanged on both, so this routine
        ' runs twice per switch with the same result.
        Call IndstilExcelIndstillinger()

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Skift options ved køb eller fravalg af radiobutton
    Private Sub rdbExcelImporterDataIAktivArk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbExcelImporterDataIAktivArk.CheckedChanged
        Call IndstilExcelIndstillinger()

    End Sub

    ' Parameter: WebserviceParametreURL
    ' Returnerer: N/A
    ' Formål: Hent og opsætter parametre til dataudtræk
    Private Sub WSDataudtraekParametre(ByVal WebserviceParametreURL As String)

        ' Clears old controls first. An empty parameter URL means the extract takes no parameters,
        ' so the fetch button is enabled at once without calling the server.
        Try

            ' Nulstil
            Call NulstilParametreForm()

            ' Hent data
            If WebserviceParametreURL <> "" Then

                Dim xDokument As XDocument = Nothing
                Dim fejlkode, fejltekst As String
                fejlkode = Nothing : fejltekst = Nothing

                ' The parameter service path comes from the selected extract's
                ' WebserviceParametre; the GUID and session key are added as in the overview call.
                If cWebservice.Send(ClsKonstanter.sessionServerURL & "/" & WebserviceParametreURL & "?" & _
                                    "InKlientHTTP=" & System.Guid.NewGuid.ToString & "&" & _
                                    "InSessionsnoegle=" & ClsKonstanter.sessionSessionsnoegle, xDokument, fejlkode, fejltekst) Then

                    Dim parameter, lovElement As XElement
                    Dim nudParameter As NumericUpDown = Nothing
                    Dim dtpParameter As DateTimePicker = Nothing
                    Dim chkParameter As CheckBox = Nothing
                    Dim comboboks As ComboBox = Nothing
                    Dim lblParameter As Label = Nothing
                    ' Each parameter takes a 25-pixel row starting at y=25, with the input at
                    ' x=100 and its label at x=7, two pixels lower. The third parameter, for
                    ' example, sits at y=75.
                    Dim y As Integer = 25
                    Dim lstComboBoksElement As List(Of ClsComboboksElement)

                    For Each parameter In xDokument.Element("DATA").Elements("PARAMETER")

                        ' NumericUpDown
                        If parameter.Element("PARAMETER_UI").Value = "Windows.Forms.NumericUpDown" Then
                            nudParameter = New NumericUpDown
                            nudParameter.Tag = parameter.Element("PARAMETER_NAVN").Value
                            ' The string values are converted implicitly to Decimal. Bounds are
                            ' set before Value, and a default outside the range throws, which ends
                            ' loading in the Catch.
                            nudParameter.Minimum = parameter.Element("PARAMETER_MINIMUM_VAERDI").Value
                            nudParameter.Maximum = parameter.Element("PARAMETER_MAXIMUM_VAERDI").Value
                            nudParameter.Value = parameter.Element("PARAMETER_STANDARD_VAERDI").Value
                            nudParameter.Width = 60

                            nudParameter.Location = New Point(100, y)
                            grpDataudtraekParametre.Controls.Add(nudParameter)
                            lstParameterUI.Add(nudParameter)

                            lblParameter = New Label
                            lblParameter.Text = parameter.Element("NAVN").Value
                            lblParameter.Location = New Point(7, y + 2)
                            grpDataudtraekParametre.Controls.Add(lblParameter)

                            ' DateTimePicker
                        ElseIf parameter.Element("PARAMETER_UI").Value = "Windows.Forms.DateTimePicker" Then
                            dtpParameter = New DateTimePicker
                            dtpParameter.Tag = parameter.Element("PARAMETER_NAVN").Value

                            ' An empty minimum or maximum falls back to fixed wide bounds passed
                            ' through CastTilDato, so only the server's non-empty values must be
                            ' in dd-MM-yyyy form.
                            If parameter.Element("PARAMETER_MINIMUM_VAERDI").Value <> "" Then
                                dtpParameter.MinDate = CastTilDato(parameter.Element("PARAMETER_MINIMUM_VAERDI").Value)
                            Else
                                dtpParameter.MinDate = CastTilDato("01-01-1753")
                            End If

                            If parameter.Element("PARAMETER_MAXIMUM_VAERDI").Value <> "" Then
                                dtpParameter.MaxDate = CastTilDato(parameter.Element("PARAMETER_MAXIMUM_VAERDI").Value)
                            Else
                                dtpParameter.MaxDate = CastTilDato("31-12-9998")
                            End If

                            ' Unlike the bounds, the default value is converted implicitly with
                            ' the current culture rather than through CastTilDato, so its expected
                            ' format depends on regional settings.
                            dtpParameter.Value = parameter.Element("PARAMETER_STANDARD_VAERDI").Value
                            dtpParameter.Width = 175

                            dtpParameter.Location = New Point(100, y)
                            grpDataudtraekParametre.Controls.Add(dtpParameter)
                            lstParameterUI.Add(dtpParameter)

                            lblParameter = New Label
                            lblParameter.Text = parameter.Element("NAVN").Value
                            lblParameter.Location = New Point(7, y + 2)
                            grpDataudtraekParametre.Controls.Add(lblParameter)

                            ' Checkbox
                        ElseIf parameter.Element("PARAMETER_UI").Value = "Windows.Forms.CheckBox" Then
                            chkParameter = New CheckBox
                            chkParameter.Tag = parameter.Element("PARAMETER_NAVN").Value
                            ' Any standard value other than "J" leaves the checkbox unchecked.
                            chkParameter.Checked = (parameter.Element("PARAMETER_STANDARD_VAERDI").Value = "J")

                            chkParameter.Location = New Point(100, y)
                            grpDataudtraekParametre.Controls.Add(chkParameter)
                            lstParameterUI.Add(chkParameter)

                            lblParameter = New Label
                            lblParameter.Text = parameter.Element("NAVN").Value
                            lblParameter.Location = New Point(7, y + 2)
                            grpDataudtraekParametre.Controls.Add(lblParameter)

                            ' Combobox
                        ElseIf parameter.Element("PARAMETER_UI").Value = "Windows.Forms.ComboBox" Then
                            comboboks = New ComboBox
                            comboboks.Tag = parameter.Element("PARAMETER_NAVN").Value

                            ' Datakilde
                            lstComboBoksElement = New List(Of ClsComboboksElement)
                            ' Each LOV_ELEMENT becomes one choice. ClsComboboksElement must expose
                            ' properties named ID and TEKST for the member bindings below to
                            ' resolve.
                            For Each lovElement In parameter.Element("PARAMETER_LOV").Elements("LOV_ELEMENT")
                                lstComboBoksElement.Add(New ClsComboboksElement(lovElement.Element("ID").Value, lovElement.Element("TEKST").Value))
                            Next
                            ' DropDownList stops free text, so SelectedValue is always one of the
                            ' listed IDs, or Nothing if the list is empty.
                            comboboks.DataSource = lstComboBoksElement

                            comboboks.DisplayMember = "TEKST"
                            comboboks.ValueMember = "ID"
                            comboboks.DropDownStyle = ComboBoxStyle.DropDownList
                            comboboks.Width = 250

                            comboboks.Location = New Point(100, y)
                            grpDataudtraekParametre.Controls.Add(comboboks)
                            lstParameterUI.Add(comboboks)

                            lblParameter = New Label
                            lblParameter.Text = parameter.Element("NAVN").Value
                            lblParameter.Location = New Point(7, y + 2)
                            grpDataudtraekParametre.Controls.Add(lblParameter)

                            ' Ukendt parametertype
                        Else
                            ' Controls added before the unknown type stay in the group box, and
                            ' Exit Sub leaves the fetch button disabled, so this extract cannot be
                            ' fetched.
                            MsgBox("Denne version af GallaTec understøtter ikke parametertypen: " & _
                                   vbCrLf & vbCrLf & parameter.Element("PARAMETER_UI").Value & vbCrLf & vbCrLf & _
                                   "Du skal opdatere til nyeste version af GallaTec, hvis du skal vil anvende dataudtrækket", MsgBoxStyle.Information, "Klientversion")
                            Exit Sub

                        End If

                        ' The row advances only after a recognised parameter, because the unknown
                        ' case has already left the routine.
                        y += 25
                    Next

                    ' Aktivér hent-knap
                    cmdHentUdtraek.Enabled = True

                Else

                    ' Fejl ved hentning af parametre - vis XML
                    MsgBox("Der opstod en fejl ved hentning af parametre til dataudtræk: " & fejltekst, MsgBoxStyle.Critical, "Fejl")

                    ' Offers the client's raw response buffer so the failing server data can be
                    ' inspected.
                    If MsgBox("Vis XML-data fra serveren?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Dim visXML As New FrmVisXML

                        visXML.txtXML.Text = cWebservice.xmlDataBuffer
                        visXML.ShowDialog()
                    End If

                End If

            Else
                ' Aktivér hent-knap
                cmdHentUdtraek.Enabled = True

            End If

        Catch ex As Exception

            ' Fejl ved afkodning af parametre til dataudtræk
            MsgBox("Der opstod en fejl ved hentning af parametre til dataudtræk: " & ex.Message, MsgBoxStyle.Critical, "Fejl")

            ' Vis XML
            If MsgBox("Vis XML-data fra serveren?", MsgBoxStyle.YesNo, "Information") = MsgBoxResult.Yes Then

                ' Covers parse and conversion errors from any parameter, after some controls may
                ' already have been added.
                Dim visXML As New FrmVisXML
                visXML.txtXML.Text = cWebservice.xmlDataBuffer
                visXML.ShowDialog()
            End If

        End Try

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Der er valgt en treenode
    Private Sub treeDataudtraek_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeDataudtraek.AfterSelect

        ' Parent group nodes carry no Tag, so they only reset the parameter area.
        Dim objDataudtraek As Object = e.Node.Tag

        ' Intialisér ikke hent-knap før alle parametre er indlæst
        cmdHentUdtraek.Enabled = False

        ' The fetch button was disabled just above and is re-enabled only by
        ' WSDataudtraekParametre, once loading finishes.
        If Not IsNothing(objDataudtraek) Then

            ' Hent parametre fra webservice
            WSDataudtraekParametre(DirectCast(objDataudtraek, ClsDataudtraek).WebserviceParametre)

        Else
            ' Nulstil form
            Call NulstilParametreForm()

        End If

    End Sub

    ' Parameter: N/A
    ' Returnerer: N/A
    ' Formål: Nulstiller formen
    Private Sub NulstilParametreForm()

        ' Slet og refresh alle kontroller
        For Each kontrol As Control In grpDataudtraekParametre.Controls.Cast(Of Control).ToList()
            ' The loop runs over a ToList copy because disposing a control removes it from the
            ' live Controls collection, which would break enumeration. lstParameterUI is then
            ' cleared so DanParametreURL never reads disposed controls from an earlier extract.
            kontrol.Dispose()
        Next
        grpDataudtraekParametre.Controls.Clear()
        lstParameterUI.Clear()

    End Sub

End Class
