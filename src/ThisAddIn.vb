Public Class ThisAddIn

    Public ReadOnly Application As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' One login dialog for the add-in's lifetime: Init fills its list once, and FrmLogin_Shown's
    ''' five-minute rule relies on the same instance being shown again.
    ''' </summary>
    Friend frmLoginDialog As New FrmLogin

    ' Parameter: InApplication = Excel
    ' Formål: Start af add-in
    Public Sub New(ByVal InApplication As Microsoft.Office.Interop.Excel.Application)
        Application = InApplication
        Globals.ThisAddIn = Me
        frmLoginDialog.Init()
    End Sub

    ' Formål: Add-in'ens knap - login og oversigt over dataudtræk
    Public Sub HentDataudtraek()
        ' Dialogen genbruges: svaret fra sidste login nulstilles, så en lukket dialog ikke giver OK
        frmLoginDialog.DialogResult = DialogResult.None
        If frmLoginDialog.ShowDialog() = DialogResult.OK Then
            Dim dataudtraekOversigt As New FrmDataudtraekOversigt
            dataudtraekOversigt.Init()
            dataudtraekOversigt.ShowDialog()
        End If
    End Sub

End Class

Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
End Class
