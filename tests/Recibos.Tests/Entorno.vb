Imports MySql.Data.MySqlClient
Imports Recibos

''' <summary>
''' Points the program at the stand-ins of stubs/ (started by stubs/start); the profiles file is
''' the program's own.
''' </summary>
Module Entorno
    Public Const Clave As String = "Recibos2026"
    Public Const Cadena As String = "Data Source=127.0.0.1; initial catalog = SWNOMMSSQL; user id =sa; password =" & Clave
    Public Const Base As String = "SWNOMMSSQL000001"
    Public ReadOnly Repo As String = BuscarRepo()

    Private Function BuscarRepo() As String
        Dim Carpeta As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(Carpeta, "stubs"))
            Carpeta = IO.Path.GetDirectoryName(Carpeta.TrimEnd("/"c))
        Loop
        Return Carpeta
    End Function

    ''' <summary>
    ''' A new, empty profiles file and the sample company's connection.
    ''' </summary>
    Sub Preparar()
        If IO.File.Exists(Conex.Dir_ConexApp) Then IO.File.Delete(Conex.Dir_ConexApp)
        CrearDirectorios()
        ' The program reads back the file it has just made, or no job after Conexión can run.
        Assert.NotNull(MostrarConexiones())
        Conex.ConxSQL = Cadena
        Conex.Dir_LogoEmp = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logo Empresa.jpg")
        Conex.IdVersion = "1.0.2"
        Conex.VerGPago = "8.6.0"
    End Sub

    ''' <summary>
    ''' The tests' own look at the data, through the SQL Server stand-in.
    ''' </summary>
    Function Sql(ByVal Texto As String) As DataTable
        Dim Tabla As New DataTable
        Using Conn As New SqlClient.SqlConnection(Cadena)
            Conn.Open()
            Tabla.Load(New SqlClient.SqlCommand(Texto, Conn).ExecuteReader)
        End Using
        Return Tabla
    End Function

    ''' <summary>
    ''' The tests' own look at the cloud database; Valores are @p0, @p1...
    ''' </summary>
    Function Nube(ByVal Texto As String, ParamArray Valores() As Object) As DataTable
        Dim Tabla As New DataTable
        Using Conn As New MySqlConnection("server=db.nube.example; Database=nube_applic; user id=nube_appuser; password=YOUR_DB_PASSWORD; port=3306;")
            Dim Cmd As New MySqlCommand(Texto, Conn)
            For i As Integer = 0 To Valores.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Valores(i))
            Next
            Conn.Open()
            Tabla.Load(Cmd.ExecuteReader)
        End Using
        Return Tabla
    End Function

    ''' <summary>
    ''' The sample company's licence serial, with its cloud client and registration removed.
    ''' </summary>
    Function SinRegistro() As String
        Dim Serial As String = MostrarSWNOMPAR().Rows(0)("LICSERIAL").ToString
        Nube("DELETE FROM DMXCLIENT WHERE ID_Client=@p0", Serial)
        Nube("DELETE FROM DMXREGPROD WHERE LicenSaint=@p0", Serial)
        Return Serial
    End Function

    ''' <summary>
    ''' The e-mail settings of Form5 pointed at the SMTP sink, or at Puerto.
    ''' </summary>
    Sub ConfigurarCorreo(Optional ByVal Puerto As Integer = 2525)
        With Global.Recibos.My.Settings
            .EmailServidor = "127.0.0.1"
            .EmailPuerto = Puerto
            .EmailUsuario = ""
            .EmailSSL = False
            .EmailRemitente = "recibos@example.com"
        End With
    End Sub

    Function Buzon() As String()
        Return IO.Directory.GetFiles(IO.Path.Combine(Repo, "stubs", ".run", "mail", "new"))
    End Function

    Function Form2() As Form2
        Return Global.Recibos.My.MyProject.Forms.Form2
    End Function

    ''' <summary>
    ''' Fills the connection screen's fields as a user would.
    ''' </summary>
    Sub LlenarForm2(ByVal Usuario As String, ByVal Pass As String, Optional ByVal Empresa As String = "Empresa de Prueba")
        With Form2()
            .TextBox1.Text = "127.0.0.1"
            .TextBox2.Text = "SWNOMMSSQL"
            .TextBox3.Text = Usuario
            .TextBox4.Text = Pass
            .TextBox5.Text = Empresa
            .TextBox6.Text = "CANAL01"
            .ComboBox1.Text = "Venezuela"
        End With
    End Sub
End Module
