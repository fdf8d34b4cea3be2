Imports Recibos

Public Class EmailTests
    Private Sub Configurar(ByVal Puerto As Integer)
        Global.Recibos.My.Settings.EmailServidor = "127.0.0.1"
        Global.Recibos.My.Settings.EmailPuerto = Puerto
        Global.Recibos.My.Settings.EmailUsuario = ""
        Global.Recibos.My.Settings.EmailSSL = False
        Global.Recibos.My.Settings.EmailRemitente = "recibos@example.com"
    End Sub

    <Fact>
    Public Sub ConfiguracionIncompletaDaElMensaje()
        Configurar(2525)
        Assert.Equal("", Email_Installer.MostrarConfEmailSaint)
        Global.Recibos.My.Settings.EmailRemitente = ""
        Assert.Contains("Configuración > Email", Email_Installer.MostrarConfEmailSaint)
    End Sub

    <Fact>
    Public Sub ReciboLlegaAlBuzonConSuPdf()
        Configurar(2525)
        Dim Buzon As String = IO.Path.Combine(Repo, "stubs", ".run", "mail", "new")
        Dim Antes As Integer = IO.Directory.GetFiles(Buzon).Length
        Dim Pdf As String = IO.Path.Combine(IO.Path.GetTempPath, "Nom_9_Ficha_77.pdf")
        IO.File.WriteAllText(Pdf, "%PDF-1.4 prueba")
        Assert.Equal("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", Pdf))
        Dim Correo As String = IO.File.ReadAllText(IO.Directory.GetFiles(Buzon).OrderBy(Function(F) IO.File.GetLastWriteTime(F)).Last)
        Assert.Equal(Antes + 1, IO.Directory.GetFiles(Buzon).Length)
        Assert.Contains("empleado@example.com", Correo)
        Assert.Contains("Nom_9_Ficha_77.pdf", Correo)
    End Sub

    <Fact>
    Public Sub ServidorInalcanzableDevuelveElError()
        Configurar(1)
        Assert.NotEqual("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", ""))
    End Sub
End Class
