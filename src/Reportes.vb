''' <summary>
''' Builds a one-employee payroll receipt as a Letter-size PDF and saves it to the given path,
''' returning a status string instead of throwing. Company data comes from row 0 of the shared DTE
''' table, employee data from a Nominas.MostrarEmpleados lookup, and the pay lines from the caller's
''' DataTable filtered by payroll code and ficha. Drawing runs top to bottom with a running Y
''' position: company header and logo, employee block, concept rows, then totals, the amount from
''' Utilitarios.NumLetras and the signature and fingerprint block. Rows and the totals block each
''' start a new page when they would run past the bottom of the page.
''' </summary>
Module Reportes
    ''' <summary>
    ''' Shared company table whose first row supplies the header and must be loaded before
    ''' CrearReportReciboNom runs; if it has no rows, Rows(0) throws and the function returns its
    ''' error string.
    ''' </summary>
    Public DTE As New DataTable
    ''' <summary>
    ''' Returns "Reporte Creado" once the PDF is saved at Ruta_F, or a string starting with "Error|"
    ''' plus the exception message when any step fails. Only rows of DT whose CodNom equals CodNom_F
    ''' and whose Ficha equals Ficha_F are printed and totalled.
    ''' </summary>
    Public Function CrearReportReciboNom(ByRef DT As DataTable, CodNom_F As String, Ficha_F As String, Ruta_F As String, DesNom_F As String, DesBD_F As String) As String
        Dim result As String
        Dim ApeNom_D, Cedula_D, FecIng_D, Tel_D, Car_D, Sueldo_D, EMail_D, Mon_D As String
        Dim totalAsig As Decimal = 0
        Dim totalDeduc As Decimal = 0
        Try
            ApeNom_D = ""
            Cedula_D = ""
            FecIng_D = ""
            Tel_D = ""
            Car_D = ""
            Sueldo_D = ""
            EMail_D = ""
            Mon_D = ""

            ''Datos del Empleado
            Dim dt2 As DataTable = Nominas.MostrarEmpleados(DesBD_F, Ficha_F)
            ' With no matching employee every field stays an empty string, so the receipt is still
            ' drawn with blank employee data.
            If dt2.Rows.Count > 0 Then
                ApeNom_D = dt2.Rows(0).Item("APENOM").ToString
                Cedula_D = dt2.Rows(0).Item("CEDULA").ToString

                ' CDate throws on a null or unparsable DFECING, which sends control to the Catch
                ' and yields the error result.
                FecIng_D = Format(CDate(dt2.Rows(0).Item("DFECING")), "dd/MM/yyyy")
                Tel_D = dt2.Rows(0).Item("TELEFONOS").ToString
                Car_D = dt2.Rows(0).Item("DES_CAR").ToString
                ' Salary is shown with thousands grouping and two decimals, e.g. 1500 becomes
                ' "1,500.00" under a culture that groups with commas.
                Sueldo_D = Format(CDec(dt2.Rows(0).Item("SUESAL")), "##,##0.00")
                EMail_D = dt2.Rows(0).Item("EMAIL").ToString
                Mon_D = dt2.Rows(0).Item("FORCOB").ToString
            End If

            ''Datos de la empresa
            Dim TitularEmp, CodEmp, DirEmp, DirCiu, DirEdo, TelEmp, EmailEmpresa, GerRrhh As String
            ' Only the first row of DTE is read; any further rows are ignored.
            With DTE.Rows(0)
                TitularEmp = .Item("NOM_EMP").ToString
                CodEmp = .Item("RIF").ToString
                DirEmp = .Item("DIR_EMP").ToString
                DirCiu = .Item("CIU_EMP").ToString
                DirEdo = .Item("EDO_EMP").ToString
                TelEmp = .Item("TEL_EMP").ToString
                EmailEmpresa = .Item("CORREOEMPRESA").ToString
                GerRrhh = .Item("GER_RRHH").ToString
            End With
            '''''''''''''' Creando el reporte
            FuentesMono.Registrar()
            ' Missing-logo or other failures from here on are caught below and reported through
            ' the returned string.
            Dim pdfDocument As PdfSharp.Pdf.PdfDocument = New PdfSharp.Pdf.PdfDocument()

            Dim pageAdd As PdfSharp.Pdf.PdfPage
            pageAdd = pdfDocument.AddPage()
            pageAdd.Size = PdfSharp.PageSize.Letter
            pageAdd.Orientation = PdfSharp.PageOrientation.Portrait

            Dim pdfdraw As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pageAdd)
            Dim textformat As PdfSharp.Drawing.XStringFormat = New PdfSharp.Drawing.XStringFormat

            ' Far plus Near makes this format right-aligned and top-aligned, so text drawn with it
            ' ends at the rectangle's right edge, X + 585.
            textformat.Alignment = PdfSharp.Drawing.XStringAlignment.Far
            textformat.LineAlignment = PdfSharp.Drawing.XLineAlignment.Near

            ''''Logo empresa
            Dim imagenPDF As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromFile(Conex.Dir_LogoEmp)

            ' Logo sits top-left in a 150 by 120 box while the company lines are right-aligned
            ' ending at X 600, so both share the top band without overlapping.
            Dim rcLogo As PdfSharp.Drawing.XRect = New PdfSharp.Drawing.XRect(15.0, 10, 150, 120)
            Dim rc As PdfSharp.Drawing.XRect
            pdfdraw.DrawImage(imagenPDF, rcLogo)

            'DATOS EMPRESA
            Dim PosY As Integer = 0
            'Nombre EMPRESA
            rc = New PdfSharp.Drawing.XRect(15, 10, 585, 20)
            ' Rectangle 15 + 585 puts the right edge at 600, near the right margin of the
            ' 612-point-wide Letter page.
            pdfdraw.DrawString(TitularEmp, New PdfSharp.Drawing.XFont("Verdana", 15, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, textformat)
            'RIF EMPRESA
            rc = New PdfSharp.Drawing.XRect(15, 27, 585, 20)
            pdfdraw.DrawString("ID Fiscal: " & CodEmp, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, textformat)
            'teléfono de la empresa
            rc = New PdfSharp.Drawing.XRect(15, 37, 585, 20)
            pdfdraw.DrawString("Telefono: " & TelEmp, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, textformat)
            'Correo de la empresa
            rc = New PdfSharp.Drawing.XRect(15, 47, 585, 20)
            pdfdraw.DrawString("Email: " & EmailEmpresa, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Recibo de Nomina
            PosY = 120
            rc = New PdfSharp.Drawing.XRect(10, PosY, 585, 20)
            ' Receipt title and payroll description are centred across the 585-point band at Y 120
            ' and 135.
            pdfdraw.DrawString("RECIBO DE NOMINA " & CodNom_F, New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopCenter)

            'Nombre de al nomina
            rc = New PdfSharp.Drawing.XRect(15, PosY + 15, 585, 20)
            pdfdraw.DrawString(DesNom_F, New PdfSharp.Drawing.XFont("Verdana", 10, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopCenter)

            'Cargo
            PosY = PosY + 40
            ' PosY becomes 160 here, and the employee block is laid out at fixed offsets from it.
            rc = New PdfSharp.Drawing.XRect(15, PosY, 585, 20)
            pdfdraw.DrawString("Cargo:", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(15, PosY + 10, 585, 20)
            pdfdraw.DrawString(Car_D, New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            Dim lapiz As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)
            ' Separator across the page at Y 180, between the Cargo line and the employee details.
            pdfdraw.DrawLine(lapiz, 15, PosY + 20, 597, PosY + 20) 'Linea de la ficha de Empleado


            'Cedula
            rc = New PdfSharp.Drawing.XRect(20, PosY + 25, 585, 20)
            pdfdraw.DrawString("Cédula: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(50, PosY + 25, 585, 20)
            pdfdraw.DrawString(Cedula_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Ficha
            rc = New PdfSharp.Drawing.XRect(150, PosY + 25, 585, 20)
            pdfdraw.DrawString("Ficha: " & Ficha_F, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Fecha Ingreso
            rc = New PdfSharp.Drawing.XRect(-50, PosY + 25, 585, 20)
            ' A rectangle starting at -50 right-aligns the label to end at X 535, and the date,
            ' drawn from X 10, ends at X 595.
            pdfdraw.DrawString("Fecha Ingreso: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, textformat)
            rc = New PdfSharp.Drawing.XRect(10, PosY + 25, 585, 20)
            pdfdraw.DrawString(FecIng_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Apellidos y Nombres
            rc = New PdfSharp.Drawing.XRect(20, PosY + 37, 585, 20)
            pdfdraw.DrawString("Apellidos y Nombres: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(100, PosY + 37, 585, 20)
            pdfdraw.DrawString(ApeNom_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Telefono
            rc = New PdfSharp.Drawing.XRect(350, PosY + 37, 585, 20)
            pdfdraw.DrawString("Telefono: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(390, PosY + 37, 585, 20)
            pdfdraw.DrawString(Tel_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Salario Mensual Actual
            rc = New PdfSharp.Drawing.XRect(20, PosY + 49, 585, 20)
            pdfdraw.DrawString("Salario Mensual Actual: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(110, PosY + 49, 585, 20)
            pdfdraw.DrawString(Sueldo_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Email
            rc = New PdfSharp.Drawing.XRect(270, PosY + 49, 585, 20)
            pdfdraw.DrawString("Email: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(300, PosY + 49, 585, 20)
            pdfdraw.DrawString(EMail_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Mon_D
            rc = New PdfSharp.Drawing.XRect(20, PosY + 61, 585, 20)
            pdfdraw.DrawString("Forma de cobro: ", New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(85, PosY + 61, 585, 20)
            pdfdraw.DrawString(Mon_D, New PdfSharp.Drawing.XFont("Verdana", 7, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Nomina  las asignaciones y deducciones del Empleado
            PosY = PosY + 75
            ' PosY becomes 235, the Y of the column header row for the concept table.
            Dim Font As New PdfSharp.Drawing.XFont("Verdana", 6, PdfSharp.Drawing.XFontStyle.Bold)
            Dim width As Integer = 585
            Dim height As Integer = 20

            'Concepto
            rc = New PdfSharp.Drawing.XRect(15, PosY, width, height)
            pdfdraw.DrawString("Concepto", Font, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            'Descripcion
            rc = New PdfSharp.Drawing.XRect(65, PosY, width, height)
            pdfdraw.DrawString("Descripción", Font, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            'Ref
            rc = New PdfSharp.Drawing.XRect(-300, PosY, width, height)
            ' Negative X values place right-aligned column edges: Ref ends at 285, Asignaciones at
            ' 385 and Deducciones at 485; each row below reuses the same rectangles so its values
            ' line up under these headers.
            pdfdraw.DrawString("Ref", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Asignaciones
            rc = New PdfSharp.Drawing.XRect(-200, PosY, width, height)
            pdfdraw.DrawString("Asignaciones", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Deducciones  
            rc = New PdfSharp.Drawing.XRect(-100, PosY, width, height)
            pdfdraw.DrawString("Deducciones", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            lapiz = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)
            pdfdraw.DrawLine(lapiz, 15, PosY + 10, 597, PosY + 10) 'Linea del encabezado de la nomina

            ' First concept row at Y 250, just under the header rule drawn at PosY + 10.
            Dim PosFila As Integer = PosY + 15
            Dim FontN As New PdfSharp.Drawing.XFont("Verdana", 6, PdfSharp.Drawing.XFontStyle.Regular)
            Dim FontNg As New PdfSharp.Drawing.XFont("Verdana", 6, PdfSharp.Drawing.XFontStyle.Bold)

            ' Single quotes in both keys are doubled so the filter expression stays valid, e.g. a
            ' ficha of O'B becomes 'O''B' inside the expression.
            For Each dr As DataRow In DT.Select("CodNom='" & Replace(CodNom_F, "'", "''") & "' AND Ficha='" & Replace(Ficha_F, "'", "''") & "'")

                ' Mid keeps at most the first 10 characters of the code and 80 of the trimmed
                ' description; shorter values pass through whole.
                Dim CodCon_T As String = Mid(dr.Item("CODCON").ToString, 1, 10)
                Dim DesConcep_T As String = Mid(Trim(dr.Item("DESCRIP").ToString), 1, 80)
                Dim Refe_T As Decimal = Format(CDec(dr.Item("VALOR").ToString), "##,##0.##")
                Dim Unidad_T As String = dr.Item("UNIDAD").ToString
                Dim Asig_T As String = Format(CDec(dr.Item("ASIG").ToString), "##,##0.00")
                Dim Dedu_T As String = Format(CDec(dr.Item("DEDU").ToString), "##,##0.00")
                ' Totals are summed from the unformatted Decimal values, so the rounding applied
                ' to the display strings does not affect them.
                Dim Asig_Dec As Decimal = CDec(dr.Item("ASIG").ToString)
                Dim Dedu_Dec As Decimal = CDec(dr.Item("DEDU").ToString)
                totalAsig += Asig_Dec
                totalDeduc += Dedu_Dec

                'Codigo del Concepto
                rc = New PdfSharp.Drawing.XRect(15, PosFila, width, height)
                pdfdraw.DrawString(CodCon_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

                'Descripcion del Concepto
                rc = New PdfSharp.Drawing.XRect(65, PosFila, width, height)
                pdfdraw.DrawString(DesConcep_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

                'Valor del Concepto
                rc = New PdfSharp.Drawing.XRect(-300, PosFila, width, height)
                pdfdraw.DrawString(Refe_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

                'Unidad del Concepto
                rc = New PdfSharp.Drawing.XRect(290, PosFila, width, height)
                ' Unit text is left-aligned from X 290, just right of where the Ref column ends at
                ' 285.
                pdfdraw.DrawString(Unidad_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

                'Asignacion del Concepto
                rc = New PdfSharp.Drawing.XRect(-200, PosFila, width, height)
                ' A zero amount leaves its cell blank, so each row normally shows a figure in only
                ' one of the two money columns.
                If CDbl(Asig_T) = 0 Then
                    pdfdraw.DrawString("", FontN, PdfSharp.Drawing.XBrushes.Black, rc, textformat)
                Else
                    pdfdraw.DrawString(Asig_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, textformat)
                End If

                'Deduccion del Concepto
                rc = New PdfSharp.Drawing.XRect(-100, PosFila, width, height)
                If CDbl(Dedu_T) = 0 Then
                    pdfdraw.DrawString("", FontN, PdfSharp.Drawing.XBrushes.Black, rc, textformat)
                Else
                    pdfdraw.DrawString(Dedu_T, FontN, PdfSharp.Drawing.XBrushes.Black, rc, textformat)
                End If

                ' Rows are 10 points apart.
                PosFila = PosFila + 10

                ' A Letter page is 792 points tall, so rows stop past 750 and continue from Y 80
                ' on a fresh page. Rows start at 250 with a 10-point pitch, so the first break
                ' happens when PosFila reaches 760.
                If PosFila > 750 And PosFila < 800 Then
                    ' Continuation pages repeat only the column headers, not the company or
                    ' employee blocks.
                    PosFila = 80
                    ' The new page's column headers go just above its first row, as on page one.
                    PosY = PosFila - 15
                    ' Orientation is not set here, so the continuation page keeps the library's
                    ' default orientation.
                    Dim pageAdd_1 As PdfSharp.Pdf.PdfPage
                    pageAdd_1 = pdfDocument.AddPage()
                    pageAdd_1.Size = PdfSharp.PageSize.Letter
                    ' From here on every drawing call, including the totals, goes to the new page.
                    pdfdraw = PdfSharp.Drawing.XGraphics.FromPdfPage(pageAdd_1)
                    'Concepto
                    rc = New PdfSharp.Drawing.XRect(15, PosY, width, height)
                    pdfdraw.DrawString("Concepto", Font, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
                    'Descripcion
                    rc = New PdfSharp.Drawing.XRect(65, PosY, width, height)
                    pdfdraw.DrawString("Descripción", Font, PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
                    'Ref
                    rc = New PdfSharp.Drawing.XRect(-300, PosY, width, height)
                    pdfdraw.DrawString("Ref", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

                    'Asignaciones
                    rc = New PdfSharp.Drawing.XRect(-200, PosY, width, height)
                    pdfdraw.DrawString("Asignaciones", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

                    'Deducciones  
                    rc = New PdfSharp.Drawing.XRect(-100, PosY, width, height)
                    pdfdraw.DrawString("Deducciones", Font, PdfSharp.Drawing.XBrushes.Black, rc, textformat)

                    lapiz = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)
                    pdfdraw.DrawLine(lapiz, 15, PosY + 10, 597, PosY + 10)
                End If

            Next

            ' The totals and the signature block reach 325 points below the last row; when that
            ' passes the page's 792, they go on a new page.
            If PosFila + 325 > 792 Then
                ' Example: 22 rows leave PosFila at 470, and 470 + 325 = 795 exceeds 792, so the
                ' totals move to a fresh page starting at Y 80; with 21 rows PosFila is 460 and
                ' they stay.
                PosFila = 80
                Dim pageAdd_2 As PdfSharp.Pdf.PdfPage = pdfDocument.AddPage()
                pageAdd_2.Size = PdfSharp.PageSize.Letter
                pdfdraw = PdfSharp.Drawing.XGraphics.FromPdfPage(pageAdd_2)
            End If

            lapiz = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)
            ' Rule separating the last row from the totals.
            pdfdraw.DrawLine(lapiz, 15, PosFila + 5, 597, PosFila + 5)

            'Total Asignacion
            rc = New PdfSharp.Drawing.XRect(-200, PosFila + 10, width, height)
            ' Totals use the same right edges as their columns (385 and 485); deductions are drawn
            ' in red.
            pdfdraw.DrawString(Format(totalAsig, "##,##0.00"), New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Total Deduccion
            rc = New PdfSharp.Drawing.XRect(-100, PosFila + 10, width, height)
            pdfdraw.DrawString(Format(totalDeduc, "##,##0.00"), New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Red, rc, textformat)

            'Total a Cobrar
            rc = New PdfSharp.Drawing.XRect(10, PosFila + 30, width, height)
            ' Net amount, assignments minus deductions, is drawn in blue ending at X 595 on the
            ' row 30 points below the rule, with its label right-aligned to end at X 515.
            pdfdraw.DrawString(Format((totalAsig - totalDeduc), "##,##0.00"), New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Blue, rc, textformat)

            rc = New PdfSharp.Drawing.XRect(-70, PosFila + 30, width, height)
            pdfdraw.DrawString("Total a pagar:", New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, textformat)

            'Total a cobrar en Letras
            Dim strTotal As String = Replace((totalAsig - totalDeduc), ",", ".")
            ' The Decimal-to-String conversion uses the current culture; any comma is turned into
            ' a dot before the text goes to NumLetras, e.g. "1234,50" becomes "1234.50".
            rc = New PdfSharp.Drawing.XRect(15, PosFila + 60, 0, 0)
            ' A zero-size rectangle with TopLeft draws the text starting at the point (15, PosFila
            ' + 60) without a box to wrap in.
            pdfdraw.DrawString(Utilitarios.NumLetras(strTotal), New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            'Huella y Firma
            Dim PosFirma = PosFila + 300
            ' The signature block is laid out relative to PosFirma, 300 points below the last row,
            ' with its caption 100 points above it.
            Dim left = 100
            rc = New PdfSharp.Drawing.XRect(30, PosFirma - 100, width, height)
            pdfdraw.DrawString("RECIBI CONFORME:", New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            rc = New PdfSharp.Drawing.XRect(left, PosFirma, width, height)
            pdfdraw.DrawString("Firma", New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            lapiz = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)
            ' Signature line runs from X 100 to 300, 10 points under the "Firma" caption.
            pdfdraw.DrawLine(lapiz, left, PosFirma + 10, left + 200, PosFirma + 10) 'Linea de la Firma del Empleado

            ' Fingerprint caption starts at X 350, inside the 90-point box drawn from X 330 to
            ' 420.
            rc = New PdfSharp.Drawing.XRect(left + 250, PosFirma, width, height)
            pdfdraw.DrawString("HUELLA DACTILAR", New PdfSharp.Drawing.XFont("Verdana", 6, PdfSharp.Drawing.XFontStyle.Regular), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)

            rc = New PdfSharp.Drawing.XRect(left, PosFirma + 15, width, height)
            pdfdraw.DrawString(ApeNom_D, New PdfSharp.Drawing.XFont("Verdana", 8, PdfSharp.Drawing.XFontStyle.Bold), PdfSharp.Drawing.XBrushes.Black, rc, PdfSharp.Drawing.XStringFormat.TopLeft)
            ' The fingerprint box spans PosFirma-80 to PosFirma+10, so its bottom edge lines up with
            ' the signature line at PosFirma+10.
            rc = New PdfSharp.Drawing.XRect(left + 230, PosFirma - 80, 90, 90)
            ' Plain black pen for the fingerprint box.
            lapiz = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0))
            Dim size As New PdfSharp.Drawing.XSize
            size.Height = 1.0
            size.Width = 1.0
            ' A 1 by 1 corner size gives only slightly rounded corners.
            pdfdraw.DrawRoundedRectangle(lapiz, rc, size)

            ' The file is written only after every page has been drawn; an error before this line
            ' leaves no file saved.
            pdfDocument.Save(Ruta_F)
            pdfDocument.Dispose()

            result = "Reporte Creado"
        Catch ex As Exception
            ' The "Error|" prefix is followed by a line break and the exception message.
            result = "Error|Error creando reporte " & vbNewLine & ex.Message
        End Try
        Return result
    End Function
End Module
