Imports Recibos

''' <summary>
''' Each test starts from a new profiles file and the sample company's connection. BotonPres is
''' emptied so the test can tell whether Form2 set it.
''' </summary>
Public Class ConexionTests
    Public Sub New()
        Preparar()
        BotonPres = ""
    End Sub

    <Fact>
    Public Sub GuardarDejaElPerfilComoUnicoActivoYPreparaLaBase()
        ' SinRegistro removes the cloud client and registration for the licence serial, so the
        ' cloud checks at the end can only pass if Guardar wrote them.
        Dim Serial As String = SinRegistro()
        ' A profile for another user is stored first, so the test can show that saving the new one
        ' leaves it as the only active profile.
        LlenarForm2("otro", "x", "Otra Empresa")
        InsertarRegConex()
        LlenarForm2("sa", Clave)
        ' Cerrando closes every dialog Guardar opens, so the call returns instead of waiting on a
        ' message box.
        Cerrando(Sub() Form2.Guardar())
        Assert.Equal("Guardar", BotonPres)
        Assert.Equal(Cadena, Global.Recibos.My.Settings.ConxSQL)
        Dim Activos As DataTable = MostrarConexEstatus1()
        Assert.Equal(1, Activos.Rows.Count)
        Assert.Equal("sa", Activos.Rows(0)("Usuario"))
        Assert.Equal(1, Sql("SELECT COUNT(*) FROM DMXPARAM WHERE App='REN'").Rows(0)(0))
        Assert.Equal(1, MostrarInstal().Rows.Count)
        Assert.NotNull(MostrarRENTAREAS())
        Assert.Equal(1, ExisteCliente(Serial))
        Assert.Equal("CANAL01", Nube("SELECT ID_Canal FROM DMXREGPROD WHERE LicenSaint=@p0", Serial).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ClaveErradaNoGuardaNada()
        LlenarForm2("sa", "mala")
        Dim Textos As List(Of String) = Cerrando(Sub() Form2.Guardar())
        ' The server's login error reaches a dialog, and neither a profile nor the Guardar button
        ' mark is written.
        Assert.Contains(Textos, Function(T) T.Contains("Login failed"))
        Assert.Equal(0, MostrarConexiones().Rows.Count)
        Assert.Equal("", BotonPres)
    End Sub

    <Fact>
    Public Sub BaseSinRencnxSeRechaza()
        LlenarForm2("sa", Clave)
        ' Without RENCNX the database counts as not prepared. Finally recreates the table so later
        ' tests still find it.
        Sql("DROP TABLE RENCNX")
        Try
            Dim Textos As List(Of String) = Cerrando(Sub() Form2.Guardar())
            Assert.Contains("La base de datos no está preparada para Recibos", Textos)
            ' Preparar set ConxSQL to Cadena, so Nothing here means the refusal cleared it.
            Assert.Null(ConxSQL)
            Assert.Equal("", BotonPres)
        Finally
            Sql("CREATE TABLE RENCNX (ID INT)")
        End Try
    End Sub

    <Fact>
    Public Sub CanalBuscadoLlenaLabel20()
        LlenarForm2("sa", Clave)
        Form2.BuscarCanal()
        Assert.Equal("Canal de Prueba", Form2.Label20.Text)
        ' An unknown channel code empties Label20 instead of leaving the previous channel's name.
        Form2.TextBox6.Text = "NOEXISTE"
        Form2.BuscarCanal()
        Assert.Equal("", Form2.Label20.Text)
    End Sub

    <Fact>
    Public Sub RenombrarCambiaLaDescripcionDelPerfil()
        LlenarForm2("sa", Clave)
        InsertarRegConex()
        Form2.Show()
        Form2.TextBox5.Text = "Nombre Nuevo"
        ' Button2 renames the stored profile and also the table bound to the grid.
        Form2.Button2.PerformClick()
        Assert.Equal("Nombre Nuevo", MostrarConexionesAPP().Rows(0)("Descrip"))
        Assert.Equal("Nombre Nuevo", CType(Form2.DataGridView1.DataSource, DataTable).Rows(0)("Descrip"))
        Form2.Close()
    End Sub
End Class
