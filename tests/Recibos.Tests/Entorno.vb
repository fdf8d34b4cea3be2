Imports Recibos

''' <summary>
''' Points the program at the stand-ins of stubs/ (started by stubs/start) and at a profiles file
''' of the tests' own.
''' </summary>
Module Entorno
    Public Const Clave As String = "Recibos2026"
    Public Const Cadena As String = "Data Source=127.0.0.1; initial catalog = SWNOMMSSQL; user id =sa; password =" & Clave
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
        Conex.Directorio = IO.Path.Combine(IO.Path.GetTempPath, "RecibosPruebas")
        Conex.Dir_ConexApp = IO.Path.Combine(Conex.Directorio, "ConexAppNom.dll")
        If IO.File.Exists(Conex.Dir_ConexApp) Then IO.File.Delete(Conex.Dir_ConexApp)
        CrearDirectorios()
        Conex.ConxSQL = Cadena
        Conex.IdVersion = "1.0.2"
        Conex.VerGPago = "8.6.0"
    End Sub

    ''' <summary>
    ''' Fills the connection screen's fields as a user would.
    ''' </summary>
    Sub LlenarForm2(ByVal Usuario As String, ByVal Pass As String, Optional ByVal Empresa As String = "Empresa de Prueba")
        With Global.Recibos.My.MyProject.Forms.Form2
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
