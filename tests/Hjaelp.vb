' Hjælp til testene: starter stand-in-serveren som programmet gør og klikker sig fra en timer
' gennem de dialoger, som add-in'en viser modalt.
Imports System.Reflection
Imports Microsoft.Office.Interop

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Stand-in-serveren startes én gang for testene i samlingen og stoppes bagefter
<CollectionDefinition("Excel")>
Public Class Server
    Implements ICollectionFixture(Of Server), IDisposable

    Private ReadOnly proces As Process = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "XmlDataServer.exe") & """ 8089") With {.UseShellExecute = False})

    Public Sub New()
        For i As Integer = 1 To 50
            Try
                Using New Net.Sockets.TcpClient("localhost", 8089)
                End Using
                Exit For
            Catch ex As Exception
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        proces.Kill()
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\Excel\Addins").DeleteValue("DravoVo_TEST", False)
    End Sub
End Class

Module Hjaelp

    Private ReadOnly besvaret As New HashSet(Of Form)
    ' De besvarede MsgBox'e som "titel: tekst"
    Public ReadOnly Beskeder As New List(Of String)

    ' Formål: Ny Excel med add-in'en - med eller uden testsystemerne og et husket websystem
    Function NyAddIn(Optional ByVal testsystemer As Boolean = False, Optional ByVal sidsteWebsystem As String = Nothing) As ThisAddIn
        ' Testværten læser ikke testens .config: adresserne peges på serveren som i stubs/ExcelHost/App.config
        Global.DravoVo.My.MySettings.Default("httpServerURLDrift") = "http://localhost:8089"
        Global.DravoVo.My.MySettings.Default("httpServerURLTest") = "http://localhost:8089"
        Dim addins As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\Excel\Addins")
        If testsystemer Then addins.SetValue("DravoVo_TEST", "1") Else addins.DeleteValue("DravoVo_TEST", False)
        IO.File.WriteAllText("NormezoWebDataBrugerKonfig.txt", "[WEBSYSTEM]" & sidsteWebsystem)
        Beskeder.Clear()
        ClsKonstanter.sessionSessionsnoegle = Nothing
        Return New ThisAddIn(New Excel.Application)
    End Function

    ' Formål: Kører handlingen, mens en timer tager trinene ét ad gangen: et trin prøves igen, til
    ' det lykkes. Står et trin i 20 sekunder, lukkes alle forme, og testen fejler.
    Sub Koer(ByVal handling As Action, ParamArray trin() As Func(Of Boolean))
        Dim naeste As Integer = 0
        Dim sidst As Date = Now
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If naeste < trin.Length AndAlso trin(naeste)() Then
                                       naeste += 1
                                       sidst = Now
                                   ElseIf (Now - sidst).TotalSeconds > 20 Then
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           f.Close()
                                       Next
                                   End If
                               End Sub
        timer.Start()
        handling()
        timer.Stop()
        Assert.Equal(trin.Length, naeste)
    End Sub

    ' Trin: når en form af typen vises, køres handlingen på den - postet, så timeren ikke venter
    Function Paa(Of T As Form)(ByVal handling As Action(Of T)) As Func(Of Boolean)
        Return Function()
                   Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                   If f Is Nothing Then Return False
                   f.BeginInvoke(handling, f)
                   Return True
               End Function
    End Function

    ' Trin: svarer på en MsgBox med knappen og gemmer dens titel og tekst i Beskeder
    Function Svar(Optional ByVal knap As String = "OK") As Func(Of Boolean)
        Return Function()
                   Dim boks As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso Not besvaret.Contains(f))
                   If boks Is Nothing Then Return False
                   besvaret.Add(boks)
                   Beskeder.Add(boks.Text & ": " & boks.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(boks).ToString())
                   boks.Controls.OfType(Of Button).First(Function(b) b.Text = knap).PerformClick()
                   Return True
               End Function
    End Function

    Function LogPaa(Optional ByVal websystem As String = "BSK", Optional ByVal kontonr As String = "1001", Optional ByVal brugernavn As String = "jens", Optional ByVal adgangskode As String = "Hemmelig1") As Func(Of Boolean)
        Return Paa(Of FrmLogin)(Sub(f)
                                    f.cboSystem.SelectedValue = websystem
                                    f.txtKontonr.Text = kontonr
                                    f.txtBrugernavn.Text = brugernavn
                                    f.txtAdgangskode.Text = adgangskode
                                    f.cmdLogin.PerformClick()
                                End Sub)
    End Function

    Function Oversigt(ByVal handling As Action(Of FrmDataudtraekOversigt)) As Func(Of Boolean)
        Return Paa(Of FrmDataudtraekOversigt)(handling)
    End Function

    Function Vaelg(ByVal navn As String) As Func(Of Boolean)
        Return Oversigt(Sub(o) o.treeDataudtraek.SelectedNode = Node(o, navn))
    End Function

    Function Node(ByVal o As FrmDataudtraekOversigt, ByVal navn As String) As TreeNode
        Return o.treeDataudtraek.Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode).Concat({g})).First(Function(n) n.Text = navn)
    End Function

    ' Trin: henter det valgte udtræk - i det aktive ark, eller i et nyt ark med navnet
    Function Hent(Optional ByVal nytArk As String = Nothing, Optional ByVal udskiftDato As String = "01-01-1900") As Func(Of Boolean)
        Return Oversigt(Sub(o)
                            o.rdbExcelImporterDataINytArk.Checked = nytArk IsNot Nothing
                            o.txtNytArkNavn.Text = nytArk
                            o.txtExcelUdskiftDatoerFoerSkaeringsdato.Text = udskiftDato
                            o.cmdHentUdtraek.PerformClick()
                        End Sub)
    End Function

    Function Luk() As Func(Of Boolean)
        Return Oversigt(Sub(o) o.cmdLuk.PerformClick())
    End Function

    ' Formål: Svarer én gang med et XML-svar i UTF-8, som stand-in-serveren ikke giver, og lukker
    ' forbindelsen. Returnerer adressen, som testen bruger som sessionens serveradresse
    Function Svarer(ByVal xml As String) As String
        Dim lytter As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lytter.Start()
        Threading.Tasks.Task.Run(Sub()
                                     Using klient As Net.Sockets.TcpClient = lytter.AcceptTcpClient()
                                         klient.GetStream().Read(New Byte(4095) {}, 0, 4096)
                                         Dim svar As Byte() = Text.Encoding.UTF8.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & xml)
                                         klient.GetStream().Write(svar, 0, svar.Length)
                                     End Using
                                     lytter.Stop()
                                 End Sub)
        Return "http://localhost:" & DirectCast(lytter.LocalEndpoint, Net.IPEndPoint).Port & "/bsk_xmldata"
    End Function

    ' Formål: Cellens værdi i det aktive ark, som "B2"
    Function Celle(ByVal addIn As ThisAddIn, ByVal adresse As String) As Object
        Return addIn.Application.ActiveSheet.Range(adresse).Value
    End Function

    ' Formål: Rejser en hændelse, som brugeren ellers udløser (tast, klik på label)
    Sub Udloes(ByVal kontrol As Control, ByVal metode As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(metode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(kontrol, {e})
    End Sub

End Module
