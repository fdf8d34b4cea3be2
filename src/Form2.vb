''' <summary>
''' Sistema > Conexión: the saved connection profiles and the one to save. A save that works
''' leaves BotonPres = "Guardar" for Form1.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' The grid is filled before the fields, which take the first row of MostrarConexEstatus1; with
    ''' no such row they keep their designer values.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MostrarPerfiles()
        Dim Activa As DataTable = MostrarConexEstatus1()
        If Activa IsNot Nothing AndAlso Activa.Rows.Count > 0 Then LlenarCampos(Activa.Rows(0))
    End Sub

    Sub MostrarPerfiles()
        DataGridView1.DataSource = MostrarConexionesAPP()
        ' Neither the password nor the connection string that holds it is shown.
        For Each Columna As String In {"Pass", "CadConex", "App"}
            If DataGridView1.Columns.Contains(Columna) Then DataGridView1.Columns(Columna).Visible = False
        Next
    End Sub

    Sub LlenarCampos(ByVal Fila As DataRow)
        TextBox1.Text = Fila("DesIstan").ToString
        TextBox2.Text = Fila("DesBD").ToString
        TextBox3.Text = Fila("Usuario").ToString
        ' The password, hidden in the grid, is still copied into TextBox4, so saving a chosen
        ' profile reuses it.
        TextBox4.Text = Fila("Pass").ToString
        TextBox5.Text = Fila("Descrip").ToString
        ComboBox1.Text = Fila("Pais").ToString
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' RowIndex -1 is the header row, which loads nothing.
        If e.RowIndex >= 0 Then LlenarCampos(CType(DataGridView1.Rows(e.RowIndex).DataBoundItem, DataRowView).Row)
    End Sub

    Sub BuscarCanal()
        ' Runs when TextBox6 loses focus: the first match's Descrip is shown, and no match clears
        ' Label20.
        Dim Canal As DataTable = MostrarClieNube(TextBox6.Text)
        If Canal IsNot Nothing AndAlso Canal.Rows.Count > 0 Then
            Label20.Text = Canal.Rows(0)("Descrip").ToString
        Else
            Label20.Text = ""
        End If
    End Sub

    Private Sub TextBox6_Leave(sender As Object, e As EventArgs) Handles TextBox6.Leave
        BuscarCanal()
    End Sub

    Sub Guardar()
        Try
            ' The connection built from the four fields must open before anything is written; on
            ' failure the error is shown and the save stops.
            Using Prueba As New SqlClient.SqlConnection("Data Source=" & TextBox1.Text & "; initial catalog = " & TextBox2.Text & "; user id =" & TextBox3.Text & "; password =" & TextBox4.Text)
                Prueba.Open()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sin conexión a base de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        InsertarRegConex()
        Txt_Conex = CadConexDLL()
        ' An empty string from CadConexDLL stops the save after InsertarRegConex has already run;
        ' the grid is reloaded but the form stays open.
        If Txt_Conex = "" Then
            MessageBox.Show("La base de datos no está preparada para Recibos", "Conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            MostrarPerfiles()
            Exit Sub
        End If
        CrearTablaParametros()
        CrearTablaInstalaciones()
        InsertarRegInstal()
        CrearTablaTareasPendientes()
        ' Its Boolean is not checked: a refusal leaves the Api_ values empty and the save goes on.
        ConsultarLicencia()
        InsertarClienteNube()
        InsertarRegConexNube()
        ' Reached only when every step above ran; closing with Button3 leaves BotonPres as it was.
        BotonPres = "Guardar"
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Guardar()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Unlike Guardar, no test connection is opened before ModificarEmpConex.
        ModificarEmpConex()
        MostrarPerfiles()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
End Class
