Imports Recibos

Public Class ArranqueTests
    ''' <summary>
    ''' FechaVenc ships without a value, so the start ends at the version-expiry message and
    ''' Form1 closes.
    ''' </summary>
    <Fact>
    Public Sub ArranqueSinFechaDeVersionMuestraVencidaYCierra()
        Dim Principal As New Form1
        Dim Textos = Cerrando(Sub() Principal.Show())
        Application.DoEvents()
        Assert.Contains("Esta versión esta vencida contacte a su canal para actualizarla!!", Textos)
        Assert.True(Principal.IsDisposed)
    End Sub
End Class
