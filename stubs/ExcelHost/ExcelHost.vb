' Stand-in for Excels vindue og indlæsning af add-ins: opretter Excel-stand-in'en (stubs/Excel),
' indlæser DravoVo (ThisAddIn) med den og viser add-in'ens knap og en skrivebeskyttet visning af
' projektmappen, som opdateres efter hver brug af knappen.
Imports Microsoft.Office.Interop

Module ExcelHost

    Sub Main()
        Dim excelApp As New Excel.Application
        Dim addIn As New DravoVo.ThisAddIn(excelApp)

        Dim vindue As New Form With {.Text = "Excel (stand-in) - Projektmappe1", .Width = 900, .Height = 600}
        Dim visning As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                         .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Dim knap As New Button With {.Text = "DravoVo: Hent dataudtræk", .Dock = DockStyle.Top, .Height = 32}
        AddHandler knap.Click, Sub()
                                   addIn.HentDataudtraek()
                                   visning.Text = VisProjektmappe(excelApp)
                               End Sub
        vindue.Controls.Add(visning)
        vindue.Controls.Add(knap)
        visning.Text = VisProjektmappe(excelApp)
        Application.Run(vindue)
    End Sub

    ' Formål: Hvert ark med navn, cellerne række for række og de celler, der har en note eller en farve
    Private Function VisProjektmappe(ByVal excelApp As Excel.Application) As String
        Dim tekst As New Text.StringBuilder
        For Each ark As Excel.Worksheet In excelApp.Worksheets
            tekst.AppendLine("=== " & ark.Name & If(ark Is excelApp.ActiveSheet, " (aktivt ark)", "") & " ===")
            For Each raekke In ark.Celler.Where(Function(c) c.Value.Value IsNot Nothing).GroupBy(Function(c) c.Key.Item1)
                tekst.AppendLine(raekke.Key & ": " & String.Join(" | ", raekke.Select(Function(c) Excel.Range.Kolonnebogstaver(c.Key.Item2) & "=" & Vis(c.Value))))
            Next
            For Each c In ark.Celler.Where(Function(x) x.Value.Color IsNot Nothing Or x.Value.Note IsNot Nothing)
                tekst.AppendLine("  " & Excel.Range.Kolonnebogstaver(c.Key.Item2) & c.Key.Item1 & ":" &
                                 If(c.Value.Color Is Nothing, "", " farve " & c.Value.Color.ToString()) &
                                 If(c.Value.Note Is Nothing, "", " note """ & c.Value.Note.Replace(vbCrLf, " ") & """"))
            Next
            tekst.AppendLine()
        Next
        Return tekst.ToString()
    End Function

    ' Formål: Tal og datoer vises med cellens talformat
    Private Function Vis(ByVal celle As Excel.Celle) As String
        If TypeOf celle.Value Is String OrElse celle.NumberFormat Is Nothing OrElse celle.NumberFormat = "@" Then
            Return celle.Value.ToString()
        End If
        Return Format(celle.Value, celle.NumberFormat)
    End Function

End Module
