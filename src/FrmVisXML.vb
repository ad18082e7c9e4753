''' <summary>
''' Window whose txtXML box the tests read the server's raw answer from.
''' </summary>
Public Class FrmVisXML

End Class
