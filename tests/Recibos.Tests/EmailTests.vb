Imports Recibos

Public Class EmailTests
    <Fact>
    Public Sub ConfiguracionIncompletaDaElMensaje()
        ConfigurarCorreo(2525)
        Assert.Equal("", Email_Installer.MostrarConfEmailSaint)
        Global.Recibos.My.Settings.EmailRemitente = ""
        Assert.Contains("Configuración > Email", Email_Installer.MostrarConfEmailSaint)
    End Sub

    <Fact>
    Public Sub ReciboLlegaAlBuzonConSuPdf()
        ConfigurarCorreo(2525)
        Dim Antes As Integer = Buzon.Length
        Dim Pdf As String = IO.Path.Combine(IO.Path.GetTempPath, "Nom_9_Ficha_77.pdf")
        IO.File.WriteAllText(Pdf, "%PDF-1.4 prueba")
        Assert.Equal("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", Pdf))
        Dim Correo As String = IO.File.ReadAllText(Buzon.OrderBy(Function(F) IO.File.GetLastWriteTime(F)).Last)
        Assert.Equal(Antes + 1, Buzon.Length)
        Assert.Contains("empleado@example.com", Correo)
        Assert.Contains("Nom_9_Ficha_77.pdf", Correo)
    End Sub

    <Fact>
    Public Sub ServidorInalcanzableDevuelveElError()
        ConfigurarCorreo(1)
        Assert.NotEqual("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", ""))
    End Sub
End Class
