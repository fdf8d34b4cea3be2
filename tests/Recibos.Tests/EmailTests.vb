Imports Recibos

Public Class EmailTests
    <Fact>
    Public Sub ConfiguracionIncompletaDaElMensaje()
        ' Complete settings make MostrarConfEmailSaint return an empty string. An empty sender
        ' alone makes it return a text pointing to the Configuración > Email screen.
        ConfigurarCorreo(2525)
        Assert.Equal("", Email_Installer.MostrarConfEmailSaint)
        Global.Recibos.My.Settings.EmailRemitente = ""
        Assert.Contains("Configuración > Email", Email_Installer.MostrarConfEmailSaint)
    End Sub

    <Fact>
    Public Sub Form5GuardaLaConfiguracionConLaClaveEncriptada()
        Dim Pantalla As New Form5
        Pantalla.Show()
        Pantalla.TextBox1.Text = "smtp.example.com"
        Pantalla.TextBox2.Text = "587"
        Pantalla.TextBox3.Text = "recibos"
        Pantalla.TextBox4.Text = "secreta"
        Pantalla.CheckBox1.Checked = True
        Pantalla.TextBox5.Text = "recibos@example.com"
        ' Button1 saves the settings. Reload then reads them back from storage, so the checks see
        ' what was persisted, not values held in memory.
        Pantalla.Button1.PerformClick()
        Global.Recibos.My.Settings.Reload()
        Assert.Equal({"smtp.example.com", "587", "recibos", "True"}, {Global.Recibos.My.Settings.EmailServidor, Global.Recibos.My.Settings.EmailPuerto.ToString, Global.Recibos.My.Settings.EmailUsuario, Global.Recibos.My.Settings.EmailSSL.ToString})
        ' The stored password differs from the typed one, yet a new Form5 shows it decrypted in
        ' TextBox4.
        Assert.NotEqual("secreta", Global.Recibos.My.Settings.EmailClave)
        Dim Otra As New Form5
        Otra.Show()
        Assert.Equal("secreta", Otra.TextBox4.Text)
        Otra.Close()
    End Sub

    <Fact>
    Public Sub ReciboLlegaAlBuzonConSuPdf()
        ConfigurarCorreo(2525)
        ' Buzon lists the files in the mail folder. The newest by write time is the message this
        ' send produced.
        Dim Antes As Integer = Buzon.Length
        Dim Pdf As String = IO.Path.Combine(IO.Path.GetTempPath, "Nom_9_Ficha_77.pdf")
        IO.File.WriteAllText(Pdf, "%PDF-1.4 prueba")
        ' An empty return means the message was sent, with the PDF's file name carried in the
        ' message.
        Assert.Equal("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", Pdf))
        Dim Correo As String = IO.File.ReadAllText(Buzon.OrderBy(Function(F) IO.File.GetLastWriteTime(F)).Last)
        Assert.Equal(Antes + 1, Buzon.Length)
        Assert.Contains("empleado@example.com", Correo)
        Assert.Contains("Nom_9_Ficha_77.pdf", Correo)
    End Sub

    <Fact>
    Public Sub ServidorInalcanzableDevuelveElError()
        ' With port 1 the send fails, and Enviar_Correo returns the error text instead of
        ' throwing.
        ConfigurarCorreo(1)
        Assert.NotEqual("", Email_Installer.Enviar_Correo("empleado@example.com", "", "", "Recibo de pago", "", ""))
    End Sub
End Class
