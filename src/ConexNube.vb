' Keeps one shared MySQL connection for a remote database and uses it to look up, register and
' update a client and its product licence. Every query method first calls ConexMysql, which
' replaces cnnMysql with a freshly opened connection, then runs a parameterized command and closes
' the connection in Finally. The client and licence routines check for an existing row by count
' and then choose INSERT or UPDATE. InsertarRegConexNube saves the licence serial to
' My.Settings.LicenSaintClient, and VerCampoProdNube and UpdateUltValidac later use that saved
' value together with My.Settings.Serial to find the same DMXREGPROD row.
Imports MySql.Data.MySqlClient
Module ConexNube
    Public Conectado As Boolean
    ''' <summary>
    ''' Each ConexMysql call replaces this object with a new one, and each method below closes it in
    ''' Finally, so the next call always starts from a closed connection.
    ''' </summary>
    Public cnnMysql As New MySqlConnection
    ''' <summary>
    ''' Only MostrarClieNube uses this shared command; the other methods build a local command.
    ''' </summary>
    Public CmdMysql As New MySqlCommand
    ''' <summary>
    ''' Set to 1 after a successful open and 0 after a failure, matching ConexMysql's Boolean
    ''' result.
    ''' </summary>
    Public Conectado1 As Integer
    ''' <summary>
    ''' Callers below ignore the result. When the open fails, their next command throws on the
    ''' unopened connection, and that caller's own Catch handles it.
    ''' </summary>
    Public Function ConexMysql() As Boolean
        Try
            cnnMysql = New MySqlConnection("server=db.nube.example; Database=nube_applic; user id=nube_appuser; password=YOUR_DB_PASSWORD; port=3306;")
            cnnMysql.Open()
            Conectado1 = 1
            Return True
        Catch ex As Exception
            Conectado1 = 0
            ' Swaps the server, database, user and password text in the exception message for
            ' generic labels, so the dialog does not show connection details.
            MessageBox.Show(Replace(Replace(Replace(Replace(ex.Message, "db.nube.example", "Servidor_Web"), "nube_applic", "Base_Datos"), "nube_appuser", "Usuario"),
                "YOUR_DB_PASSWORD", "Password"), "Alerta de Conexión a la Nube", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the matching client row only when the client is flagged EsCanal=1 and Status=1. It
    ''' returns Nothing when no row matches or on any error, and it moves Form2.ProgressBar2 through
    ''' fixed steps from 10 to 100.
    ''' </summary>
    Public Function MostrarClieNube(ID_Client_F As String) As DataTable
        Form2.ProgressBar2.Maximum = 100
        Form2.ProgressBar2.Minimum = 0
        Try
            Form2.ProgressBar2.Visible = True
            Form2.ProgressBar2.Value = 10
            ConexMysql()
            Form2.ProgressBar2.Value = 20
            CmdMysql = New MySqlCommand("SELECT * FROM DMXCLIENT WHERE ID_Client=@ID_Client AND EsCanal=1 AND Status=1")
            CmdMysql.Parameters.AddWithValue("@ID_Client", ID_Client_F)
            CmdMysql.Connection = cnnMysql
            ' ExecuteScalar gives Nothing when no row matches.
            Dim ExisteCliente As Integer = If(CmdMysql.ExecuteScalar Is Nothing, 0, 1)
            ' The command runs twice: ExecuteScalar only tests that a row exists, and the adapter
            ' then runs the same SELECT again to fill the table.
            If ExisteCliente <> 0 Then
                Form2.ProgressBar2.Value = 40
                Using dt As New DataTable()
                    Form2.ProgressBar2.Value = 60
                    Using da As New MySqlDataAdapter(CmdMysql)
                        da.Fill(dt)
                        Form2.ProgressBar2.Value = 100
                        Form2.ProgressBar2.Visible = False
                        Return dt
                    End Using
                End Using
            End If
            Form2.ProgressBar2.Visible = False
            Return Nothing
        Catch ex As Exception
            Form2.ProgressBar2.Visible = False
            Return Nothing
        Finally
            ' Finally also runs after the Return statements above, so the connection is closed on
            ' every path out of the method.
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Campo is a column name in DMXREGPROD. The row is found by the saved LicenSaintClient and
    ''' Serial settings, so InsertarRegConexNube must have run first. It returns "" when no row
    ''' matches, and Nothing after showing a message on any error, such as a column name that does
    ''' not exist.
    ''' </summary>
    Public Function VerCampoProdNube(ByRef Campo As String) As String
        ConexMysql()
        Dim Valor As String = ""
        Dim LicenSaint As String = My.Settings.LicenSaintClient
        Dim Serial As String = My.Settings.Serial
        Dim SQLString = "SELECT * FROM DMXREGPROD WHERE LicenSaint = @LicenSaint AND SeriProd=@SeriProd"
        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        Cmd.Parameters.AddWithValue("@LicenSaint", LicenSaint)
        Cmd.Parameters.AddWithValue("@SeriProd", Serial)
        Try
            Dim dr As MySqlDataReader = Cmd.ExecuteReader()
            If dr.Read = True Then
                Valor = dr(Campo).ToString()
            End If
            Return Valor
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al ver campo en nube", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' The licence serial here comes from the first row of Conex.MostrarSWNOMPAR, not from the
    ''' saved setting. The count is aliased as ID and returned as text, for example "0" or "1", or
    ''' Nothing on error.
    ''' </summary>
    Public Function ExisteReg() As String
        ConexMysql()
        Dim LicenSaint As String = Conex.MostrarSWNOMPAR.Rows(0)("LICSERIAL").ToString
        Dim Serial As String = My.Settings.Serial
        Dim SQLString = "SELECT COUNT(ID) ID FROM DMXREGPROD WHERE LicenSaint = @LicenSaint AND SeriProd=@SeriProd"
        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        Cmd.Parameters.AddWithValue("@LicenSaint", LicenSaint)
        Cmd.Parameters.AddWithValue("@SeriProd", Serial)
        Try
            Dim dr As MySqlDataReader = Cmd.ExecuteReader()
            Dim ID As String = ""
            ' COUNT always yields exactly one row, so Read succeeds whenever the query itself
            ' runs.
            If dr.Read = True Then
                ID = dr("ID")
            End If
            Return ID
        Catch ex As Exception
            Return Nothing
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns how many DMXCLIENT rows have this ID. An error also returns 0, which makes
    ''' InsertarClienteNube choose INSERT.
    ''' </summary>
    Public Function ExisteCliente(ByRef LicSaint_F As String) As Integer
        ConexMysql()
        Dim ID_Client As Integer = 0
        Dim SQLString = "SELECT COUNT(ID_Client) ID_Client FROM DMXCLIENT WHERE ID_Client = @ID_Client"
        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        Cmd.Parameters.AddWithValue("@ID_Client", LicSaint_F)
        Try
            Dim dr As MySqlDataReader = Cmd.ExecuteReader()
            If dr.Read = True Then
                ID_Client = dr("ID_Client")
            End If
            Return ID_Client
        Catch ex As Exception
            Return 0
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Inserts or updates the DMXCLIENT row keyed by the licence serial. Its data comes from
    ''' Conex.MostrarSWNOMPAR, ApiSaintWeb fields and Form2 controls.
    ''' </summary>
    Public Sub InsertarClienteNube()
        Dim MostrarSWNOMPAR As DataTable = Conex.MostrarSWNOMPAR
        Dim LicenSaint As String = MostrarSWNOMPAR.Rows(0)("LICSERIAL").ToString
        Dim ExisteCli As Integer = ExisteCliente(LicenSaint)

        ' ExisteCliente closed the connection in its Finally, so it has to be opened again here.
        ConexMysql()
        Dim RIF As String = ApiSaintWeb.Api_Rif
        Dim Descrip As String = ApiSaintWeb.Api_DescripEmp
        Dim Direc As String = MostrarSWNOMPAR.Rows(0)("DIR_EMP").ToString
        ' A blank or single-space address falls back to the API address. An empty email falls back
        ' to the API email.
        If Direc = " " Or Direc = "" Then
            Direc = ApiSaintWeb.Api_DirecEmp
        End If
        Dim Telf As String = MostrarSWNOMPAR.Rows(0)("TEL_EMP").ToString
        Dim TelCel As String = ApiSaintWeb.Api_Telefono
        Dim Email As String = MostrarSWNOMPAR.Rows(0)("CORREOEMPRESA").ToString
        If Email = "" Then
            Email = ApiSaintWeb.Api_Email
        End If
        Dim Ciudad As String = MostrarSWNOMPAR.Rows(0)("CIU_EMP").ToString
        Dim Estado As String = MostrarSWNOMPAR.Rows(0)("EDO_EMP").ToString
        ' Country and representative are read from Form2's controls, so that form must already be
        ' filled in.
        Dim Pais As String = Form2.ComboBox1.Text
        Dim Represent As String = Form2.TextBox6.Text
        Dim SQLString As String
        Dim InsertarCliente = "INSERT INTO DMXCLIENT (ID_Client,IdFiscal,Descrip,Direc,Telf,TelCel,Email,Ciudad,Estado,Pais,Represent,FechaAct,EsCanal,Status)
                    VALUES (
				    @ID_Client,
                    @IdFiscal,
                    @Descrip,
                    @Direc,
                    @Telf,
                    @TelCel,
                    @Email,
                    @Ciudad,
                    @Estado,
                    @Pais,
                    @Represent,
                    NOW(),0,0);"
        Dim ActCliente = "UPDATE DMXCLIENT SET Descrip=@Descrip,Direc=@Direc,Ciudad=@Ciudad,Estado=@Estado,Pais=@Pais,Telf=@Telf,TelCel=@TelCel,Email=@Email,Represent=@Represent WHERE ID_Client = @ID_Client;"
        ' A count of 0 inserts the row with EsCanal=0 and Status=0. MostrarClieNube filters on
        ' both being 1, so it will not return a newly inserted client until those columns change.
        ' UPDATE leaves IdFiscal, FechaAct, EsCanal and Status as they were.
        If ExisteCli = 0 Then
            SQLString = InsertarCliente
        Else
            SQLString = ActCliente
        End If

        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        Cmd.Parameters.AddWithValue("@ID_Client", LicenSaint)
        Cmd.Parameters.AddWithValue("@IdFiscal", RIF)
        Cmd.Parameters.AddWithValue("@Descrip", Descrip)
        Cmd.Parameters.AddWithValue("@Direc", Direc)
        Cmd.Parameters.AddWithValue("@Telf", Telf)
        Cmd.Parameters.AddWithValue("@TelCel", TelCel)
        Cmd.Parameters.AddWithValue("@Email", Email)
        Cmd.Parameters.AddWithValue("@Ciudad", Ciudad)
        Cmd.Parameters.AddWithValue("@Estado", Estado)
        Cmd.Parameters.AddWithValue("@Pais", Pais)
        Cmd.Parameters.AddWithValue("@Represent", Represent)
        Try
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Insertar Cliente en nube", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' ExisteReg opens and closes its own connection, so it is called before ConexMysql here.
    ''' </summary>
    Public Sub InsertarRegConexNube()
        Dim ExisteRegistro As Integer = ExisteReg()
        ConexMysql()
        Dim MostrarSWNOMPAR As DataTable = Conex.MostrarSWNOMPAR
        Dim LicenSaint As String = MostrarSWNOMPAR.Rows(0)("LICSERIAL").ToString
        Dim KeySaint As String = MostrarSWNOMPAR.Rows(0)("LICKEY").ToString
        Dim ID_CanalValor As String = Conex.VerGPago
        ' MesCurso is a six-digit year followed by a two-digit month, from the local clock.
        Dim MesCursoValor As String = Format(Now, "yyyyMM")
        Dim ID_Client = LicenSaint
        ' Dots are removed from the version text before it is stored.
        Dim VersProd = Replace(Conex.IdVersion, ".", "")
        Dim EstacionValor As String = Form2.TextBox2.Text
        Dim SeriProd As String = My.Settings.Serial
        Dim RIF As String = Form2.TextBox6.Text
        Dim ConsultorValor As String = Form2.Label20.Text
        ' The serial is saved to settings so that VerCampoProdNube and UpdateUltValidac can find
        ' this row later.
        My.Settings.LicenSaintClient = LicenSaint
        My.Settings.Save()
        Dim SQLString As String
        Dim InsertarRegProd As String = "INSERT INTO DMXREGPROD (ID_Canal,ID_Client,Producto,VersProd,SeriProd,FechaInst,FechaIni,FechaFin,DiasLic,LicenSaint,
                    KeySaint,MesCurso,Estacion,Consultor,UltValidac) 
				    VALUES (
				    @ID_Canal,
                    @ID_Client,
                    'REN',
                    @VersProd,
                    @SeriProd,
                    NOW(),
                    NOW(),
                    ADDDATE(NOW(), INTERVAL 30 DAY),
                    30,
                    @LicenSaint,
                    @KeySaint,
                    @MesCurso,
                    @Estacion,
                    @Consultor,
                    NOW())"
        Dim ActRegProd As String = "UPDATE DMXREGPROD SET ID_Canal = @ID_Canal,ID_Client = @ID_Client, VersProd = @VersProd, 
                  MesCurso = @MesCurso, Estacion = @Estacion, Consultor = @Consultor
                  WHERE LicenSaint = @LicenSaint AND SeriProd=@SeriProd;"

        ' INSERT creates product 'REN' with a 30-day licence running from NOW() and sets
        ' UltValidac to NOW(). UPDATE leaves the dates, DiasLic and KeySaint unchanged and matches
        ' on licence serial plus product serial.
        If ExisteRegistro = 0 Then
            SQLString = InsertarRegProd
        Else
            SQLString = ActRegProd
        End If

        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        ' ID_Canal is bound to Form2.TextBox6 text, the same control InsertarClienteNube stores as
        ' Represent.
        Cmd.Parameters.AddWithValue("@ID_Canal", RIF)
        Cmd.Parameters.AddWithValue("@ID_Client", ID_Client)
        Cmd.Parameters.AddWithValue("@VersProd", VersProd)
        Cmd.Parameters.AddWithValue("@SeriProd", SeriProd)
        Cmd.Parameters.AddWithValue("@LicenSaint", LicenSaint)
        Cmd.Parameters.AddWithValue("@KeySaint", KeySaint)
        Cmd.Parameters.AddWithValue("@MesCurso", MesCursoValor)
        Cmd.Parameters.AddWithValue("@Estacion", EstacionValor)
        Cmd.Parameters.AddWithValue("@Consultor", ConsultorValor)
        Try
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Insertar Producto en nube", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Stamps the current server time as the last validation on the row keyed by the saved
    ''' settings. When no row matches, zero rows change and no error is raised. Failures show a
    ''' fixed message instead of the exception text.
    ''' </summary>
    Public Sub UpdateUltValidac()
        ConexMysql()
        Dim SQLString = "UPDATE DMXREGPROD SET UltValidac=NOW() WHERE SeriProd=@SeriProd AND LicenSaint= @LicenSaint"
        Dim Cmd As New MySqlCommand(SQLString, cnnMysql)
        Cmd.Parameters.AddWithValue("@SeriProd", My.Settings.Serial)
        Cmd.Parameters.AddWithValue("@LicenSaint", My.Settings.LicenSaintClient)
        Try
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error actualizando licencia en plataforma", "Error verificando registro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnnMysql.State = ConnectionState.Open Then
                cnnMysql.Close()
            End If
        End Try
    End Sub
End Module
