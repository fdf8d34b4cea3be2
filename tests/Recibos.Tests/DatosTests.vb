Imports Recibos

''' <summary>
''' The program's own calls to the payroll databases, through the SQL Server stand-in and the
''' sample data.
''' </summary>
Public Class DatosTests
    ''' <summary>
    ''' Every test begins with a new profiles file and the sample connection.
    ''' </summary>
    Public Sub New()
        Preparar()
    End Sub

    ''' <summary>
    ''' Joins one column of every row with commas, in row order, so one string comparison checks
    ''' both values and order. For example, rows with CODNOM 5, 3 and 2 give "5,3,2".
    ''' </summary>
    Private Function Columna(ByVal Tabla As DataTable, ByVal Nombre As String) As String
        Return String.Join(",", Tabla.Rows.Cast(Of DataRow).Select(Function(F) F(Nombre).ToString))
    End Function

    <Fact>
    Public Sub TiposDeNominaDanSuBaseSinEl999999()
        ' The whole TIPONOM column must equal Base, so exactly one payroll type comes back.
        Dim Tipos As DataTable = MostrarTiposNomina()
        Assert.Equal(Base, Columna(Tipos, "TIPONOM"))
        Assert.Equal("NOMINA DE EMPLEADOS", Tipos.Rows(0)("DESCRIP"))
    End Sub

    <Fact>
    Public Sub NominasSeFiltranPorTipoEstatusTextoYFechas()
        ' Empty strings apply no filter. 5,3,2,1,4 is the order the query returns, and DFECHAPAGO
        ' must arrive as a Date, not text.
        Dim Todas As DataTable = MostrarNominas(Base, "", "", "", "", "")
        Assert.Equal("5,3,2,1,4", Columna(Todas, "CODNOM"))
        Assert.IsType(Of Date)(Todas.Rows(0)("DFECHAPAGO"))
        ' Each call sets one filter at a time, and the fifth call combines three. Run 5 is the
        ' only one in both the "A" and the "VACACIONES" results.
        Assert.Equal("3,2,1", Columna(MostrarNominas(Base, "0", "", "", "", ""), "CODNOM"))
        Assert.Equal("5,3", Columna(MostrarNominas(Base, "", "A", "", "", ""), "CODNOM"))
        Assert.Equal("5,4", Columna(MostrarNominas(Base, "", "", "VACACIONES", "", ""), "CODNOM"))
        ' The leading % is passed through as a LIKE wildcard. A text of "3" returns only run 3.
        Assert.Equal("5", Columna(MostrarNominas(Base, "2", "A", "%GOMEZ", "", ""), "CODNOM"))
        Assert.Equal("3", Columna(MostrarNominas(Base, "", "", "3", "", ""), "CODNOM"))
        ' Both dates keep runs 2 and 1. With only a start date all five runs return, so a lone
        ' start date filters nothing.
        Assert.Equal("2,1", Columna(MostrarNominas(Base, "", "", "", "2026-01-10", "2026-01-31"), "CODNOM"))
        Assert.Equal(5, MostrarNominas(Base, "", "", "", "2026-01-10", "").Rows.Count)
    End Sub

    <Fact>
    Public Sub EmpleadosDeUnaNominaYSuFicha()
        ' Run 4 holds only employee 00001. Run 3's fichas are sorted before comparing, so the
        ' order the query returns does not matter.
        Assert.Equal("00001", Columna(MostrarEmpleadosEnNom(Base, "4"), "FICHA"))
        Dim Quincena As DataTable = MostrarEmpleadosEnNom(Base, "3")
        Assert.Equal("00001,00002,00003,00004,00005", String.Join(",", Columna(Quincena, "FICHA").Split(","c).OrderBy(Function(F) F)))
        ' An employee without e-mail comes back as DBNull, not as an empty string.
        Assert.Equal(DBNull.Value, Quincena.Select("FICHA='00004'")(0)("EMAIL"))
        Dim Empleado As DataRow = MostrarEmpleados(Base, "00002").Rows(0)
        Assert.Equal("CONTADOR", Empleado("DES_CAR"))
        Assert.Equal(3100D, CDec(Empleado("SUESAL")))
        ' An empty ficha lists all five sample employees.
        Assert.Equal(5, MostrarEmpleados(Base, "").Rows.Count)
    End Sub

    <Fact>
    Public Sub ConceptosImpresosTraenUnidadAsignacionYDeduccion()
        Dim Mensaje As String = ""
        ' Mensaje stays empty on success. ErrorDeConceptosLlegaAQuienLlama shows it carrying the
        ' failure text.
        Dim Vacaciones As DataTable = MostrarNominasMDT(Base, "5", "00002", Mensaje)
        Assert.Equal("", Mensaje)
        ' The first row is an assignment, so its DEDU is 0. The third row carries a deduction of
        ' 66.13.
        Assert.Equal("Dias,Semanas,%", Columna(Vacaciones, "UNIDAD"))
        Assert.Equal(1653.33D, CDec(Vacaciones.Rows(0)("ASIG")))
        Assert.Equal(0D, CDec(Vacaciones.Rows(0)("DEDU")))
        Assert.Equal(66.13D, CDec(Vacaciones.Rows(2)("DEDU")))
        ' APORTE (IMPDET 'N') is left out.
        Dim Quincena As DataTable = MostrarNominasMDT(Base, "1", "00003", Mensaje)
        ' Assignments A001 and A002 precede deductions D001 to D003, one UNIDAD per concept.
        Assert.Equal("A001,A002,D001,D002,D003", Columna(Quincena, "CODCON"))
        Assert.Equal("Dias,Horas,%,%,Ref", Columna(Quincena, "UNIDAD"))
    End Sub

    <Fact>
    Public Sub ErrorDeConceptosLlegaAQuienLlama()
        Dim Mensaje As String = ""
        ' A base with no sample data makes the call return Nothing and put an "Error en consulta"
        ' text in Mensaje, instead of throwing.
        Assert.Null(MostrarNominasMDT("SWNOMMSSQL000009", "1", "00001", Mensaje))
        Assert.StartsWith("Error en consulta", Mensaje)
    End Sub

    <Fact>
    Public Sub TareasSeCreanSinDuplicarseSeListanCambianYBorran()
        ' The table is created before it is listed. Each task is then deleted, so the test starts
        ' with an empty queue.
        CrearTablaTareasPendientes()
        For Each Fila As DataRow In MostrarRENTAREAS().Rows
            BorrarTarea(Fila("CodTarea").ToString)
        Next
        Dim Nuevas As New DataTable
        ' The third row repeats ficha 00001 of run 3, to check that InsertarTarea skips
        ' duplicates.
        For Each Nombre In {"CodNom", "Ficha", "ApeNom", "Email", "DesBD", "Ruta1", "Estatus", "Coment", "DesNom"}
            Nuevas.Columns.Add(Nombre)
        Next
        Nuevas.Rows.Add("3", "00001", "PEREZ ANA MARIA", "ana.perez@example.com", Base, "", "0", "", "QUINCENA")
        Nuevas.Rows.Add("3", "00002", "GOMEZ LUIS ALBERTO", "luis.gomez@example.com", Base, "", "0", "", "QUINCENA")
        Nuevas.Rows.Add("3", "00001", "PEREZ ANA MARIA", "ana.perez@example.com", Base, "", "0", "", "QUINCENA")
        InsertarTarea(Nuevas)
        Dim Lista As DataTable = MostrarRENTAREAS()
        ' Only two tasks are stored, so the repeated 00001 was ignored.
        Assert.Equal("00002,00001", Columna(Lista, "Ficha"))
        Assert.IsType(Of Date)(Lista.Rows(0)("FechaT"))
        Dim Codigo As String = Lista.Rows(0)("CodTarea").ToString
        ' Status "3" reads back as Error. CambiarComentTarea returns Nothing when it succeeds.
        Assert.Equal("Estatus modificado a Error", CambiarStatusTarea(Codigo, "3"))
        Assert.Null(CambiarComentTarea(Codigo, "Sin correo"))
        BorrarTarea(Lista.Rows(1)("CodTarea").ToString)
        ' Creating the table again keeps the remaining task, its status 3 and its comment.
        CrearTablaTareasPendientes()
        Lista = MostrarRENTAREAS()
        Assert.Equal(1, Lista.Rows.Count)
        Assert.Equal({"3", "Sin correo"}, {Lista.Rows(0)("Estatus").ToString, Lista.Rows(0)("Coment").ToString})
    End Sub

    <Fact>
    Public Sub ParametrosGuardanLaVersion()
        CrearTablaParametros()
        Conex.IdVersion = "1.0.7"
        ' Conex.IdVersion is stored without its dots, so 1.0.7 becomes 107.
        CambiarVersion()
        Assert.Equal(107, Sql("SELECT IdVersion FROM DMXPARAM WHERE App='REN'").Rows(0)(0))
        ResetVersion()
        Assert.Equal(106, Sql("SELECT IdVersion FROM DMXPARAM WHERE App='REN'").Rows(0)(0))
        ' On an existing table, a second CrearTablaParametros keeps a single row and brings
        ' IdVersion back to 107, the value set above.
        CrearTablaParametros()
        Assert.Equal("1,107", Sql("SELECT COUNT(*), MAX(IdVersion) FROM DMXPARAM").Rows(0).ItemArray.Aggregate(Function(A, B) A & "," & B))
    End Sub

    <Fact>
    Public Sub InstalacionRegistraLaEstacionUnaVez()
        CrearTablaInstalaciones()
        ' The table is emptied so the first insert is seen on its own.
        Sql("DELETE FROM RENINSTAL")
        InsertarRegInstal()
        Dim Instal As DataRow = MostrarInstal().Rows(0)
        ' The SQL Server stand-in runs on this machine, so this station is the server.
        Assert.Equal({Estacion, MiIp(), "0", "1"},
                     {Instal("CodEsta"), Instal("IP"), Instal("Estatus").ToString, Instal("EsServidor").ToString})
        ' The database server runs on this machine, so its name is the machine name.
        Assert.Equal(Environment.MachineName, NombreServSQL())
        ' A second registration adds no row, and Estatus moves from 0 to 1.
        InsertarRegInstal()
        Assert.Equal("1", MostrarInstal().Rows(0)("Estatus").ToString)
        Assert.Equal(1, MostrarInstal().Rows.Count)
    End Sub

    <Fact>
    Public Sub EmpresaYCadenaDeConexion()
        Assert.Equal("COMERCIAL EJEMPLO, C.A.", MostrarSWNOMPAR().Rows(0)("NOM_EMP"))
        Assert.Equal("KEY-DEMO-0001", VerCampoSWNOMPAR("LICKEY"))
        LlenarForm2("sa", Clave)
        ' CadConexDLL must rebuild exactly Cadena from the stored profile. The licence client and
        ' current company settings are filled at the same time.
        InsertarRegConex()
        Assert.Equal(Cadena, CadConexDLL())
        Assert.Equal("DEMO-0001-2026", Global.Recibos.My.Settings.LicenSaintClient)
        Assert.Equal("Empresa de Prueba", Global.Recibos.My.Settings.EmpAct)
    End Sub

    <Fact>
    Public Sub ClaveErradaDaElErrorDeLogin()
        ' Only the password is changed, so the failure comes from login and not from reaching the
        ' server.
        ConxSQL = Cadena.Replace(Clave, "mala")
        Dim Abierta As Boolean = True
        Dim Textos As List(Of String) = Cerrando(Sub() Abierta = Conexion())
        Assert.False(Abierta)
        Assert.Contains(Textos, Function(T) T.StartsWith("Login failed for user 'sa'."))
    End Sub
End Class
