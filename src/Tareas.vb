' Keeps a SQL Server table of pending tasks, RENTAREAS, which it can create if missing, list
' newest first, fill from a DataTable, delete from, and update by status or comment. Every method
' calls Conexion and then runs its commands on the shared connection cnn. Each method closes cnn
' in its Finally block, so no call leaves it open for the next. Errors never propagate: the first
' four methods show a dialog, and the last two return the error text as a string.
Imports System.Data.SqlClient

Module Tareas
    Public Descrip_Nom As String

    Public Sub CrearTablaTareasPendientes()
        Conexion()
        ' The IF OBJECT_ID guard makes repeated calls harmless: the table is created only once and
        ' existing rows are kept. FechaT is filled by the server with GETDATE.
        Dim sql As String = "USE SWNOMMSSQL
                 IF OBJECT_ID (N'dbo.RENTAREAS', N'U') IS NULL
                 BEGIN
                 CREATE TABLE RENTAREAS(
                 CodTarea INT IDENTITY (1, 1) PRIMARY KEY NOT NULL,
                 CodNom INT DEFAULT((0)) NOT NULL,
                 Ficha VARCHAR(20),
                 ApeNom VARCHAR(120),
                 Email VARCHAR(120),
				 DesBD VARCHAR(100),
                 Ruta1 VARCHAR(MAX),
                 Estatus INT DEFAULT((0)) NOT NULL,
                 Coment VARCHAR(MAX),
                 DesNom VARCHAR(150),
                 FechaT DATETIME DEFAULT((GETDATE())) NOT NULL,)
				 END;"
        Dim miComando As SqlCommand = New SqlCommand(sql, cnn)
        Try
            miComando.ExecuteNonQuery()
        Catch ex As Exception
            ' The error is only shown, not rethrown, so callers cannot tell that creation failed.
            MessageBox.Show(ex.Message, "Error al Crear Tabla TAREAS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub

    Public Function MostrarRENTAREAS() As DataTable
        Try
            Conexion()
            cmd = New SqlCommand("SELECT * FROM RENTAREAS ORDER BY CodTarea DESC")
            cmd.Connection = cnn
            ' For a SELECT, ExecuteNonQuery reports -1, so this test passes even for an empty
            ' table. The query runs once here and again in Fill.
            If cmd.ExecuteNonQuery <> 0 Then
                Using DT As New DataTable
                    Using SDA As New SqlDataAdapter(cmd)
                        SDA.Fill(DT)
                        Return DT
                    End Using
                End Using
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar tareas pendientes", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Callers must check for Nothing, which is returned on any error.
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Function

    Public Sub InsertarTarea(ByRef DT_F As DataTable)
        ' A Nothing or empty table returns before any connection is made.
        If DT_F Is Nothing OrElse DT_F.Rows.Count <= 0 Then Exit Sub
        Conexion()
        ' A row whose CodNom and Ficha already exist is skipped silently. For example, two
        ' incoming rows with CodNom 5 and Ficha "A1" give one insert and one no-op. FechaT is
        ' never taken from the DataTable.
        Dim sql As String = "SET DATEFORMAT YMD;
    IF NOT EXISTS(SELECT TOP 1 CodTarea FROM RENTAREAS WHERE CodNom=@CodNom AND Ficha=@Ficha)
        BEGIN
            INSERT INTO RENTAREAS(CodNom,Ficha,ApeNom,Email,DesBD,Ruta1,Estatus,Coment,DesNom,FechaT) 
                          VALUES (@CodNom,@Ficha,@ApeNom,@Email,@DesBD,@Ruta1,@Estatus,@Coment,@DesNom,GETDATE());
        END;"
        Dim miComando As SqlCommand = New SqlCommand(sql, cnn)
        Try
            Dim DR As DataRow
            For i As Integer = 0 To DT_F.Rows.Count - 1
                DR = DT_F.Rows(i)
                ' The same command is reused for every row, so the previous row's parameters must
                ' be cleared first.
                miComando.Parameters.Clear()
                ' Values go as strings, and a DBNull becomes "". SQL Server converts "" to 0 when
                ' it fills the INT columns CodNom and Estatus.
                miComando.Parameters.AddWithValue("@CodNom", DR("CodNom").ToString)
                miComando.Parameters.AddWithValue("@Ficha", DR("Ficha").ToString)
                miComando.Parameters.AddWithValue("@ApeNom", DR("ApeNom").ToString)
                miComando.Parameters.AddWithValue("@Email", DR("Email").ToString)
                miComando.Parameters.AddWithValue("@DesBD", DR("DesBD").ToString)
                miComando.Parameters.AddWithValue("@Ruta1", DR("Ruta1").ToString)
                miComando.Parameters.AddWithValue("@Estatus", DR("Estatus").ToString)
                miComando.Parameters.AddWithValue("@Coment", DR("Coment").ToString)
                miComando.Parameters.AddWithValue("@DesNom", DR("DesNom").ToString)
                miComando.ExecuteNonQuery()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al insertar tareas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Sub

    Public Sub BorrarTarea(ByRef CodTarea_F As String)
        Conexion()
        Dim sql As String = "DELETE FROM RENTAREAS WHERE CodTarea=@CodTarea;"
        Dim miComando As SqlCommand = New SqlCommand(sql, cnn)
        ' A Nothing code becomes "", which SQL Server compares as 0. Identity values start at 1,
        ' so no row is deleted.
        miComando.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            miComando.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al borrar tarea", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub

    Public Function CambiarStatusTarea(ByRef CodTarea_F As String, ByVal Estatus_F As String) As String
        Dim Mensaje As String
        Conexion()
        Dim sql As String = "UPDATE RENTAREAS SET Estatus=@Estatus WHERE CodTarea=@CodTarea;"
        Dim miComando As SqlCommand = New SqlCommand(sql, cnn)
        miComando.Parameters.AddWithValue("@Estatus", If(Estatus_F, ""))
        miComando.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            ' The status is written whatever its value; the mapping below only builds the message
            ' text.
            miComando.ExecuteNonQuery()
            Dim TextoEstatus As String = ""
            ' Codes 1 to 4 map to a label. Any other code, such as "7", still updates the row and
            ' yields "Estatus modificado a " with no label.
            If Estatus_F = "1" Then : TextoEstatus = "Realizado" : End If
            If Estatus_F = "2" Then : TextoEstatus = "Pendiente" : End If
            If Estatus_F = "3" Then : TextoEstatus = "Error" : End If
            If Estatus_F = "4" Then : TextoEstatus = "Enviando email" : End If
            Mensaje = "Estatus modificado a " & TextoEstatus
        Catch ex As Exception
            ' Failures come back as text rather than a dialog, so the caller decides how to show
            ' them.
            Mensaje = "Error al modificar estatus" & vbNewLine & ex.Message
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
        Return Mensaje
    End Function

    Public Function CambiarComentTarea(ByRef CodTarea_F As String, ByVal Comentario_F As String) As String
        Dim Mensaje As String
        Conexion()
        Dim sql As String = "UPDATE RENTAREAS SET Coment=@Coment WHERE CodTarea=@CodTarea;"
        Dim miComando As SqlCommand = New SqlCommand(sql, cnn)
        miComando.Parameters.AddWithValue("@Coment", If(Comentario_F, ""))
        miComando.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            miComando.ExecuteNonQuery()
            ' Success returns Nothing, so any non-Nothing result from this function is an error
            ' message.
            Mensaje = Nothing
        Catch ex As Exception
            Mensaje = "Error al modificar comentario" & vbNewLine & ex.Message
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
        Return Mensaje
    End Function

End Module
