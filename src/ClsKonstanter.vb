Public Class ClsKonstanter

    ' Sessionen - sættes ved login (FrmLogin.WSLogin)
    Public Shared sessionServerURL As String = Nothing
    Public Shared sessionSessionsnoegle As String = Nothing

    ' Excels første dato (DD-MM-YYYY)
    Public Const excelSkaeringsdato As String = "01-01-1900"

End Class
