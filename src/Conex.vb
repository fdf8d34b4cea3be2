' Keeps a local, encrypted, pipe-separated table of SQL Server connections in a file under
' Directorio, and runs setup and lookup commands against the database of the active connection.
' The file holds a header line of column names and then one line per connection, each field passed
' through Encriptar. MostrarConexiones reads it into a DataTable, the editing methods change that
' table, and GuardarTablaEnTxT writes it back. CadConexDLL picks the row whose Status is "1",
' builds its connection string and stores it in ConxSQL and the settings. Every database method
' then opens the shared cnn through Conexion and closes it in its Finally block.
Imports System.IO
Imports Newtonsoft.Json

Module Conex
    ''' <summary>
    ''' Shared command object, replaced on each call by MostrarInstal and MostrarSWNOMPAR.
    ''' </summary>
    Public cmd As New SqlClient.SqlCommand
    ''' <summary>
    ''' Shared connection: Conexion swaps in a new instance on every call, and each database method
    ''' closes it in Finally, so a method must not call another database method while it holds cnn
    ''' open.
    ''' </summary>
    Public cnn As New SqlClient.SqlConnection
    ''' <summary>
    ''' Starts from the saved setting; CadConexDLL overwrites it, and the next Conexion call uses
    ''' the new value.
    ''' </summary>
    Public ConxSQL As String = My.Settings.ConxSQL
    Public conx As String
    Public Directorio As String = "C:/SOLDANEX"
    ''' <summary>
    ''' Connection file that MostrarConexiones reads and GuardarTablaEnTxT and
    ''' CrearDirectorioConexiones write.
    ''' </summary>
    Public Dir_ConexApp As String = Directorio & "/ConexAppNom.dll"
    Public PaisAct As String
    ''' <summary>
    ''' At most the first 10 characters of the machine name, trimmed, which fits the VARCHAR(10)
    ''' CodEsta column that InsertarRegInstal and MostrarInstal use.
    ''' </summary>
    Public Estacion As String = Trim(Mid(My.Computer.Name, 1, 10))
    Public IdVersion As String
    Public VerGPago As String
    Public Txt_Conex As String
    Public Dir_LogoEmp As String = IO.Path.Combine(Application.StartupPath, "Logo Empresa.jpg")
    ''' <summary>
    ''' Opens a fresh connection from ConxSQL and returns True, or shows the error and returns
    ''' False. The callers in this module ignore the result, so a failed open comes back to them
    ''' later as an error from executing their command.
    ''' </summary>
    Function Conexion()

        Try
            cnn = New SqlClient.SqlConnection(ConxSQL)
            cnn.Open()
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sin conexión a base de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    Sub CrearTablaParametros()
        ' Drops the dots from the version so it fits an INT column, for example "1.2.3" becomes
        ' 123. This conversion runs before any Try, so a value that doesn't convert throws to the
        ' caller.
        Dim IdVersionParam As Integer = Replace(IdVersion, ".", "")
        Conexion()
        Dim consulta As String
        ' Creates DMXPARAM only if it is absent, then upserts the 'REN' row. An existing row gets
        ' only its IdVersion updated, which keeps its Serial and FechaI. A new row gets the
        ' serial, the version and the current server time.
        consulta = "IF OBJECT_ID (N'dbo.DMXPARAM', N'U') IS NULL
                 BEGIN
                 CREATE TABLE DMXPARAM(
				 App VARCHAR(60) PRIMARY KEY NOT NULL,
				 Serial VARCHAR(40),
				 IdVersion INT,
				 FechaI DATETIME);
				 END;
				 MERGE DMXPARAM
                 USING (SELECT 'REN' AS App) AS SRC ON SRC.App = DMXPARAM.App
                 WHEN MATCHED THEN
                 UPDATE SET IdVersion = @IdVersion
                 WHEN NOT MATCHED THEN
                 INSERT (App,Serial,IdVersion,FechaI) VALUES ('REN',@Serial,@IdVersion,GETDATE());"

        Dim sqlCcta As New SqlClient.SqlCommand(consulta, cnn)
        sqlCcta.Parameters.AddWithValue("@IdVersion", IdVersionParam)
        ' A Nothing serial setting is sent as an empty string, because AddWithValue with Nothing
        ' would leave the parameter without a value.
        sqlCcta.Parameters.AddWithValue("@Serial", If(My.Settings.Serial, ""))

        Try
            sqlCcta.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Tabla de parametros", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Seeds the connection file with only the encrypted header when the file does not yet exist,
    ''' so that MostrarConexiones can build the columns from an otherwise empty file.
    ''' </summary>
    Sub CrearDirectorioConexiones()
        Dim C = "|"
        Try
            My.Computer.FileSystem.CreateDirectory(Directorio)
            ' The nine column names, in the order that every later row is written and read.
            Dim result() As String = Split("Descrip|DesIstan|DesBD|Usuario|Pass|CadConex|Pais|App|Status", "|")
            If Not File.Exists(Dir_ConexApp) Then
                Dim Crear As New StreamWriter(Dir_ConexApp)
                Dim TotalCols = result.Count - 1
                For i As Integer = 0 To result.Count - 1
                    ' The separator goes after every field except the last. With 9 names,
                    ' TotalCols is 8, and the ninth name is written with no trailing "|" and no
                    ' newline.
                    If i = TotalCols Then C = ""
                    Crear.Write(Encriptar(result(i)) & C)
                Next
                Crear.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al crear directorio de conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sets Status to "0" on every REN row that has "1", then saves. CambiarStatusConexActual and
    ''' InsertarRegConex call it first, then read the file again to mark their own row active.
    ''' </summary>
    Sub ModificarStatus()


        Try
            Dim TablConex As DataTable = MostrarConexiones()
            Dim Col As Integer = 0
            Dim columE As DataColumn
            ' Finds the position of the Status column by name so SetField can use the index.
            For Each columE In TablConex.Columns
                If columE.ColumnName = "Status" Then
                    Col = TablConex.Columns.IndexOf(columE)
                End If
            Next
            Dim fila As DataRow
            ' Status is stored as text, so the filter compares with the string '1'.
            For Each fila In TablConex.Select("Status='1' AND App='REN'")
                fila.SetField(Col, "0")
            Next
            GuardarTablaEnTxT(TablConex)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al modificar Status de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' After clearing every active REN row, marks the REN rows whose stored connection string
    ''' equals Cadena as active. The match is exact text, so Cadena must be built in the same format
    ''' as InsertarRegConex and CadConexDLL use.
    ''' </summary>
    Sub CambiarStatusConexActual(ByRef Cadena As String)
        ModificarStatus()
        Try
            Dim TablConex As DataTable = MostrarConexiones()
            Dim Col As Integer = 0
            Dim columE As DataColumn
            For Each columE In TablConex.Columns
                If columE.ColumnName = "Status" Then
                    Col = TablConex.Columns.IndexOf(columE)
                End If
            Next
            Dim fila As DataRow
            ' Doubling single quotes keeps the connection string a single literal inside the
            ' filter expression.
            For Each fila In TablConex.Select("CadConex='" & Replace(Cadena, "'", "''") & "' AND App='REN'")
                fila.SetField(Col, "1")
            Next
            GuardarTablaEnTxT(TablConex)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al cambiar status conexion", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the connection typed into Form2 as the active REN entry. It updates the row with the
    ''' same connection string, or adds a new row when there is none.
    ''' </summary>
    Sub InsertarRegConex()
        ModificarStatus()
        Try
            Dim TablConex As DataTable = MostrarConexiones()
            ' For instance "SRV", "DB", "u1" and "p1" give "Data Source=SRV; initial catalog = DB;
            ' user id =u1; password =p1". Any difference in a field, even in spacing, creates a
            ' separate row.
            Dim CadenaCon = "Data Source=" & Form2.TextBox1.Text & "; initial catalog = " & Form2.TextBox2.Text & "; user id =" & Form2.TextBox3.Text & "; password =" & Form2.TextBox4.Text
            Dim Existe = 0
            Dim Posicion = 0
            For i As Integer = 0 To TablConex.Rows.Count - 1
                Dim Fila = TablConex.Rows(i)
                ' Only the first match is taken, so any later duplicates of the same string are
                ' left alone.
                If CStr(Fila("CadConex")) = CadenaCon And CStr(Fila("App")) = "REN" Then
                    Existe = 1
                    Posicion = i
                    Exit For
                End If
            Next

            ' The found row already holds CadenaCon, so that field is not rewritten. Every other
            ' field is refreshed from the form.
            If Existe > 0 Then
                Dim FilaGuardado = TablConex.Rows(Posicion)
                FilaGuardado("Descrip") = Form2.TextBox5.Text
                FilaGuardado("DesIstan") = Form2.TextBox1.Text
                FilaGuardado("DesBD") = Form2.TextBox2.Text
                FilaGuardado("Usuario") = Form2.TextBox3.Text
                FilaGuardado("Pass") = Form2.TextBox4.Text
                FilaGuardado("Pais") = Form2.ComboBox1.Text
                FilaGuardado("App") = "REN"
                FilaGuardado("Status") = "1"
            Else
                Dim FilaNueva = TablConex.NewRow
                FilaNueva("Descrip") = Form2.TextBox5.Text
                FilaNueva("DesIstan") = Form2.TextBox1.Text
                FilaNueva("DesBD") = Form2.TextBox2.Text
                FilaNueva("Usuario") = Form2.TextBox3.Text
                FilaNueva("Pass") = Form2.TextBox4.Text
                FilaNueva("CadConex") = CadenaCon
                FilaNueva("Pais") = Form2.ComboBox1.Text
                FilaNueva("App") = "REN"
                FilaNueva("Status") = "1"
                TablConex.Rows.Add(FilaNueva)
            End If
            GuardarTablaEnTxT(TablConex)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al insertar registro de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the whole file from the table. It writes the header, then every row but the last
    ''' followed by a newline, and then the last row with no newline. Because there is no trailing
    ''' newline, MostrarConexiones does not read an extra empty row. A table with no rows writes
    ''' nothing and leaves the file as it was.
    ''' </summary>
    Sub GuardarTablaEnTxT(ByRef DataTable As DataTable)

        Try
            If DataTable.Rows.Count > 0 Then
                Using Escribir As New StreamWriter(Dir_ConexApp)
                    For i As Integer = 0 To DataTable.Columns.Count - 2
                        Escribir.Write(Encriptar(DataTable.Columns(i).ColumnName) & "|")
                    Next
                    Escribir.Write(Encriptar(DataTable.Columns(DataTable.Columns.Count - 1).ColumnName) & Environment.NewLine)

                    For i As Integer = 0 To DataTable.Rows.Count - 2
                        For j As Integer = 0 To DataTable.Columns.Count - 2
                            Escribir.Write(Encriptar(DataTable.Rows(i)(j).ToString) & "|")
                        Next
                        Escribir.Write(Encriptar(DataTable.Rows(i)(DataTable.Columns.Count - 1).ToString) & Environment.NewLine)
                    Next
                    For j As Integer = 0 To DataTable.Columns.Count - 2
                        Escribir.Write(Encriptar(DataTable.Rows(DataTable.Rows.Count - 1)(j).ToString) & "|")
                    Next
                    Escribir.Write(Encriptar(DataTable.Rows(DataTable.Rows.Count - 1)(DataTable.Columns.Count - 1).ToString))
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al guardar Tabla en TxT_Conex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the current version without its dots, for example "1.2.3" is sent as the text "123"
    ''' for the INT column.
    ''' </summary>
    Sub CambiarVersion()
        Conexion()
        Dim consulta As String
        Dim IdVersionBD As String = Replace(IdVersion, ".", "")
        consulta = "UPDATE DMXPARAM SET IdVersion=@IdVersion WHERE App='REN'"

        Dim sqlCcta As New SqlClient.SqlCommand(consulta, cnn)
        sqlCcta.Parameters.AddWithValue("@IdVersion", If(IdVersionBD, ""))

        Try
            sqlCcta.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al guardar versión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the version number minus one, for example "1.2.3" stores 122. A later comparison with
    ''' the current version can then see the stored version as older.
    ''' </summary>
    Sub ResetVersion()
        Conexion()
        Dim consulta As String
        Dim IdVersionBD As Integer = Replace(IdVersion, ".", "")
        consulta = "UPDATE DMXPARAM SET IdVersion=@IdVersion WHERE App='REN'"

        Dim sqlCcta As New SqlClient.SqlCommand(consulta, cnn)
        sqlCcta.Parameters.AddWithValue("@IdVersion", IdVersionBD - 1)

        Try
            sqlCcta.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al hacer reset versión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is missing or on any error. Each line after the header becomes
    ''' a row of string columns after Desencriptar. A line with fewer fields leaves the remaining
    ''' columns empty, and a line with more fields than the header raises the error caught below.
    ''' </summary>
    Function MostrarConexiones() As DataTable
        Try
            Dim contenido As String = String.Empty
            Dim tabla As New DataTable()
            If File.Exists(Dir_ConexApp) Then
                contenido = File.ReadAllText(Dir_ConexApp)
            Else
                Return Nothing
            End If
            ' Splits on Environment.NewLine, which is the separator GuardarTablaEnTxT writes
            ' between lines.
            Dim lineas As String() = contenido.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            Dim encabezado As String = lineas(0)
            For i = 0 To encabezado.Split(New Char() {"|"c}).Length - 1
                Dim columna As String = Desencriptar(encabezado.Split(New Char() {"|"c})(i))
                tabla.Columns.Add(columna)
            Next
            For i As Integer = 1 To lineas.Length - 1
                Dim fila As DataRow = tabla.NewRow()
                For j As Integer = 0 To lineas(i).Split(New Char() {"|"c}).Length - 1
                    If j <= tabla.Columns.Count - 1 Then
                        fila(j) = Desencriptar(lineas(i).Split(New Char() {"|"c})(j))
                    Else
                        Throw New Exception("El número de columnas en fila " & i & "es mayor que la cantidad de columnas en el encabezado.")
                    End If
                Next
                tabla.Rows.Add(fila)
            Next
            Return tabla
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a copy holding only the REN rows. When the file can't be read, data is Nothing and
    ''' the resulting error is caught here.
    ''' </summary>
    Function MostrarConexionesAPP() As DataTable
        Try
            Dim data As DataTable = MostrarConexiones()
            Dim DV As DataView

            DV = New DataView(data)
            DV.RowFilter = "App='REN'"

            Return DV.ToTable
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar conexión activa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the REN rows whose connection string equals Cadena_F exactly, as a separate copied
    ''' table.
    ''' </summary>
    Function MostrarConeXActiva(ByVal Cadena_F As String) As DataTable
        Try
            Dim data As DataTable = MostrarConexiones()
            Dim DV As DataView

            DV = New DataView(data)
            DV.RowFilter = "CadConex ='" & Replace(Cadena_F, "'", "''") & "' AND App='REN'"

            Return DV.ToTable
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar conexión activa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the active REN rows. CadConexDLL uses only the first of them.
    ''' </summary>
    Function MostrarConexEstatus1() As DataTable
        Try
            Dim data As DataTable = MostrarConexiones()
            Dim DV As DataView

            DV = New DataView(data)
            DV.RowFilter = "Status ='1' AND App='REN'"

            Return DV.ToTable
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar conexión activa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Renames the description of every REN row whose instance and database match Form2's first two
    ''' boxes. The user and password are not part of the match.
    ''' </summary>
    Sub ModificarEmpConex()


        Try
            Dim TablConex As DataTable = MostrarConexiones()
            Dim Col As Integer = 0
            Dim columE As DataColumn
            For Each columE In TablConex.Columns
                If columE.ColumnName = "Descrip" Then
                    Col = TablConex.Columns.IndexOf(columE)
                End If
            Next
            Dim fila As DataRow
            For Each fila In TablConex.Select("DesIstan='" & Replace(Form2.TextBox1.Text, "'", "''") & "' AND DesBD='" & Replace(Form2.TextBox2.Text, "'", "''") & "' AND App='REN'")
                fila.SetField(Col, Form2.TextBox5.Text)
            Next
            GuardarTablaEnTxT(TablConex)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al modificar Nombre de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Creates RENINSTAL only when absent. An existing table is left unchanged, even if its columns
    ''' differ.
    ''' </summary>
    Sub CrearTablaInstalaciones()
        Conexion()
        Dim consulta As String
        consulta = "IF OBJECT_ID (N'dbo.RENINSTAL', N'U') IS NULL
                 CREATE TABLE RENINSTAL(
                 CodPC INT IDENTITY(1,1) PRIMARY KEY NOT NULL, 
                 CodEsta VARCHAR(10), 
                 IP VARCHAR(20),
				 EsServidor INT,
                 Estatus INT)"
        Dim sqlCcta As New SqlClient.SqlCommand(consulta, cnn)

        Try
            sqlCcta.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Tabla de RENInstal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Asks SQL Server for the name of the machine it runs on. It returns "" when no row comes back
    ''' and Nothing on error, and its Finally closes the shared cnn.
    ''' </summary>
    Function NombreServSQL() As String
        Try
            Conexion()
            Dim Nombre = ""
            Dim consulta2 As String = "SELECT SERVERPROPERTY('MachineName') AS Servidor"
            Dim sqlCcta2 As New SqlClient.SqlCommand(consulta2, cnn)
            Dim Data As SqlClient.SqlDataReader
            Data = sqlCcta2.ExecuteReader
            If Data.Read Then
                Nombre = Data.Item("Servidor").ToString
            End If
            Return Nombre

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error comprobando nombre de servidor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Function

    Sub InsertarRegInstal()
        ' Runs before Conexion because NombreServSQL opens and closes cnn itself. Called after
        ' Conexion, it would leave this command with a closed connection.
        Dim NomServ As String = NombreServSQL()
        Conexion()
        Dim consulta As String
        ' Marks the station as the server when its name equals the server's machine name. A
        ' station already listed has its IP refreshed, its Estatus set to 1 and the server flag
        ' set again. A new station is inserted with Estatus 0.
        consulta = "
				  DECLARE @NOMSERV AS VARCHAR(40)
				  DECLARE @NOMESTA AS VARCHAR(40)
				  DECLARE @ESSERVID AS VARCHAR(1)
				  SET @NOMESTA= @Estacion
				  SET @NOMSERV= @NomServidor
				  IF @NOMSERV=@NOMESTA 
				  BEGIN
				  SET @ESSERVID='1'
				  END
				  ELSE
				  BEGIN
				  SET @ESSERVID='0'
				  END;
                  MERGE RENInstal
                  USING (SELECT @NOMESTA AS CodEsta) AS SRC ON SRC.CodEsta = RENInstal.CodEsta
                  WHEN MATCHED THEN
                  UPDATE SET IP = @IP, Estatus = '1', EsServidor=@ESSERVID
                  WHEN NOT MATCHED THEN
                  INSERT (CodEsta,IP,EsServidor,Estatus) VALUES (@NOMESTA,@IP,@ESSERVID,'0');"
        Dim sqlCcta As New SqlClient.SqlCommand(consulta, cnn)
        sqlCcta.Parameters.AddWithValue("@Estacion", If(Estacion, ""))
        ' Cut as Estacion is, so the server's own station is found to be the server.
        sqlCcta.Parameters.AddWithValue("@NomServidor", Trim(Mid(If(NomServ, ""), 1, 10)))
        sqlCcta.Parameters.AddWithValue("@IP", If(MiIp(), ""))

        Try
            sqlCcta.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Insertar Instalación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Reads the RENInstal rows of this station, using the shared cmd and cnn.
    ''' </summary>
    Function MostrarInstal() As DataTable
        Try
            Conexion()
            cmd = New SqlClient.SqlCommand("SELECT * FROM RENInstal WHERE CodEsta=@CodEsta")
            cmd.Parameters.AddWithValue("@CodEsta", If(Estacion, ""))
            cmd.Connection = cnn
            If cmd.ExecuteNonQuery Then
                Using dt = New DataTable
                    Using da = New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar Instal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Reads all of SWNOMPAR through the shared cmd and cnn.
    ''' </summary>
    Function MostrarSWNOMPAR() As DataTable
        Try
            Conexion()
            cmd = New SqlClient.SqlCommand("SELECT * FROM SWNOMPAR")
            cmd.Connection = cnn
            If cmd.ExecuteNonQuery Then
                Using dt = New DataTable
                    Using da = New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar SWNOMPAR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the named column from the first SWNOMPAR row, or "" when the table has no rows. An
    ''' unknown column name or a value that won't convert to String is caught and gives Nothing.
    ''' </summary>
    Function VerCampoSWNOMPAR(ByRef Nombre_Campo As String) As String
        Conexion()
        Dim Lic = ""
        Dim consulta2 As String = "SELECT * FROM SWNOMPAR"
        Dim sqlCcta2 As New SqlClient.SqlCommand(consulta2, cnn)
        Try
            Dim Data As SqlClient.SqlDataReader
            Data = sqlCcta2.ExecuteReader
            If Data.Read Then
                Lic = Data.Item(Nombre_Campo)
            End If
            Return Lic
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al consultar campo SWNOMPAR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Derives the active connection string from the first active REN row and checks that its
    ''' server answers with a SWNOMPAR row. If so, it stores the string in ConxSQL and the settings.
    ''' If not, Nothing is stored and returned. The row's description and country are saved to the
    ''' settings on the way.
    ''' </summary>
    Function CadConexDLL() As String
        Dim CadenaNom = ""
        Dim Licen = ""
        Try

            If File.Exists(Dir_ConexApp) Then
                Dim Tabla = MostrarConexEstatus1()
                If Tabla.Rows.Count = 0 Then
                    CadenaNom = Nothing
                Else
                    Dim DesIsta_F = Tabla.Rows(0)("DesIstan").ToString
                    Dim DesBD_F = Tabla.Rows(0)("DesBD").ToString
                    Dim Usuario_F = Tabla.Rows(0)("Usuario").ToString
                    Dim Clave_F = Tabla.Rows(0)("Pass").ToString
                    Dim Desc As String = Tabla.Rows(0)("Descrip").ToString
                    Dim Pais As String = Tabla.Rows(0)("Pais").ToString
                    My.Settings.EmpAct = Desc
                    My.Settings.PaisAct = Pais
                    PaisAct = Pais
                    My.Settings.Save()
                    CadenaNom = "Data Source=" & DesIsta_F & "; initial catalog = " & DesBD_F & "; user id =" & Usuario_F & "; password =" & Clave_F

                    ' Uses its own connection rather than the shared cnn, because ConxSQL is only
                    ' replaced further down.
                    Dim conn As New SqlClient.SqlConnection
                    conn.ConnectionString = CadenaNom
                    conn.Open()

                    ' Switches to SWNOMMSSQL and reads SWNOMPAR only when RENCNX exists. Otherwise
                    ' no rows come back, Read is False, and the string is discarded.
                    Dim consulta2 As String = "USE SWNOMMSSQL
                                         IF OBJECT_ID (N'dbo.RENCNX', N'U') IS NOT NULL
                                         SELECT * FROM SWNOMPAR"
                    Dim sqlCcta2 As New SqlClient.SqlCommand(consulta2, conn)
                    Dim Data As SqlClient.SqlDataReader
                    Data = sqlCcta2.ExecuteReader
                    If Data.Read Then
                        ' The license serial from the first row, saved to the settings together
                        ' with the string.
                        Licen = Data.Item("LICSERIAL").ToString

                    Else
                        CadenaNom = Nothing
                    End If
                    conn.Close()
                End If
            Else
                CadenaNom = Nothing
            End If

            ' Every path that reaches here stores its result, including Nothing, so later Conexion
            ' calls use whatever this method found. On an exception the earlier values stay in
            ' place.
            ConxSQL = CadenaNom
            My.Settings.ConxSQL = CadenaNom
            My.Settings.LicenSaintClient = Licen
            My.Settings.Save()
            Return CadenaNom

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Actualizando Cadena Conex.dll", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try


    End Function


End Module
