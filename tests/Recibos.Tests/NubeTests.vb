Imports Recibos

Public Class NubeTests
    Private ReadOnly Serial As String

    Public Sub New()
        Preparar()
        Serial = SinRegistro()
        LlenarForm2("sa", Clave)
    End Sub

    <Fact>
    Public Sub CanalSeEncuentraPorSuId()
        Assert.Equal("Canal de Prueba", MostrarClieNube("CANAL01").Rows(0)("Descrip"))
        Assert.Null(MostrarClieNube("NOEXISTE"))
    End Sub

    <Fact>
    Public Sub ClienteSeInsertaYLuegoSeActualiza()
        ' ExisteCliente reports 0 for the serial from SinRegistro before the first insert, so
        ' every test starts without a client row for it.
        Assert.Equal(0, ExisteCliente(Serial))
        InsertarClienteNube()
        Assert.Equal(1, ExisteCliente(Serial))
        ' A freshly inserted client has EsCanal equal to 0.
        Assert.Equal(0, Nube("SELECT EsCanal FROM DMXCLIENT WHERE ID_Client=@p0", Serial).Rows(0)(0))
        Form2.TextBox6.Text = "CANAL02"
        ' The second call, with TextBox6 changed, must update the existing row: the count stays at
        ' 1 and the new value lands in Represent.
        InsertarClienteNube()
        Assert.Equal(1, ExisteCliente(Serial))
        Assert.Equal("CANAL02", Nube("SELECT Represent FROM DMXCLIENT WHERE ID_Client=@p0", Serial).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub RegistroDeTreintaDiasConservaSuFechaFinAlRepetirse()
        ' ExisteReg returns the text "0" or "1", and VerCampoProdNube gives an empty string while
        ' no row exists.
        Assert.Equal("0", ExisteReg())
        Assert.Equal("", VerCampoProdNube("FechaFin"))
        InsertarRegConexNube()
        Assert.Equal("1", ExisteReg())
        Dim Fila As DataRow = Nube("SELECT FechaIni, FechaFin FROM DMXREGPROD WHERE LicenSaint=@p0", Serial).Rows(0)
        ' DateDiff by days returns a Long, hence 30L: FechaFin starts thirty days after FechaIni.
        Assert.Equal(30L, DateDiff(DateInterval.Day, Fila("FechaIni"), Fila("FechaFin")))
        ' Moving FechaFin five days back makes any reset on the repeated insert visible, because a
        ' reset would bring the gap back to thirty days.
        Nube("UPDATE DMXREGPROD SET FechaFin = FechaFin - INTERVAL 5 DAY WHERE LicenSaint=@p0", Serial)
        Dim FechaFin As String = VerCampoProdNube("FechaFin")
        InsertarRegConexNube()
        Assert.Equal("1", ExisteReg())
        Assert.Equal(FechaFin, VerCampoProdNube("FechaFin"))
    End Sub

    <Fact>
    Public Sub ValidacionMueveUltValidac()
        InsertarRegConexNube()
        Nube("UPDATE DMXREGPROD SET UltValidac = NOW() - INTERVAL 20 DAY WHERE LicenSaint=@p0", Serial)
        UpdateUltValidac()
        ' Only the date is compared, since UpdateUltValidac stores the current time along with it.
        Assert.Equal(Today, CDate(VerCampoProdNube("UltValidac")).Date)
    End Sub
End Class
