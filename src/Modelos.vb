' Provides data-access helpers for a payroll application, plus one plain data holder. Each query
' function calls Conexion() first, then builds a new command in the shared cmd, attaches the
' shared cnn and fills a DataTable. The functions that take a database name switch to that
' database with USE, and the rest of the batch runs against it. Filter clauses are appended only
' for non-empty arguments, while the values go in as parameters. Most failures show a message box
' and return Nothing, but MostrarNominasMDT reports through its Resp_F argument instead.
Imports System.IO
Imports System.Data.SqlClient
Imports Newtonsoft.Json

''' <summary>
''' Holds license and date fields as plain properties with no behavior; nothing in this module reads
''' or writes it.
''' </summary>
Class Consulta_CNX_APP

    Public Property LicenciaGuardada As String
    Public Property FechaIni As Date
    Public Property FechaExp As Date
    Public Property TipoLic As String
    Public Property FechaUltV As Date
    Public Property FechaExpLicSaint As String
    Public Property DiasLicApp As Integer
End Class

Module Nominas
    ''' <summary>
    ''' Lists every payroll type except code '999999', with a TIPONOM column built from each code.
    ''' </summary>
    Public Function MostrarTiposNomina() As DataTable
        Try
            Conexion()
            ' TIPONOM zero-pads the trimmed code to six characters and prefixes SWNOMMSSQL, so
            ' CODTIP '12' becomes 'SWNOMMSSQL000012'.
            cmd = New SqlCommand("SELECT 
DESCRIP,'SWNOMMSSQL' + RIGHT('000000' + Ltrim(Rtrim(CODTIP)),6) TIPONOM,CODTIP 
FROM swnomtip WHERE CODTIP <> '999999'")
            cmd.Connection = cnn
            If cmd.ExecuteNonQuery Then
                Using dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al MostrarTiposNomina!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Looks up a key in sistemas.ini beside the executable and returns the text after the first
    ''' '=' of the matching line, or "" when the file is missing or no line matches.
    ''' </summary>
    Public Function VerLineasSistemasINI(ByRef Campo_F As String) As String
        Try
            Dim RespAMostrar As String = ""
            Dim FilePath As String = Application.StartupPath & "\sistemas.ini"

            Dim contenido As String = String.Empty
            If File.Exists(FilePath) Then
                contenido = File.ReadAllText(FilePath)
            Else
                Return RespAMostrar
            End If

            ' Splitting on Environment.NewLine means keys must match exactly, with no trimming or
            ' case folding.
            Dim lines As String() = contenido.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            Dim partes() As String
            For i As Integer = 0 To lines.Length() - 1
                ' For 'KEY=a=b' the parts are KEY, a, b, so only 'a' is returned.
                partes = Split(lines(i), "=")
                ' Keeps scanning after a match, so the last matching line wins. A matching line
                ' with no '=' fails on partes(1), which the Catch reports before returning
                ' Nothing.
                If Campo_F = partes(0) Then
                    RespAMostrar = partes(1)
                End If
            Next

            Return RespAMostrar
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns pay runs from SWNOMHMV in the given database, newest payment date first, narrowed by
    ''' whichever filters are non-empty.
    ''' </summary>
    Public Function MostrarNominas(ByRef BD_Nom_F As String, ByVal TipoNom_F As String, ByVal Status_F As String, ByVal Filtro_F As String, ByVal FechaDesde As String, ByVal FechaHasta As String) As DataTable
        Dim FiltroTipo As String = ""
        Dim FiltroFiltro As String = ""
        Dim FiltroStatus As String = ""
        Dim FiltroFecha As String = ""
        ' In VB a Nothing string compares equal to "", so Nothing also leaves a filter out. With
        ' only TipoNom_F = '01', the WHERE clause becomes (1=1) AND A.TIPNOM=@TipoNom.
        If TipoNom_F <> "" Then FiltroTipo = "AND A.TIPNOM=@TipoNom "
        If Filtro_F <> "" Then FiltroFiltro = "AND (A.DESCRIP LIKE @Filtro + '%' OR A.CODNOM LIKE @Filtro + '%')  "
        If Status_F <> "" Then FiltroStatus = "AND A.STATUS=@Status "
        ' The date filter needs both ends. The bounds are widened to cover the whole first and
        ' last day.
        If FechaDesde <> "" And FechaHasta <> "" Then FiltroFecha = "AND A.DFECHAPAGO BETWEEN @FechaDesde + ' 00:00:00' AND @FechaHasta + ' 23:59:59' "

        Try
            Conexion()
            ' Doubling ']' keeps the name inside the brackets, so a]b becomes [a]]b].
            cmd = New SqlCommand("USE [" & Replace(BD_Nom_F, "]", "]]") & "]
        SELECT * FROM SWNOMHMV A WHERE (1=1) " & FiltroTipo & FiltroFiltro & FiltroStatus & FiltroFecha & " ORDER BY A.DFECHAPAGO DESC")
            cmd.Connection = cnn
            ' Every parameter is added even when its clause is absent. The If(x, "") guard keeps a
            ' Nothing argument from becoming a null parameter value.
            cmd.Parameters.AddWithValue("@TipoNom", If(TipoNom_F, ""))
            cmd.Parameters.AddWithValue("@Filtro", If(Filtro_F, ""))
            cmd.Parameters.AddWithValue("@Status", If(Status_F, ""))
            cmd.Parameters.AddWithValue("@FechaDesde", If(FechaDesde, ""))
            cmd.Parameters.AddWithValue("@FechaHasta", If(FechaHasta, ""))
            ' 1800 seconds lets a slow query run for up to 30 minutes before timing out.
            Dim CommandTimeoutInt As Integer = 1800
            ' Ajusta a tus necesidades.
            With cmd
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeoutInt
            End With
            If cmd.ExecuteNonQuery Then
                Using dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar Nominas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists each distinct payroll/employee pair from SWNOMMDT with the employee's name and email,
    ''' optionally for one CODNOM.
    ''' </summary>
    Public Function MostrarEmpleadosEnNom(ByRef BD_Nom_F As String, ByVal CodNom_F As String) As DataTable
        Dim Consulta As String = ""
        If CodNom_F <> "" Then Consulta = "AND CODNOM=@CodNom "

        Try
            Conexion()
            ' GROUP BY collapses the many concept rows per employee into one. The LEFT JOIN keeps
            ' pairs with no SWNOMPER match, leaving APENOM and EMAIL null.
            cmd = New SqlCommand("USE [" & Replace(BD_Nom_F, "]", "]]") & "]
        SELECT A.CODNOM,A.FICHA,B.APENOM,B.EMAIL FROM SWNOMMDT A WITH (NOLOCK)
		LEFT JOIN SWNOMPER B WITH (NOLOCK) ON B.FICHA=A.FICHA
		WHERE (1=1) " & Consulta & "
		GROUP BY A.CODNOM,A.FICHA,B.APENOM,B.EMAIL")
            cmd.Connection = cnn
            cmd.Parameters.AddWithValue("@CodNom", If(CodNom_F, ""))

            Dim CommandTimeoutInt As Integer = 1800
            ' Ajusta a tus necesidades.
            With cmd
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeoutInt
            End With
            If cmd.ExecuteNonQuery Then
                Using dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar empleados en nomina", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns employee records with their position description, optionally for one FICHA.
    ''' </summary>
    Public Function MostrarEmpleados(ByRef BD_Nom_F As String, ByVal Ficha_F As String) As DataTable
        Dim Consulta As String = ""
        If Ficha_F <> "" Then Consulta = "AND FICHA=@Ficha "

        Try
            Conexion()
            ' The position table is always read from the SWNOMMSSQL database, whatever BD_Nom_F
            ' is. The INNER JOIN drops employees whose CODCARGO has no match there.
            cmd = New SqlCommand("USE [" & Replace(BD_Nom_F, "]", "]]") & "]
        SELECT A.* ,B.DES_CAR FROM SWNOMPER A WITH (NOLOCK)
        INNER JOIN SWNOMMSSQL.DBO.SWNOMCAR B ON B.COD_CAR=CODCARGO
        WHERE (1=1) " & Consulta)
            cmd.Connection = cnn
            cmd.Parameters.AddWithValue("@Ficha", If(Ficha_F, ""))

            Dim CommandTimeoutInt As Integer = 1800
            ' Ajusta a tus necesidades.
            With cmd
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeoutInt
            End With
            If cmd.ExecuteNonQuery Then
                Using dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar empleados", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the printable concept lines (IMPDET='S') of pay detail, optionally narrowed by
    ''' payroll and employee. Errors go to Resp_F rather than a message box.
    ''' </summary>
    Public Function MostrarNominasMDT(ByRef BD_Nom_F As String, ByVal CodNom_F As String, ByVal Ficha_F As String, ByRef Resp_F As String) As DataTable
        Dim FiltroCodNom As String = ""
        Dim FiltroFicha As String = ""
        If CodNom_F <> "" Then FiltroCodNom = "AND CODNOM=@CodNom "
        If Ficha_F <> "" Then FiltroFicha = "AND FICHA=@Ficha "
        Try
            Conexion()
            ' Unit codes become labels, with unknown codes blank. MONTO lands in ASIG for TIPCON
            ' 'A' and in DEDU for 'D', and any other type shows 0 in both.
            cmd = New SqlCommand("USE [" & Replace(BD_Nom_F, "]", "]]") & "]
		SELECT 
            CODCON,DESCRIP,VALOR,
		    CASE UNIDAD
		    WHEN 'D' THEN 'Dias'
		    WHEN 'S' THEN 'Semanas' 
		    WHEN 'H' THEN 'Horas'
		    WHEN 'P' THEN '%'
		    WHEN 'M' THEN 'Ref'
		    ELSE '' END UNIDAD,
		    IIF(TIPCON='A',MONTO,0) ASIG,
		    IIF(TIPCON='D',MONTO,0) DEDU,
            CODNOM,FICHA
		    FROM SWNOMMDT A WITH (NOLOCK)
		    WHERE IMPDET='S' " & FiltroCodNom & FiltroFicha)
            cmd.Connection = cnn
            cmd.Parameters.AddWithValue("@CodNom", If(CodNom_F, ""))
            cmd.Parameters.AddWithValue("@Ficha", If(Ficha_F, ""))

            Dim CommandTimeoutInt As Integer = 1800
            With cmd
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeoutInt
            End With
            If cmd.ExecuteNonQuery Then
                Using dt As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            ' Resp_F is set only on the failure paths, so a successful call leaves the caller's
            ' value unchanged.
            Resp_F = "Error cargando registros MDT "
            Return Nothing
        Catch ex As Exception
            ' Puts the exception text on a new line after a fixed prefix and returns Nothing, so
            ' callers must check Resp_F or the Nothing result.
            Resp_F = "Error en consulta " & vbCrLf & ex.Message
            Return Nothing
        End Try
    End Function

End Module
