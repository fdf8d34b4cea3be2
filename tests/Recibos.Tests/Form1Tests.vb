Imports System.Reflection
Imports Recibos

''' <summary>
''' Form1's jobs, called as its handlers call them. The licence checks stay in force, so each test
''' begins behind them, where ValidarLog's last branch loads the grids.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test gets its own Form1.
    ''' </summary>
    Private ReadOnly Principal As New Form1

    Public Sub New()
        Preparar()
        ' The task table is created and emptied, so each test's queue starts empty.
        CrearTablaTareasPendientes()
        For Each Fila As DataRow In MostrarRENTAREAS().Rows
            BorrarTarea(Fila("CodTarea").ToString)
        Next
        ' Reading Handle creates the window without showing the form, so Form1_Load and its
        ' licence checks do not run.
        Dim Mango As IntPtr = Principal.Handle
        With Principal
            .CargarCheckGrid()
            .Prender()
            .CargarTiposNomina()
            .CargarComboTipoNom()
            .FiltrarMultiNom()
            .CargarMultiNom()
            .CargarDataMail()
        End With
        ' DTE is given the company row before any job that uses it runs.
        DTE = MostrarSWNOMPAR()
    End Sub

    Private Function Celdas(ByVal Grid As DataGridView, ByVal Columna As String) As String
        ' FormattedValue compares each cell as the grid shows it.
        Return String.Join(",", Grid.Rows.Cast(Of DataGridViewRow).Select(Function(F) F.Cells(Columna).FormattedValue.ToString))
    End Function

    ''' <summary>
    ''' Queues the employees of the open fortnightly run 3, all checked.
    ''' </summary>
    Private Sub CrearTareasQuincena()
        ' Checking CheckBox1 marks every employee of the current run, run 3 by default, before
        ' CrearTarea queues them.
        Principal.CheckBox1.Checked = True
        Principal.CrearTarea()
    End Sub

    Private Sub Pulsar(ByVal Manejador As String)
        ' Invokes a private handler by name, with the form as sender, the way a click would.
        GetType(Form1).GetMethod(Manejador, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Principal, {Principal, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub NominasSeFiltranPorTipoClaseEstatusYComodin()
        Assert.Equal("NOMINA DE EMPLEADOS", Principal.ComboBox1.Text)
        ' By default the employee type and open status show only run 3. RadioButton2 switches to
        ' runs 2 and 1. Class "2" leads to run 4.
        Assert.Equal("3", Celdas(Principal.MultiNom, "CODNOM"))
        Principal.RadioButton2.Checked = True
        Assert.Equal("2,1", Celdas(Principal.MultiNom, "CODNOM"))
        Principal.ComboBox2.SelectedValue = "2"
        Principal.FiltrarMultiNom()
        Assert.Equal("4", Celdas(Principal.MultiNom, "CODNOM"))
        Principal.RadioButton1.Checked = True
        ' The * wildcards let "*GOMEZ*" find run 5.
        Principal.TextBox1.Text = "*GOMEZ*"
        Principal.FiltrarMultiNom()
        Assert.Equal("5", Celdas(Principal.MultiNom, "CODNOM"))
        ' No run found: the employees' grid is emptied too.
        Principal.TextBox1.Text = "*NADIE"
        Principal.FiltrarMultiNom()
        Assert.Equal(0, Principal.MultiNom.Rows.Count)
        Assert.Equal(0, Principal.DataEmp.Rows.Count)
    End Sub

    <Fact>
    Public Sub NominaElegidaMuestraSusEmpleadosYSeleccionaTodos()
        Principal.RadioButton2.Checked = True
        ' Moving to the second row, run 1, sets Tareas.Descrip_Nom and loads that run's five
        ' employees.
        Principal.MultiNom.CurrentCell = Principal.MultiNom.Rows(1).Cells("CODNOM")
        Assert.Equal("NOMINA QUINCENAL DEL 01/01/2026 AL 15/01/2026", Tareas.Descrip_Nom)
        Assert.Equal("1,1,1,1,1", Celdas(Principal.DataEmp, "CODNOM"))
        ' CheckBox1 sets or clears Sel on every employee row.
        Principal.CheckBox1.Checked = True
        Assert.All(Principal.DataEmp.Rows.Cast(Of DataGridViewRow), Sub(F) Assert.True(CBool(F.Cells("Sel").Value)))
        Principal.CheckBox1.Checked = False
        Assert.All(Principal.DataEmp.Rows.Cast(Of DataGridViewRow), Sub(F) Assert.False(CBool(F.Cells("Sel").Value)))
    End Sub

    <Fact>
    Public Sub TareasSoloParaQuienTieneCorreoYNuncaDosVeces()
        CrearTareasQuincena()
        ' Only three tasks are queued; DatosTests shows that ficha 00004 has no e-mail. CheckBox1
        ' is cleared after queuing.
        Assert.Equal("00001,00002,00003", String.Join(",", Celdas(Principal.DataMail, "Ficha").Split(","c).OrderBy(Function(F) F)))
        Assert.Equal(Base, Principal.DataMail.Rows(0).Cells("DesBD").Value)
        Assert.False(Principal.CheckBox1.Checked)
        ' Queuing the same run again adds no task.
        CrearTareasQuincena()
        Assert.Equal(3, MostrarRENTAREAS().Rows.Count)
    End Sub

    <Fact>
    Public Sub EjecutarTodasEnviaLosRecibosYGuardaElLog()
        ConfigurarCorreo()
        CrearTareasQuincena()
        Dim Correos As Integer = Buzon.Length
        ' One second is taken off Now, so log files written during this test pass the time check
        ' below.
        Dim Inicio As Date = Now.AddSeconds(-1)
        ' On screen, as the user runs it; its Load holds the checks that these tests begin behind.
        GetType(Form).GetEvent("Load").RemoveEventHandler(Principal, [Delegate].CreateDelegate(GetType(EventHandler), Principal, "Form1_Load"))
        Principal.Show()
        Cerrando(Sub() Pulsar("Button3_Click"), "Todo")
        Do While Principal.BackgroundWorker1.IsBusy
            Application.DoEvents()
        Loop
        Assert.Equal("1,1,1", Celdas(Principal.DataMail, "Estatus"))
        Assert.All(MostrarRENTAREAS().Rows.Cast(Of DataRow), Sub(F) Assert.Equal({"1", "Envio de Correo Exitoso"}, {F("Estatus").ToString, F("Coment").ToString}))
        ' One message is sent per task, the PDF for ficha 00002 is saved under RecibosPago, and a
        ' log written during the test records the send.
        Assert.Equal(Correos + 3, Buzon.Length)
        Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "RecibosPago", "Nom_3_Ficha_00002.pdf")))
        Dim Logs = IO.Directory.GetFiles(IO.Path.Combine(Application.StartupPath, "LogTareas")).Where(Function(F) IO.File.GetLastWriteTime(F) >= Inicio)
        Assert.Contains(Logs, Function(F) IO.File.ReadAllText(F).Contains("Envio de Correo Exitoso a: luis.gomez@example.com"))
    End Sub

    <Fact>
    Public Sub TareaElegidaConCorreoFallidoQuedaEnErrorYLuegoSeEnvia()
        CrearTareasQuincena()
        Principal.DataMail.ClearSelection()
        ' Only the first row is selected, so EjecutarTareaUnica runs only that task.
        Principal.DataMail.Rows(0).Selected = True
        Dim Codigo As String = Principal.DataMail.Rows(0).Cells("CodTarea").Value.ToString
        ConfigurarCorreo(1)
        ' With port 1 the send fails: the task gets status 3 and a comment, and the other two stay
        ' at 0.
        Principal.EjecutarTareaUnica()
        Dim Tarea As DataRow = MostrarRENTAREAS().Select("CodTarea=" & Codigo)(0)
        Assert.Equal("3", Tarea("Estatus").ToString)
        Assert.NotEqual("", Tarea("Coment").ToString)
        Assert.Equal(2, MostrarRENTAREAS().Select("Estatus=0").Length)
        ConfigurarCorreo()
        Principal.EjecutarTareaUnica()
        ' The eighth and ninth columns are Estatus and Coment. The retry, with the mail folder
        ' reachable again, turns them into 1 and the success text.
        Assert.Equal("1 Envio de Correo Exitoso", String.Join(" ", MostrarRENTAREAS().Select("CodTarea=" & Codigo)(0).ItemArray.Skip(7).Take(2)))
    End Sub

    <Fact>
    Public Sub BorrarLaSeleccionadaYLuegoTodas()
        CrearTareasQuincena()
        Principal.DataMail.ClearSelection()
        Principal.DataMail.Rows(1).Selected = True
        Dim Ficha As String = Principal.DataMail.Rows(1).Cells("Ficha").Value.ToString
        Cerrando(Sub() Pulsar("Button4_Click"), "Selección")
        Assert.Equal(2, Principal.DataMail.Rows.Count)
        Assert.DoesNotContain(Ficha, Celdas(Principal.DataMail, "Ficha"))
        ' Closing the question without an answer deletes nothing.
        Cerrando(Sub() Pulsar("Button4_Click"))
        Assert.Equal(2, MostrarRENTAREAS().Rows.Count)
        Cerrando(Sub() Pulsar("Button4_Click"), "Todo")
        Assert.Equal(0, MostrarRENTAREAS().Rows.Count)
    End Sub
End Class
