' Downloads an XML extract from a URL and writes it into an Excel worksheet, showing progress on
' the form as it goes. Init must run before the form is shown, because the Shown event passes the
' stored URL to DownloadData. DownloadData reads the whole response into the shared xmlData buffer
' and then calls ImporterData. ImporterData parses the buffer, builds a two-dimensional array with
' a header row, and writes it to the sheet in one assignment. Excel is made non-interactive during
' the download, and that state is restored only in ImporterData's Finally block or in
' DownloadData's error exits.
Imports Microsoft.Office.Interop.Excel

Public Class FrmDownloadXMLData

    ''' <summary>
    ''' Holds one column from the XML LAYOUT section: the header text, the data type that decides
    ''' the cast ("DATO", "DECIMAL" or anything else as text), and the Excel number format, which is
    ''' also the date parse mask for DATO columns.
    ''' </summary>
    Structure KolonneDefinition
        Dim navn As String
        Dim datatype As String
        Dim format As String
    End Structure

    Dim cWebservice As New ClsWebservice
    Dim xmlData As New System.Text.StringBuilder
    Dim url As String = Nothing
    Dim excelNytArknavn As String = Nothing
    ''' <summary>
    ''' A dd-MM-yyyy date string that replaces any imported date earlier than
    ''' ClsKonstanter.excelSkaeringsdato.
    ''' </summary>
    Dim excelUdskiftDatoerFoerSkaeringsdato As String = String.Empty
    ''' <summary>
    ''' Filled in LAYOUT order. Data values are matched to these definitions by position, not by
    ''' name.
    ''' </summary>
    Dim lstKolonneDefinitioner As New List(Of KolonneDefinition)

    ''' <summary>
    ''' A Nothing sheet name means the data goes into the active sheet, which is cleared first.
    ''' </summary>
    Public Sub Init(InURL As String, _
                    InExcelNytArknavn As String, _
                    InUdskiftDatoerFoerSkaeringsdato As String)

        url = InURL
        excelNytArknavn = InExcelNytArknavn
        excelUdskiftDatoerFoerSkaeringsdato = InUdskiftDatoerFoerSkaeringsdato

        Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlWait

    End Sub

    Private Sub FrmDownloadXMLData_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Height = 130
    End Sub

    Private Sub FrmDownloadXMLData_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        System.Windows.Forms.Application.DoEvents()
        ' DoEvents lets the form paint before the blocking request starts.
        DownloadData(url)
    End Sub

    Public Sub DownloadData(InURL As String)

        Dim httpReq As System.Net.HttpWebRequest
        Dim httpResp As System.Net.HttpWebResponse
        Dim iSize As Integer = 1

        ' Excel is locked here. Every exit path below sets Interactive back to True.
        Globals.ThisAddIn.Application.Interactive = False
        Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False

        Try

            httpReq = System.Net.WebRequest.Create(InURL)
            ' The timeout is in milliseconds, so 300000 allows five minutes.
            httpReq.Timeout = 300000
            httpResp = httpReq.GetResponse()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Gives Excel back and closes the form without an import.
            Globals.ThisAddIn.Application.Interactive = True
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            Me.Close()
            Exit Sub
        End Try

        lblDanUdtraekPaaServer.Text = "Udført"

        Me.Height = 240
        System.Windows.Forms.Application.DoEvents()

        pgbDownloadUdtraek.MarqueeAnimationSpeed = 25

        ' Read as UTF-8, like ClsWebservice. The reader joins the bytes of a character that is split
        ' between two reads.
        Dim srSvar As New IO.StreamReader(httpResp.GetResponseStream)

        Try
            Do

                Dim minReadBuffer(25000) As Char
                ' Reads up to 25000 characters per pass. Read returns 0 only at the end of the
                ' stream, which ends the loop. DoEvents keeps the marquee animating between
                ' chunks.
                iSize = srSvar.Read(minReadBuffer, 0, 25000)
                If iSize > 0 Then
                    xmlData.Append(minReadBuffer, 0, iSize)
                    pgbDownloadUdtraek.Text = xmlData.Length & " KB."
                    System.Windows.Forms.Application.DoEvents()
                End If

            Loop While iSize > 0
        Catch ex As Exception
            MsgBox(ex.Message)
            httpResp.Close()
            Globals.ThisAddIn.Application.Interactive = True
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            Me.Close()
            Exit Sub
        End Try

        pgbDownloadUdtraek.MarqueeAnimationSpeed = 0

        System.Windows.Forms.Application.DoEvents()

        httpResp.Close()

        lblDownloadUdtraek.Text = "Udført"

        pgbDownloadUdtraek.Visible = False

        ' The response is closed before import, and xmlData now holds the whole document.
        ImporterData()

    End Sub

    ''' <summary>
    ''' Empty or missing text gives Nothing, so the cell stays empty. Any other text goes through
    ''' CDec, which throws on non-numeric text. That exception reaches the catch in ImporterData.
    ''' </summary>
    Private Function CastTilDecimal(InDecimal As String) As Decimal?
        If IsNothing(InDecimal) Then
            Return Nothing
        ElseIf InDecimal = "" Then
            Return Nothing
        Else
            Return CDec(InDecimal)
        End If
    End Function

    Private Function CastTilDato(InDato As String,
                                 Optional InFormatmaske As String = "dd-MM-yyyy") As Date?

        If IsNothing(InDato) Then
            Return Nothing
        ElseIf InDato = "" Then
            Return Nothing
        Else
            ' A Nothing provider means the current culture is used. The text must match the mask
            ' exactly, or ParseExact throws.
            Return Date.ParseExact(InDato, InFormatmaske, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Runs once per download, after xmlData is complete. The Finally block restores all the Excel
    ''' settings changed here and closes the form, whether the import worked, the server reported an
    ''' error, or an exception was thrown.
    ''' </summary>
    Private Sub ImporterData()

        Dim xmlDoc As New XDocument
        Dim kolonneElement As XElement = Nothing
        Dim linjeElement As XElement = Nothing
        Dim rekke As Integer = 0
        Dim kolonne As Integer = 0
        Dim ark As Worksheet = Nothing
        Dim kolonneDef As New KolonneDefinition
        Dim antalRaekker As Integer = 0
        Dim antalKolonner As Integer = 0
        Dim harHeader As Boolean = True
        Dim antalUdskiftedeDatoer As Integer = 0

        Try

            ' With a name, a new sheet is added and named. A name that is already in use makes the
            ' assignment throw, which goes to the catch.
            If Not IsNothing(excelNytArknavn) Then
                ark = Globals.ThisAddIn.Application.Worksheets.Add
                ark.Name = excelNytArknavn
            Else
                ark = Globals.ThisAddIn.Application.ActiveSheet
                ark.Cells.Clear()
            End If

            Me.Height = 340
            System.Windows.Forms.Application.DoEvents()

            ' These settings speed up the bulk write and stop prompts. They are reset in Finally.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.Calculation = XlCalculation.xlCalculationManual
            Globals.ThisAddIn.Application.EnableEvents = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            xmlDoc = XDocument.Parse(xmlData.ToString)
            If xmlDoc.Element("DATA").Element("STATUS").Element("CODE").Value = "OK" Then

                ' The row count comes from the server's ANTAL_LINJER, not from counting LINJE
                ' elements. The string value is converted implicitly to Integer.
                antalRaekker = xmlDoc.Element("DATA").Element("STATISTIK").Element("ANTAL_LINJER").Value
                antalKolonner = xmlDoc.Element("DATA").Element("LAYOUT").Element("KOLONNER").Elements("KOLONNE").Count

                If harHeader Then
                    ' One extra row is added for the header. For example, an ANTAL_LINJER of 3
                    ' gives antalRaekker = 4, which is sheet rows 1 to 4.
                    antalRaekker = antalRaekker + 1
                    For Each kolonneElement In xmlDoc.Element("DATA").Element("LAYOUT").Element("KOLONNER").Elements("KOLONNE")
                        kolonneDef = Nothing
                        kolonneDef.navn = cWebservice.XMLElementData(kolonneElement, "NAVN")
                        kolonneDef.datatype = cWebservice.XMLElementData(kolonneElement, "DATATYPE")
                        If Not IsNothing(cWebservice.XMLElementData(kolonneElement, "FORMAT")) Then
                            kolonneDef.format = cWebservice.XMLElementData(kolonneElement, "FORMAT")
                        Else
                            kolonneDef.format = "@" ' Hvis der ikke er defineret et format, så er det tekst
                        End If
                        lstKolonneDefinitioner.Add(kolonneDef)
                    Next
                End If

                ' VB array bounds are upper bounds, so with 4 rows and 2 columns the array is 5 by
                ' 3. The last row and last column are never filled.
                Dim arrData(antalRaekker, antalKolonner) As Object
                If harHeader Then
                    Do While kolonne < lstKolonneDefinitioner.Count
                        arrData(rekke, kolonne) = lstKolonneDefinitioner.Item(kolonne).navn
                        kolonne = kolonne + 1
                    Loop
                    rekke = rekke + 1
                End If

                For Each linjeElement In xmlDoc.Element("DATA").Elements("LINJE")
                    kolonne = 0
                    ' The n-th child element of a LINJE uses the n-th column definition. Extra
                    ' children beyond the layout throw an out-of-range error, which is caught
                    ' below.
                    For Each kolonneElement In linjeElement.Elements()
                        If lstKolonneDefinitioner.Item(kolonne).datatype = "DATO" Then
                            ' An empty value gives a Nothing date, so the comparison is not True
                            ' and the Else branch writes an empty cell.
                            If CastTilDato(kolonneElement.Value, lstKolonneDefinitioner.Item(kolonne).format) < ClsKonstanter.excelSkaeringsdato And Not IsNothing(CastTilDato(kolonneElement.Value, lstKolonneDefinitioner.Item(kolonne).format)) Then
                                antalUdskiftedeDatoer = antalUdskiftedeDatoer + 1
                                ' The value is swapped for the replacement date. The cell is then
                                ' marked red and given a note that holds the original text.
                                arrData(rekke, kolonne) = CastTilDato(excelUdskiftDatoerFoerSkaeringsdato, "dd-MM-yyyy")
                                ' Cells(1, n).Address returns a form like "$B$1", so splitting on
                                ' "$" gives the column letter at index 1. rekke + 1 turns the
                                ' zero-based array row into the one-based sheet row.
                                ark.Range(Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & (rekke + 1) & ":" & Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & (rekke + 1)).Interior.Color = System.Drawing.Color.Red
                                ark.Range(Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & (rekke + 1) & ":" & Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & (rekke + 1)).NoteText("Oprindelig dato:" & ControlChars.NewLine & kolonneElement.Value)
                            Else
                                arrData(rekke, kolonne) = CastTilDato(kolonneElement.Value, lstKolonneDefinitioner.Item(kolonne).format)
                            End If
                        ElseIf lstKolonneDefinitioner.Item(kolonne).datatype = "DECIMAL" Then
                            arrData(rekke, kolonne) = CastTilDecimal(kolonneElement.Value)
                        Else
                            arrData(rekke, kolonne) = kolonneElement.Value
                        End If
                        kolonne = kolonne + 1
                    Next
                    rekke = rekke + 1
                Next

                Dim excelRange As Range = Nothing

                kolonne = 0
                Do While kolonne < lstKolonneDefinitioner.Count

                    ' Each column is formatted from row 1 to antalRaekker before the values are
                    ' written, so Excel reads the values with that format.
                    excelRange = ark.Range(Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & "1:" & Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & antalRaekker)
                    excelRange.NumberFormat = lstKolonneDefinitioner.Item(kolonne).format

                    kolonne = kolonne + 1
                Loop

                ' After the loop, kolonne equals the column count, so the range ends one column
                ' past the last definition. With 2 columns this is A1:C4. Excel fills the range
                ' from the top-left of arrData.
                excelRange = ark.Range("A1:" & Split(Globals.ThisAddIn.Application.Cells(1, kolonne + 1).Address, "$")(1) & antalRaekker)
                excelRange.Value = arrData
                excelRange.EntireColumn.AutoFit()
                lblImporterXML.Text = "Udført"
                Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
                System.Windows.Forms.Application.DoEvents()

                If antalUdskiftedeDatoer > 0 Then
                    ' antalRaekker - 1 leaves out the header row, so this equals the server's
                    ' ANTAL_LINJER.
                    MsgBox((antalRaekker - 1) & " linje(r) er blevet importeret" & ControlChars.NewLine & ControlChars.NewLine & _
                            "VIGTIGT! Dataene indeholder datoer før " & ClsKonstanter.excelSkaeringsdato & ". Vær derfor opmærksom, at " & _
                            antalUdskiftedeDatoer & " dato(er) er blevet udskiftet med " & _
                            "(" & excelUdskiftDatoerFoerSkaeringsdato & ")", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                            "Information")
                Else
                    MsgBox((antalRaekker - 1) & " linje(r) er blevet importeret", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Information")
                End If
            Else
                Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
                ' A STATUS CODE other than "OK" writes nothing and shows the server's STATUS TEXT.
                MsgBox("Der opstod en fejl ved hetning af dataudtræk" & ControlChars.NewLine & ControlChars.NewLine & _
                        cWebservice.XMLElementData(xmlDoc.Element("DATA").Element("STATUS"), "TEXT"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fejl")
            End If

        Catch ex As Exception

            ' A malformed document, a missing element (which gives a null reference), or a failed
            ' cast all end here. The user can then inspect the raw XML.
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            MsgBox("Der opstod en fejl ved import af XML-data: " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fejl")

            If MsgBox("Vis XML-data fra serveren?", MsgBoxStyle.YesNo, "Information") = MsgBoxResult.Yes Then

                Dim frmViewXML As New FrmVisXML()
                frmViewXML.txtXML.Text = xmlData.ToString
                frmViewXML.ShowDialog()

            End If

        Finally
            ' Calculation is set to automatic regardless of its value before the import.
            Globals.ThisAddIn.Application.Calculation = XlCalculation.xlCalculationAutomatic
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.EnableEvents = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.Interactive = True

            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            System.Windows.Forms.Application.DoEvents()

            Me.Close()
        End Try

    End Sub

End Class
