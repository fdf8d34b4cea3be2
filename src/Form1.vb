' Runs a payroll receipt mailer. On load it sets the culture and checks an expiry date from
' settings, then a connection and license counters, before enabling controls and filling the
' grids. The user filters payrolls in MultiNom with two combo boxes, and each current-row change
' reloads that payroll's employees into DataEmp with a Sel check column. CrearTarea turns checked
' employees with an email into task rows, skipping those already listed in DataMail. Button3
' starts BackgroundWorker1, which marshals EjecutarMultiTareas or EjecutarTareaUnica back to the
' form thread. Each builds and mails one PDF per task, mirroring status in the store and in the
' grid, and logging to RichTextBox1, which GuardarLog saves to a file.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.ComponentModel
Imports MySql.Data.MySqlClient
Imports System.Threading.Thread

Public Class Form1
    ''' <summary>
    ''' ex and ey hold the mouse offset inside MenuStrip1 at press time. Arrastre is True only
    ''' between MouseDown and MouseUp, which lets the menu strip drag the window.
    ''' </summary>
    Dim ex, ey As Integer
    Dim Arrastre As Boolean
    ''' <summary>
    ''' Holds the data for the receipt being built; each task in both run methods overwrites it
    ''' before calling CrearReportReciboNom.
    ''' </summary>
    Dim DTN_MDT As New DataTable
    Dim SelEjec As String
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fixing the culture to es-ES makes number and date formatting, including the grids'
        ' dd/MM/yyyy columns, independent of the machine's regional settings.
        Application.CurrentCulture = New Globalization.CultureInfo("es-ES")
        ' Turns off the cross-thread check on controls, so touching a control from a thread other
        ' than its creator raises no exception.
        Form1.CheckForIllegalCrossThreadCalls = False
        ' HTTP requests send their body straight away instead of first waiting for a 100-Continue
        ' reply.
        System.Net.ServicePointManager.Expect100Continue = False
        RichTextBox1.Visible = False
        ' CargarCheckGrid runs before any data source is bound, so the unbound Sel and Stat
        ' columns exist by name for CargarDataEmp, CrearTarea and ActStyleDataMail.
        CrearDirectorios()
        IdVersion = "1.0.2"
        VerGPago = "8.6.0"
        Label1.Text = "Versión " & IdVersion
        Txt_Conex = CadConexDLL()
        ' Starts disabled with only the menu usable, so nothing can query data until the checks
        ' below pass and Prender runs.
        ApagarConex()
        CargarCheckGrid()

        'Validar que el id de la version este vigente
        Dim FechaVenc As Date = My.Settings.FechaVenc
        Dim FechaActual As Date = Now.Date
        ' DateDiff counts whole days from today to FechaVenc, and the +1 keeps the expiry day
        ' itself valid. If FechaVenc is today, 0+1 = 1 and the form stays. One day later, -1+1 = 0
        ' and the form closes.
        Dim DiasLicencia = DateDiff(DateInterval.Day, FechaActual, FechaVenc) + 1
        If DiasLicencia <= 0 Then
            MsgBox("Esta versión esta vencida contacte a su canal para actualizarla!!", MsgBoxStyle.Information)
            Me.Close()
        Else
            ' An empty connection setting ends load with the form disabled.
            ' ConexiónToolStripMenuItem_Click calls ValidarLog once a connection is saved.
            If My.Settings.ConxSQL = "" Then
                MsgBox("Bienvenidos a Recibos de Gestion de Pago", MsgBoxStyle.Information, "Alerta de conexión")
                ApagarConex()
            ElseIf Conexion() = False Then
                ApagarConex()
            Else
                ValidarLog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the license counters and decides, in order, which condition blocks the form; only the
    ''' final branch enables controls and loads the grids. It is also rerun from the connection menu
    ''' after a save, so it rebinds the combos and grids each time it gets that far.
    ''' </summary>
    Sub ValidarLog()
        'Leer Fecha Saint
        FechaSaint = VerFechaSaint()
        Dim DiasLic = Licencia.DiasLic()
        Dim DiasSinValidar = Licencia.DiasSinValidar()
        Dim DiasLicApi = Licencia.DiasLicApi()
        Dim TipoLic = Licencia.TipoLic()
        ' Fires only when the count is exactly 15; at 16 or more InsertarReg is not called.
        If DiasSinValidar = 15 Then
            InsertarReg()
        End If
        ' The ElseIf chain takes the first case that matches and never reaches the later checks.
        ' For example, DiasLic 0 blocks the form whatever DiasSinValidar or DiasLicApi hold.
        If DiasLic <= 0 Then
            ApagarConex()
            LicenciaToolStripMenuItem.Enabled = True
            MsgBox("Licencia App Recibos Vencida Llame a su representante Saint para su activación!!!", MsgBoxStyle.Critical)
        ElseIf DiasLic <= 30 And DiasLic >= 1 And TipoLic = 1 Then
            MsgBox("Su Licencia cuenta con " & DiasLic & " dias para su vencimiento" & vbCr & "Llame a su representante Saint para su recarga!!!", MsgBoxStyle.Information)
        ElseIf DiasSinValidar >= 30 Then
            ApagarConex()
            LicenciaToolStripMenuItem.Enabled = True
            MsgBox("Licencia con mas de 30 dias sin validar" & vbCr & "Presione Licenciamiento y valide", MsgBoxStyle.Information)
        ElseIf DiasLicApi <= 0 Then
            ApagarConex()
            MsgBox("Licencia Saint Vencida Llame a su representante Saint para su activación!!!", MsgBoxStyle.Critical)
        Else
            'Prender controles
            Prender()
            'Grid Nóminas
            CargarTiposNomina()
            ' Both combos must be bound before FiltrarMultiNom, which reads their SelectedValue.
            ' CargarMultiNom then titles and sizes the columns that FiltrarMultiNom's binding
            ' created, so the order of these calls matters.
            CargarComboTipoNom()
            FiltrarMultiNom()
            CargarMultiNom()
            CargarDataMail()
            DTE = MostrarSWNOMPAR()
        End If
    End Sub
    Sub ApagarConex()
        ' Apagar also disables MenuStrip1, so it is re-enabled at once, leaving the menu usable
        ' with the configuration and license items off.
        Apagar()
        MenuStrip1.Enabled = True
        ConfiguracionesToolStripMenuItem.Enabled = False
        LicenciaToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Binds the payroll types with TIPONOM as value, then preselects the row whose CODTIP equals
    ''' the "TipoNomina" entry from VerLineasSistemasINI by setting the combo's Text to that row's
    ''' DESCRIP. The match uses CODTIP while the value passed on is TIPONOM. If no row matches, the
    ''' combo keeps its default first row.
    ''' </summary>
    Sub CargarTiposNomina()
        'Cambiar Tipo Nomina
        Dim DT_TN = MostrarTiposNomina()
        ComboBox1.DataSource = DT_TN
        ComboBox1.ValueMember = "TIPONOM"
        ComboBox1.DisplayMember = "DESCRIP"
        For Each DR As DataRow In DT_TN.Rows
            ' VerLineasSistemasINI is called again for each row; its result is the same for the
            ' whole loop.
            If DR.Item("CODTIP").ToString = VerLineasSistemasINI("TipoNomina") Then
                ComboBox1.Text = DR.Item("DESCRIP").ToString
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a fixed four-row list whose TipNom values ("0", "2", "3", "4") reach MostrarNominas
    ''' as tipNom; "Periódicas" is preselected.
    ''' </summary>
    Sub CargarComboTipoNom()
        Dim dt As New DataTable
        Dim newRow As DataRow

        dt.Columns.Add("Descrip")
        dt.Columns.Add("TipNom")

        newRow = dt.NewRow()
        newRow.Item("TipNom") = "0"
        newRow.Item("Descrip") = "Periódicas"
        dt.Rows.Add(newRow)

        newRow = dt.NewRow()
        newRow.Item("TipNom") = "2"
        newRow.Item("Descrip") = "Vacaciones"
        dt.Rows.Add(newRow)

        newRow = dt.NewRow()
        newRow.Item("TipNom") = "3"
        newRow.Item("Descrip") = "Prestaciones"
        dt.Rows.Add(newRow)

        newRow = dt.NewRow()
        newRow.Item("TipNom") = "4"
        newRow.Item("Descrip") = "Egresos"
        dt.Rows.Add(newRow)

        ComboBox2.DataSource = dt
        ComboBox2.ValueMember = "TipNom"
        ComboBox2.DisplayMember = "Descrip"
        ComboBox2.Text = "Periódicas"

    End Sub
    ''' <summary>
    ''' Queries payrolls for the current type, kind, state and search text. Nothing happens until
    ''' ComboBox1 has a value, while ComboBox2 is expected to be bound already.
    ''' </summary>
    Sub FiltrarMultiNom()
        If ComboBox1.SelectedValue IsNot Nothing Then
            ' A user's * becomes %, so typing "ABC*" passes "ABC%" to MostrarNominas.
            Dim BuscarP As String = Replace(TextBox1.Text, "*", "%")
            Dim TN As String = ComboBox1.SelectedValue.ToString
            Dim tipNom As String = ComboBox2.SelectedValue.ToString
            ' RadioButton1 selects state "A" and anything else "C"; ActStyleDataG colours the grid
            ' from the same radio button.
            Dim est As String = If(RadioButton1.Checked = True, "A", "C")
            MultiNom.DataSource = MostrarNominas(TN, tipNom, est, BuscarP, "", "")
            ActStyleDataG(MultiNom)
            ' Focusing and selecting the search text lets the next search be typed straight over
            ' the old one.
            TextBox1.Focus()
            TextBox1.SelectAll()
            ' With no payroll rows, no current-row change fires to refresh DataEmp, so it is
            ' re-queried here with a single space as the payroll code.
            If MultiNom.Rows.Count = 0 Then
                DataEmp.DataSource = MostrarEmpleadosEnNom(TN, " ")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assumes MultiNom is already bound with these column names; every other column from the query
    ''' is hidden by the loop.
    ''' </summary>
    Sub CargarMultiNom()
        MultiNom.Columns("CODNOM").HeaderText = "Cod"
        MultiNom.Columns("DESCRIP").HeaderText = "Descripción"
        MultiNom.Columns("DPERIODO_INI").HeaderText = "Fecha Inicio"
        MultiNom.Columns("DPERIODO_FIN").HeaderText = "Fecha Final"
        MultiNom.Columns("DFECHAPAGO").HeaderText = "Fecha Pago"
        'Dar Formato
        MultiNom.Columns("DPERIODO_INI").DefaultCellStyle.Format = "dd/MM/yyyy"
        MultiNom.Columns("DPERIODO_FIN").DefaultCellStyle.Format = "dd/MM/yyyy"
        MultiNom.Columns("DFECHAPAGO").DefaultCellStyle.Format = "dd/MM/yyyy"
        'Id header filtro grid
        For Each column As DataGridViewColumn In MultiNom.Columns
            Dim ColName = column.Name
            If ColName = "CODNOM" Or ColName = "DESCRIP" Or ColName = "DPERIODO_INI" Or ColName = "DPERIODO_FIN" Or ColName = "DFECHAPAGO" Then
                column.Visible = True
            Else
                column.Visible = False
            End If
        Next
        'Ancho de las columnas
        MultiNom.Columns("CODNOM").Width = 50
        MultiNom.Columns("DESCRIP").Width = 350
        MultiNom.Columns("DPERIODO_INI").Width = 80
        MultiNom.Columns("DPERIODO_FIN").Width = 80
        MultiNom.Columns("DFECHAPAGO").Width = 80
    End Sub

    ''' <summary>
    ''' The check and image columns are added before binding, so they are unbound and outlive later
    ''' DataSource changes; their values are set only by code or by the user.
    ''' </summary>
    Sub CargarCheckGrid()
        'crear columa seleccuion en datagrid empleados
        Dim CheckColumn As New DataGridViewCheckBoxColumn()
        DataEmp.Columns.Add(CheckColumn)
        CheckColumn.Name = "Sel"
        CheckColumn.Width = 30
        ' CheckBox1 writes True and False into Sel while clicks use 1 and 0; CrearTarea converts
        ' either to Boolean.
        CheckColumn.TrueValue = 1
        CheckColumn.FalseValue = 0
        CheckColumn.DisplayIndex = 0
        CheckColumn.Frozen = False

        'crear columa estatus en datagridmail
        Dim CheckColumnM As New DataGridViewImageColumn()
        DataMail.Columns.Add(CheckColumnM)
        CheckColumnM.Name = "Stat"
        CheckColumnM.Width = 40
        CheckColumnM.DisplayIndex = 0
        CheckColumnM.Frozen = False
        CheckColumnM.Image = Nothing
        CheckColumnM.ImageLayout = DataGridViewImageCellLayout.Zoom

    End Sub
    Sub CargarDataEmp()
        'Asignar nombres de titulos a columnas Emp
        DataEmp.Columns("FICHA").HeaderText = "Cod"
        DataEmp.Columns("APENOM").HeaderText = "Descripción"
        DataEmp.Columns("EMAIL").HeaderText = "Email"
        'Id header filtro grid emp
        For Each column As DataGridViewColumn In DataEmp.Columns
            Dim ColName = column.Name
            If ColName = "FICHA" Or ColName = "APENOM" Or ColName = "EMAIL" Or ColName = "Sel" Then
                column.Visible = True
                column.ReadOnly = True
            Else
                column.Visible = False
            End If
        Next
        'Estilo a la columna Sel
        DataEmp.Columns("Sel").ReadOnly = False
        'Ancho de Columnas
        DataEmp.Columns("Sel").Width = 30
        DataEmp.Columns("FICHA").Width = 80
        DataEmp.Columns("APENOM").Width = 220
        DataEmp.Columns("EMAIL").Width = 150
    End Sub
    ''' <summary>
    ''' Rebinds the task list and reapplies titles, widths and icons; it is called after every
    ''' insert or delete. Rebinding recreates the rows and drops Stat images, so ActStyleDataMail
    ''' has to run last.
    ''' </summary>
    Sub CargarDataMail()
        DataMail.DataSource = MostrarRENTAREAS()
        'Asignar nombres de titulos a columnas DataMail
        DataMail.Columns("CodNom").HeaderText = "Cod Nom"
        DataMail.Columns("Ficha").HeaderText = "Ficha"
        DataMail.Columns("ApeNom").HeaderText = "Descripción"
        DataMail.Columns("Email").HeaderText = "Email"
        'Id header filtro grid DataMail
        For Each column As DataGridViewColumn In DataMail.Columns
            Dim ColName = column.Name
            ' Every other column is hidden, including CodTarea, Estatus and DesBD, which the run
            ' and delete code still read by name.
            If ColName = "CodNom" Or ColName = "Ficha" Or ColName = "ApeNom" Or ColName = "Email" Or ColName = "DesNom" Or ColName = "Stat" Then
                column.Visible = True
                column.ReadOnly = True
            Else
                column.Visible = False
            End If
        Next
        'Ancho de Columnas
        DataMail.Columns("Stat").Width = 30
        DataMail.Columns("CodNom").Width = 50
        DataMail.Columns("Ficha").Width = 50
        DataMail.Columns("ApeNom").Width = 220
        DataMail.Columns("Email").Width = 150
        DataMail.Columns("DesNom").Width = 300
        'Dar color a los valores de la columnas
        ActStyleDataMail()
    End Sub
    Private Sub DataEmp_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataEmp.CellFormatting
        ' Builds a new 6.5-point font for every formatted cell, so the size holds for every row
        ' both grids display.
        e.CellStyle.Font = New Font(e.CellStyle.Font.Name, 6.5, FontStyle.Regular)
    End Sub
    Private Sub DataMail_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataMail.CellFormatting
        e.CellStyle.Font = New Font(e.CellStyle.Font.Name, 6.5, FontStyle.Regular)
    End Sub


    ''' <summary>
    ''' Reloads DataEmp for the payroll in the current row and stores its description in
    ''' Descrip_Nom. Only rows that exist are handled, so an empty MultiNom leaves DataEmp as
    ''' FiltrarMultiNom set it.
    ''' </summary>
    Private Sub MultiNom_CurrentCellChanged(sender As Object, e As EventArgs) Handles MultiNom.CurrentCellChanged
        If MultiNom.Rows.Count > 0 Then
            Dim Registro As DataGridViewRow = MultiNom.CurrentRow
            If Registro IsNot Nothing Then
                Dim CodNom As String = Registro.Cells("CODNOM").FormattedValue
                Descrip_Nom = Registro.Cells("DESCRIP").FormattedValue
                Dim TN As String = ComboBox1.SelectedValue.ToString
                DataEmp.DataSource = MostrarEmpleadosEnNom(TN, CodNom)
                CargarDataEmp()
                ' Changing CheckBox1 from True to False fires its handler and clears Sel; if it is
                ' already False, nothing fires, but the freshly bound rows start unchecked anyway.
                CheckBox1.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colours all text by the state filter: black for "A", red for "C". An empty grid keeps its
    ''' previous colour.
    ''' </summary>
    Sub ActStyleDataG(ByVal DataGrid As DataGridView)
        'Dar color a los valores de la columnas
        If DataGrid.Rows.Count > 0 Then
            If RadioButton1.Checked = True Then
                DataGrid.DefaultCellStyle.ForeColor = Color.Black
            Else
                DataGrid.DefaultCellStyle.ForeColor = Color.Red
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps Estatus "0" to "4" to the same icons the run methods set at each stage; any other value
    ''' leaves Stat as it is.
    ''' </summary>
    Sub ActStyleDataMail()
        'Dar color a los valores Tipo Mov saldos
        If DataMail.Rows.Count > 0 Then
            For Each fila As DataGridViewRow In DataMail.Rows
                Dim IDCampo As String = fila.Cells("Estatus").FormattedValue
                If IDCampo = "0" Then
                    fila.Cells("Stat").Value = My.Resources.Bak1_40x40
                ElseIf IDCampo = "1" Then
                    fila.Cells("Stat").Value = My.Resources.CheckP
                ElseIf IDCampo = "2" Then
                    fila.Cells("Stat").Value = My.Resources.Pdf1
                ElseIf IDCampo = "3" Then
                    fila.Cells("Stat").Value = My.Resources.XP
                ElseIf IDCampo = "4" Then
                    fila.Cells("Stat").Value = My.Resources.LogoRecibo_20x20
                End If
            Next
        End If
    End Sub

    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox1.SelectionChangeCommitted
        FiltrarMultiNom()
    End Sub

    Private Sub ComboBox2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox2.SelectionChangeCommitted
        FiltrarMultiNom()
    End Sub

    ''' <summary>
    ''' Fires on both checking and unchecking RadioButton1, so switching the state filter either way
    ''' reruns the query.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If ComboBox1.SelectedValue IsNot Nothing Then
            FiltrarMultiNom()
        End If
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Marking Enter handled stops the default key processing before the search runs.
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            FiltrarMultiNom()
        End If
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        FiltrarMultiNom()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        CrearTarea()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If DataMail.Rows.Count > 0 Then
            SelEjec = ""
            BotonPres = "Desea enviar recibo a?"
            Form4.ShowDialog()
            Form4.Close()
            If BotonPres = "Seleccion" Then
                SelEjec = "Seleccion"
            ElseIf BotonPres = "Todo" Then
                SelEjec = "Todo"
            End If
            BotonPres = ""
            If SelEjec <> "" Then
                RichTextBox1.Visible = True
                ' Only one run at a time. While the worker is busy, a second click only logs
                ' "Ocupado".
                If Not BackgroundWorker1.IsBusy Then
                    BackgroundWorker1.WorkerSupportsCancellation = True
                    BackgroundWorker1.RunWorkerAsync()
                Else
                    LogStatusSync("..............................Ocupado..............................")
                End If
            End If
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Deletes tasks by CodTarea from the store, for the selected rows or for all rows. The
        ' grid is rebound once after the loop, so the row indexes read inside the loop stay valid
        ' while deleting.
        If DataMail.Rows.Count > 0 Then
            BotonPres = "Eliminar tareas?"
            Form4.ShowDialog()
            Form4.Close()
            If BotonPres = "Seleccion" Then
                For i = 0 To DataMail.SelectedRows.Count - 1
                    Dim CodTarea As String = DataMail.SelectedRows(i).Cells("CodTarea").FormattedValue
                    BorrarTarea(CodTarea)
                Next
                CargarDataMail()
            ElseIf BotonPres = "Todo" Then
                For i = 0 To DataMail.Rows.Count - 1
                    Dim CodTarea As String = DataMail.Rows(i).Cells("CodTarea").FormattedValue
                    BorrarTarea(CodTarea)
                Next
                CargarDataMail()
            End If
            BotonPres = ""
        End If
    End Sub

    Private Sub BtnCerrar_Click(sender As Object, e As EventArgs) Handles BtnCerrar.Click
        Me.Close()
    End Sub
    Private Sub BtnMaxi_Click(sender As Object, e As EventArgs) Handles BtnMaxi.Click
        ' Toggles between maximized and normal. A minimized window counts as not maximized, so it
        ' is maximized.
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub
    Private Sub BtnMini_Click(sender As Object, e As EventArgs) Handles BtnMini.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub DataEmp_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataEmp.CurrentCellDirtyStateChanged
        ' Commits a check-box click at once, so Sel's Value is updated before the cell loses
        ' focus; CrearTarea reads Value and would otherwise miss the last click.
        If DataEmp.IsCurrentCellDirty Then
            DataEmp.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If DataEmp.Rows.Count > 0 Then
            ' Moving the current cell to FICHA ends any edit still open in a Sel cell before all
            ' Sel values are overwritten.
            DataEmp.CurrentCell = DataEmp("FICHA", DataEmp.CurrentRow.Index)
            If CheckBox1.Checked = True Then
                For i = 0 To DataEmp.RowCount - 1 Step 1
                    DataEmp.Rows(i).Cells("Sel").Value = True
                Next
            Else
                For i = 0 To DataEmp.RowCount - 1 Step 1
                    DataEmp.Rows(i).Cells("Sel").Value = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds new task rows from DataEmp. Each row that is checked and has an email gets the key
    ''' CodNom-Ficha, which is compared with every DataMail row's key. The rows collected are
    ''' inserted in one call, then DataMail is rebound. CheckBox1 is cleared even when nothing was
    ''' added.
    ''' </summary>
    Sub CrearTarea()
        If DataEmp.Rows.Count > 0 Then
            Dim newdt As New DataTable
            newdt.Columns.Add("CodNom")
            newdt.Columns.Add("Ficha")
            newdt.Columns.Add("ApeNom")
            newdt.Columns.Add("Email")
            newdt.Columns.Add("DesBD")
            newdt.Columns.Add("Ruta1")
            newdt.Columns.Add("Estatus")
            newdt.Columns.Add("Coment")
            newdt.Columns.Add("DesNom")
            Dim newDr As DataRow, idCodNom As String = "", IdCodNomM As String = ""
            For Each row As DataGridViewRow In DataEmp.Rows
                ' An untouched Sel cell holds Nothing, which converts to False, so that row counts
                ' as unchecked.
                Dim Sel As Boolean = row.Cells("Sel").Value
                Dim Email As String = row.Cells("EMAIL").FormattedValue
                idCodNom = row.Cells("CODNOM").FormattedValue & "-" & row.Cells("FICHA").FormattedValue
                'Si chequea
                If Sel = True And Email <> "" Then
                    'Buscar si existe IdCodNom en DataMail
                    'Asumo que no existe y busco por todas las filas si existe
                    IdCodNomM = ""
                    ' The scan leaves IdCodNomM equal to the key it stopped on. Example: employee
                    ' "12-5" against DataMail keys "12-3" and "12-5" exits on "12-5" and is
                    ' skipped. Without a match, IdCodNomM ends as the last row's key, which
                    ' differs, so the employee is added. With an empty DataMail it stays "" and
                    ' the employee is added.
                    For Each rowM As DataGridViewRow In DataMail.Rows
                        'Set IdCodNom Sel
                        IdCodNomM = rowM.Cells("CodNom").FormattedValue & "-" & rowM.Cells("Ficha").FormattedValue
                        'Preguntar si encontro algun trabajdor en DataMail
                        If idCodNom = IdCodNomM Then
                            Exit For
                        End If
                    Next
                    'Si no existe agregarlo
                    If idCodNom <> IdCodNomM Then
                        newDr = newdt.NewRow
                        newDr("CodNom") = row.Cells("CODNOM").FormattedValue
                        newDr("Ficha") = row.Cells("FICHA").FormattedValue
                        newDr("ApeNom") = row.Cells("APENOM").FormattedValue
                        newDr("Email") = row.Cells("EMAIL").FormattedValue
                        ' DesBD takes ComboBox1's value, later passed back to MostrarNominasMDT
                        ' and the report. New tasks start at Estatus 0 with empty Ruta1 and
                        ' Coment.
                        newDr("DesBD") = ComboBox1.SelectedValue.ToString
                        newDr("Ruta1") = ""
                        newDr("Estatus") = 0
                        newDr("Coment") = ""
                        newDr("DesNom") = Tareas.Descrip_Nom
                        newdt.Rows.Add(newDr)
                    End If
                End If
            Next
            'Insertar items en tareas
            If newdt.Rows.Count > 0 Then
                InsertarTarea(newdt)
                CargarDataMail()
            End If
        End If
        CheckBox1.Checked = False
    End Sub
    ''' <summary>
    ''' Runs every task whose Estatus is not "1", so sent tasks are skipped and every other status
    ''' is retried. Cont counts the tasks processed, and the log is saved only when it is above
    ''' zero. The Try covers the whole loop, so an exception on one task logs a general error and
    ''' stops the remaining tasks.
    ''' </summary>
    Sub EjecutarMultiTareas()
        Dim Cont As Integer = 0
        Try
            If DataMail.Rows.Count > 0 Then
                ' A non-empty reply is logged as the reason to stop; only an empty reply lets the
                ' run disable the controls and start.
                Dim ConfCorreo = Email_Installer.MostrarConfEmailSaint
                'Validar que exista config de correo
                If ConfCorreo <> "" Then

                    LogStatusSync(ConfCorreo)
                    GuardarLog()
                Else
                    Apagar()
                    RichTextBox1.Visible = True
                    'Barrer registros con estatus <> de 1
                    For Each FilMail As DataGridViewRow In DataMail.Rows
                        If FilMail.Cells("Estatus").FormattedValue <> "1" Then
                            Cont = Cont + 1
                            'Tomar valores en tabla rentareas
                            Dim CodTarea As String = FilMail.Cells("CodTarea").FormattedValue
                            Dim CodNom As String = FilMail.Cells("CodNom").FormattedValue
                            Dim Ficha As String = FilMail.Cells("Ficha").FormattedValue
                            Dim ApeNom As String = FilMail.Cells("ApeNom").FormattedValue
                            Dim DesNom As String = FilMail.Cells("DesNom").FormattedValue
                            Dim Email As String = FilMail.Cells("Email").FormattedValue
                            Dim RutaBase As String = Application.StartupPath & "\RecibosPago"
                            Dim DesBD As String = FilMail.Cells("DesBD").FormattedValue
                            My.Computer.FileSystem.CreateDirectory(RutaBase)

                            LogStatusSync("**********Cargando datos de tarea para " & ApeNom & "**********")

                            'Estatus a PDF
                            LogStatusSync(CambiarStatusTarea(CodTarea, 2))
                            FilMail.Cells("Estatus").Value = 2
                            FilMail.Cells("Stat").Value = My.Resources.Pdf1
                            DataMail.Refresh()

                            'Preparar la Data
                            Dim mess As String = ""
                            DTN_MDT = MostrarNominasMDT(DesBD, CodNom, Ficha, mess)
                            LogStatusSync(mess)

                            ' One file per payroll and employee: CodNom 12 and Ficha 5 give
                            ' RecibosPago\Nom_12_Ficha_5.pdf under the startup folder.
                            RutaBase = RutaBase & "\Nom_" & CodNom & "_Ficha_" & Ficha & ".pdf"
                            ' The report result is split on "|". A first part of "Error" means the
                            ' second part is the message, so "Error|text" logs "text", sets status
                            ' 3 and stores the trimmed text as the comment. Any other first part
                            ' is logged as the success text.
                            Dim PartesResultado() = Split(CrearReportReciboNom(DTN_MDT, CodNom, Ficha, RutaBase, DesNom, DesBD), "|")
                            If PartesResultado(0) = "Error" Then
                                LogStatusSync(PartesResultado(1))
                                LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                                FilMail.Cells("Estatus").Value = 3
                                FilMail.Cells("Stat").Value = My.Resources.XP
                                DataMail.Refresh()
                                CambiarComentTarea(CodTarea, Trim(PartesResultado(1)))
                            Else
                                LogStatusSync(PartesResultado(0))
                                LogStatusSync(CambiarStatusTarea(CodTarea, 4))
                                FilMail.Cells("Estatus").Value = 4
                                FilMail.Cells("Stat").Value = My.Resources.LogoRecibo_20x20
                                DataMail.Refresh()
                                'Buscar ruta del reporte
                                If File.Exists(RutaBase) Then
                                    'Enviar reporte por email
                                    Dim Coment = Email_Installer.Enviar_Correo(Email, "", "", "Recibo de pago", "", RutaBase)
                                    ' Enviar_Correo returns "" when sent; any other text is
                                    ' treated as the error, logged and stored as the task's
                                    ' comment with status 3.
                                    If Coment = "" Then
                                        LogStatusSync("Envio de Correo Exitoso a: " & Email)
                                        CambiarComentTarea(CodTarea, "Envio de Correo Exitoso")
                                        'Cambiar Estatus a Enviado
                                        LogStatusSync(CambiarStatusTarea(CodTarea, 1))
                                        FilMail.Cells("Estatus").Value = 1
                                        FilMail.Cells("Stat").Value = My.Resources.CheckP
                                        DataMail.Refresh()
                                    Else
                                        LogStatusSync(Coment)
                                        'Cambiar Estatus pdf
                                        LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                                        FilMail.Cells("Estatus").Value = 3
                                        FilMail.Cells("Stat").Value = My.Resources.XP
                                        DataMail.Refresh()
                                        CambiarComentTarea(CodTarea, Coment)
                                    End If
                                Else
                                    LogStatusSync("Reporte no existe en la ruta establecida...")
                                    LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                                    FilMail.Cells("Estatus").Value = 3
                                    FilMail.Cells("Stat").Value = My.Resources.XP
                                    DataMail.Refresh()
                                    CambiarComentTarea(CodTarea, "Reporte no existe en la ruta establecida...")
                                End If
                            End If

                        End If
                    Next
                    If Cont > 0 Then
                        LogStatusSync("................Tarea completada................")
                        GuardarLog()
                    End If
                End If
            End If
        Catch ex As Exception
            LogStatusSync("Error general ejecutando tarea" & vbNewLine & ex.Message)
            GuardarLog()
        End Try
    End Sub
    ''' <summary>
    ''' Same per-task steps as EjecutarMultiTareas, but only for the selected DataMail rows and
    ''' regardless of their Estatus, so an already sent task is built and mailed again. The
    ''' completion line is logged and the log saved even when no row is selected.
    ''' </summary>
    Sub EjecutarTareaUnica()
        Try
            If DataMail.Rows.Count > 0 Then
                Dim ConfCorreo = Email_Installer.MostrarConfEmailSaint
                'Validar que exista config de correo
                If ConfCorreo <> "" Then
                    LogStatusSync(ConfCorreo)
                    GuardarLog()
                Else
                    Apagar()
                    RichTextBox1.Visible = True
                    'Barrer registros seleccionados
                    For i = 0 To DataMail.SelectedRows.Count - 1
                        Dim FilMail As DataGridViewRow = DataMail.SelectedRows(i)
                        'Tomar valores en tabla rentareas
                        Dim CodTarea As String = FilMail.Cells("CodTarea").FormattedValue
                        Dim CodNom As String = FilMail.Cells("CodNom").FormattedValue
                        Dim Ficha As String = FilMail.Cells("Ficha").FormattedValue
                        Dim ApeNom As String = FilMail.Cells("ApeNom").FormattedValue
                        Dim DesNom As String = FilMail.Cells("DesNom").FormattedValue
                        Dim Email As String = FilMail.Cells("Email").FormattedValue
                        Dim RutaBase As String = Application.StartupPath & "\RecibosPago"
                        Dim DesBD As String = FilMail.Cells("DesBD").FormattedValue
                        My.Computer.FileSystem.CreateDirectory(RutaBase)

                        LogStatusSync("**********Cargando datos de tarea para " & ApeNom & "**********")

                        'Estatus a PDF
                        LogStatusSync(CambiarStatusTarea(CodTarea, 2))
                        FilMail.Cells("Estatus").Value = 2
                        FilMail.Cells("Stat").Value = My.Resources.Pdf1
                        DataMail.Refresh()

                        'Preparar la Data
                        Dim mess As String = ""
                        DTN_MDT = MostrarNominasMDT(DesBD, CodNom, Ficha, mess)
                        LogStatusSync(mess)

                        RutaBase = RutaBase & "\Nom_" & CodNom & "_Ficha_" & Ficha & ".pdf"
                        Dim PartesResultado() = Split(CrearReportReciboNom(DTN_MDT, CodNom, Ficha, RutaBase, DesNom, DesBD), "|")
                        If PartesResultado(0) = "Error" Then
                            LogStatusSync(PartesResultado(1))
                            LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                            FilMail.Cells("Estatus").Value = 3
                            FilMail.Cells("Stat").Value = My.Resources.XP
                            DataMail.Refresh()
                            CambiarComentTarea(CodTarea, Trim(PartesResultado(1)))
                        Else
                            LogStatusSync(PartesResultado(0))
                            LogStatusSync(CambiarStatusTarea(CodTarea, 4))
                            FilMail.Cells("Estatus").Value = 4
                            FilMail.Cells("Stat").Value = My.Resources.LogoRecibo_20x20
                            DataMail.Refresh()
                            'Buscar ruta del reporte
                            If File.Exists(RutaBase) Then
                                'Enviar reporte por email
                                Dim Coment = Email_Installer.Enviar_Correo(Email, "", "", "Recibo de pago", "", RutaBase)
                                If Coment = "" Then
                                    LogStatusSync("Envio de Correo Exitoso a: " & Email)
                                    CambiarComentTarea(CodTarea, "Envio de Correo Exitoso")
                                    'Cambiar Estatus a Enviado
                                    LogStatusSync(CambiarStatusTarea(CodTarea, 1))
                                    FilMail.Cells("Estatus").Value = 1
                                    FilMail.Cells("Stat").Value = My.Resources.CheckP
                                    DataMail.Refresh()
                                Else
                                    LogStatusSync(Coment)
                                    'Cambiar Estatus pdf
                                    LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                                    FilMail.Cells("Estatus").Value = 3
                                    FilMail.Cells("Stat").Value = My.Resources.XP
                                    DataMail.Refresh()
                                    CambiarComentTarea(CodTarea, Coment)
                                End If
                            Else
                                LogStatusSync("Reporte no existe en la ruta establecida...")
                                LogStatusSync(CambiarStatusTarea(CodTarea, 3))
                                FilMail.Cells("Estatus").Value = 3
                                FilMail.Cells("Stat").Value = My.Resources.XP
                                DataMail.Refresh()
                                CambiarComentTarea(CodTarea, "Reporte no existe en la ruta establecida...")
                            End If
                        End If

                    Next

                    'Mensaje de envio completado
                    LogStatusSync("................Tarea completada................")
                    GuardarLog()

                End If
            End If
        Catch ex As Exception
            LogStatusSync("Error general ejecutando tarea" & vbNewLine & ex.Message)
            GuardarLog()
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line and scrolls to the end; an empty string adds nothing, so a blank mess or
    ''' status reply leaves no line. The Refresh calls repaint because the runs execute on the form
    ''' thread, with no message processing between steps.
    ''' </summary>
    Sub LogStatusSync(ByRef Cadena_F As String)
        RichTextBox1.Refresh()
        If Cadena_F <> "" Then
            RichTextBox1.Text = RichTextBox1.Text & Cadena_F & ControlChars.NewLine
            RichTextBox1.SelectionStart = RichTextBox1.Text.Length
            RichTextBox1.ScrollToCaret()
        End If
        RichTextBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Saves the log box text to LogTareas\Ult_Tarea_ plus a dd-MM-yyyy_HH-mm-ss timestamp, then
    ''' clears the box. An empty box writes no file. Two saves within the same second target the
    ''' same name, and StreamWriter replaces the existing file.
    ''' </summary>
    Sub GuardarLog()
        If RichTextBox1.Text <> "" Then
            Dim RutaLogs = Application.StartupPath & "\LogTareas\"
            My.Computer.FileSystem.CreateDirectory(RutaLogs)
            Dim ArchivoNom = "Ult_Tarea_" & Format(Now, "dd-MM-yyyy_HH-mm-ss") & ".txt"


            Dim Archivo As String = RutaLogs & ArchivoNom
            Dim escrit As New StreamWriter(Archivo)
            escrit.Write(RichTextBox1.Text)
            escrit.Close()
            RichTextBox1.Text = ""
        End If
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The tasks change the grid and the log box, so they run on the form's own thread.
        If SelEjec = "Todo" Then
            ' Invoke blocks the worker thread until the run ends, so RunWorkerCompleted fires only
            ' after all tasks are done.
            Invoke(New MethodInvoker(AddressOf EjecutarMultiTareas))
        ElseIf SelEjec = "Seleccion" Then
            Invoke(New MethodInvoker(AddressOf EjecutarTareaUnica))
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Re-enables the controls and hides the log box after either run, including one stopped by
        ' an exception.
        Prender()
    End Sub

    ''' <summary>
    ''' Disables the search, task and menu controls but leaves RichTextBox1 as it is; the run
    ''' methods show it themselves.
    ''' </summary>
    Sub Apagar()
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        Button4.Enabled = False
        Panel1.Enabled = False
        TextBox1.Enabled = False
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False
        CheckBox1.Enabled = False
        MenuStrip1.Enabled = False
    End Sub
    ''' <summary>
    ''' Besides undoing Apagar, it hides the log box and re-enables the four menu items that
    ''' ApagarConex or the license checks may have turned off.
    ''' </summary>
    Sub Prender()
        RichTextBox1.Visible = False
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        Button4.Enabled = True
        Panel1.Enabled = True
        TextBox1.Enabled = True
        ComboBox1.Enabled = True
        ComboBox2.Enabled = True
        CheckBox1.Enabled = True
        MenuStrip1.Enabled = True
        ConexiónToolStripMenuItem.Enabled = True
        LicenciaToolStripMenuItem.Enabled = True
        EmailToolStripMenuItem.Enabled = True
        ConfiguracionesToolStripMenuItem.Enabled = True
    End Sub

    Private Sub ConexiónToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConexiónToolStripMenuItem.Click
        ' BotonPres is cleared first, so ValidarLog reruns only when Form2 answered "Guardar" and
        ' a connection setting exists.
        BotonPres = ""
        Form2.ShowDialog()
        Form2.Close()
        If My.Settings.ConxSQL <> "" AndAlso BotonPres = "Guardar" Then
            ValidarLog()
        End If
    End Sub

    Private Sub EmailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmailToolStripMenuItem.Click
        Form5.ShowDialog()
        Form5.Close()
    End Sub

    Private Sub LicenciaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenciaToolStripMenuItem.Click
        Form3.ShowDialog()
        Form3.Close()
    End Sub

    Private Sub MenuStrip1_MouseDown(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseDown
        ex = e.X
        ey = e.Y
        Arrastre = True
    End Sub

    Private Sub MenuStrip1_MouseUp(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseUp
        Arrastre = False
    End Sub

    Private Sub MenuStrip1_MouseMove(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseMove
        If Arrastre = True Then
            ' MousePosition minus Location gives the cursor relative to the window's corner.
            ' Removing the press offset and converting back with PointToScreen keeps the grabbed
            ' point under the cursor. Example, when the client area starts at the window corner
            ' and the strip sits at the top left: form at (100,100), press at (10,5), cursor at
            ' (150,120) gives (40,15), which converts to (140,115), and 140+10, 115+5 is the
            ' cursor.
            Me.Location = Me.PointToScreen(New Point(Control.MousePosition.X - Me.Location.X - ex, Control.MousePosition.Y - Me.Location.Y - ey))
        End If
    End Sub
End Class
