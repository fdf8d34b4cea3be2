Imports Recibos

Public Class LicenciaTests
    ''' <summary>
    ''' The licence serial whose cloud registration the constructor removes and then recreates
    ''' through InsertarRegConexNube.
    ''' </summary>
    Private ReadOnly Serial As String

    Public Sub New()
        Preparar()
        Serial = SinRegistro()
        LlenarForm2("sa", Clave)
        InsertarRegConexNube()
    End Sub

    ''' <summary>
    ''' Runs Form1.ValidarLog with the registration ending in DiasFin days and validated DiasSinValidar
    ''' days ago, and gives the messages it showed.
    ''' </summary>
    Private Function Validar(ByVal DiasFin As Integer, ByVal DiasSinValidar As Integer, Optional ByVal Tipo As Integer = 1) As List(Of String)
        ' The dates are moved relative to the cloud server's NOW(). DiasFin sets the days left and
        ' DiasSinValidar the days since the last validation. Each call uses a new Form1.
        Nube("UPDATE DMXREGPROD SET FechaFin = NOW() + INTERVAL @p1 DAY, UltValidac = NOW() - INTERVAL @p2 DAY, TipoLic = @p3 WHERE LicenSaint=@p0", Serial, DiasFin, DiasSinValidar, Tipo)
        Dim Principal As New Form1
        Return Cerrando(Sub() Principal.ValidarLog())
    End Function

    <Fact>
    Public Sub ValidarLogSigueLosDiasDeLicencia()
        ' With -1 days the licence is expired. With 10 days ValidarLog warns and gives the count.
        Assert.Contains(Validar(-1, 0), Function(T) T.StartsWith("Licencia App Recibos Vencida"))
        Assert.Contains("Su Licencia cuenta con 10 dias para su vencimiento", Validar(10, 0)(0))
        ' Only licence type 1 is warned; type 2 goes on to the licence service, which refuses.
        Assert.Contains(Validar(10, 0, 2), Function(T) T.StartsWith("Licencia") And T.Contains("Vencida"))
        ' 31 days without validation gives its own message. With 60 days left and a fresh
        ' validation, the service's refusal is shown without the "Licencia App" text.
        Assert.Contains("Licencia con mas de 30 dias sin validar", Validar(60, 31)(0))
        Dim Rechazo As List(Of String) = Validar(60, 0)
        Assert.Contains(Rechazo, Function(T) T.StartsWith("Licencia") And T.Contains("Vencida"))
        Assert.DoesNotContain(Rechazo, Function(T) T.StartsWith("Licencia App"))
    End Sub

    <Fact>
    Public Sub ValidacionRechazadaALos15DiasNoMueveUltValidac()
        ' At 15 days without validation, the refusal is reported and UltValidac stays 15 days
        ' back.
        Dim Textos As List(Of String) = Validar(60, 15)
        Assert.Contains("No se pudo validar la licencia", Textos(0))
        Assert.Equal(15L, DateDiff(DateInterval.Day, CDate(VerCampoProdNube("UltValidac")).Date, Today))
    End Sub

    <Fact>
    Public Sub RespuestaDelServicioLlenaLosDatosYUnRechazoLosVacia()
        ' LeerRespuesta copies each JSON field into its Api_ variable and returns True.
        Assert.True(ApiSaintWeb.LeerRespuesta("{""Rif"":""J-1"",""DescripEmp"":""Empresa"",""DirecEmp"":""Calle 1"",""Telefono"":""0212"",""Email"":""a@example.com"",""FechaVenc"":""2030-01-31""}"))
        Assert.Equal({"J-1", "Empresa", "Calle 1", "0212", "a@example.com", "2030-01-31"}, {Api_Rif, Api_DescripEmp, Api_DirecEmp, Api_Telefono, Api_Email, Api_FechaVenc})
        ' The refusal comes from the licence stand-in, reached through the program's App.config.
        Dim Registro As String = IO.Path.Combine(Repo, "stubs", ".run", "licencia.log")
        ' The log lines are counted before the call, so the first new line is this request, and it
        ' carries the serial.
        Dim Antes As Integer = IO.File.ReadAllLines(Registro).Length
        Assert.False(ConsultarLicencia())
        Assert.Contains("serial=" & Serial, IO.File.ReadAllLines(Registro).Skip(Antes).FirstOrDefault)
        ' The refusal empties every Api_ field, and DiasLicApi returns 0.
        Assert.Equal({"", "", "", "", "", ""}, {Api_Rif, Api_DescripEmp, Api_DirecEmp, Api_Telefono, Api_Email, Api_FechaVenc})
        Assert.Equal(0, DiasLicApi())
    End Sub

    <Fact>
    Public Sub FechaDelServidorYSinServidorLaDelPC()
        ' The server's date lies within a minute of now. With a wrong password, VerFechaSaint
        ' falls back to this computer's clock.
        Assert.InRange(VerFechaSaint(), Now.AddMinutes(-1), Now.AddMinutes(1))
        ConxSQL = Cadena.Replace(Clave, "mala")
        Assert.InRange(VerFechaSaint(), Now.AddSeconds(-5), Now)
    End Sub

    <Fact>
    Public Sub PantallaDeLicenciaMuestraElEstado()
        Dim Pantalla As New Form3
        Cerrando(Sub() Pantalla.Show())
        Assert.Equal(Serial, Pantalla.Label8.Text)
        ' The registration made in the constructor is expected to end 30 days from today and to be
        ' of type 1.
        Assert.Equal(Format(Today.AddDays(30), "dd/MM/yyyy"), Pantalla.Label10.Text)
        Assert.Equal("1", Pantalla.Label11.Text)
        Assert.Equal("", Pantalla.Label13.Text)
    End Sub
End Class
