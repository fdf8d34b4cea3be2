Imports Recibos
Imports UglyToad.PdfPig

Public Class ReporteTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so DTE is reloaded here even after the error test
    ''' empties it.
    ''' </summary>
    Public Sub New()
        Preparar()
        DTE = MostrarSWNOMPAR()
    End Sub

    <Fact>
    Public Sub ReciboDeDosPaginasLlevaNombreTotalesYMontoEnLetras()
        Dim Mensaje As String = ""
        Dim Conceptos As DataTable = MostrarNominasMDT(Base, "3", "00001", Mensaje)
        Dim Ruta As String = IO.Path.Combine(IO.Path.GetTempPath, "Nom_3_Ficha_00001.pdf")
        ' CrearReportReciboNom returns "Reporte Creado" on success and writes the PDF to Ruta.
        Assert.Equal("Reporte Creado", CrearReportReciboNom(Conceptos, "3", "00001", Ruta, "QUINCENA", Base))
        ' 1200 + 60 (bono) + 55 lines of 13.50 to 67.50 = 3487.50; 48 + 6 + 12 deducted.
        Using Documento As PdfDocument = PdfDocument.Open(Ruta)
            Assert.Equal(2, Documento.NumberOfPages)
            ' Spaces are stripped from the text of all pages so that words split or spaced by the
            ' layout still match the spaceless expected strings.
            Dim Texto As String = String.Concat(Documento.GetPages.Select(Function(P) P.Text)).Replace(" ", "")
            ' On the second page the column headers stand above its first row.
            Dim Palabras = Documento.GetPage(2).GetWords()
            ' PDF coordinates grow upward, so a larger Bottom means the header "Concepto" lies
            ' above the row "H047".
            Assert.True(Palabras.First(Function(P) P.Text = "Concepto").BoundingBox.Bottom > Palabras.First(Function(P) P.Text = "H047").BoundingBox.Top)
            ' Net pay is 3487.50 - 66.00 = 3421.50, and that figure is the one spelled out in
            ' words.
            For Each Esperado In {"PEREZANAMARIA", "3,487.50", "66.00", "3,421.50", "TRESMILCUATROCIENTOSVEINTIUNOCON50/100", "HORASEXTRASDELTURNO55"}
                Assert.Contains(Esperado, Texto)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TreintaConceptosDejanTotalesYFirmaDentroDeLaPagina()
        Dim Mensaje As String = ""
        Dim Conceptos As DataTable = MostrarNominasMDT(Base, "3", "00001", Mensaje)
        ' Rows are removed from the last one down to index 30, which leaves exactly rows 0 to 29,
        ' and going backward keeps the remaining indices valid.
        For i As Integer = Conceptos.Rows.Count - 1 To 30 Step -1
            Conceptos.Rows.RemoveAt(i)
        Next
        Dim Ruta As String = IO.Path.Combine(IO.Path.GetTempPath, "Nom_3_Ficha_00001_30.pdf")
        Assert.Equal("Reporte Creado", CrearReportReciboNom(Conceptos, "3", "00001", Ruta, "QUINCENA", Base))
        Using Documento As PdfDocument = PdfDocument.Open(Ruta)
            Dim Palabras = Documento.GetPages.SelectMany(Function(P) P.GetWords).ToList
            Assert.Contains(Palabras, Function(P) P.Text = "HUELLA")
            ' A negative Bottom would put a word below the lower edge of the page, and the word's
            ' text serves as the failure message.
            Assert.All(Palabras, Sub(P) Assert.True(P.BoundingBox.Bottom >= 0, P.Text))
        End Using
    End Sub

    <Fact>
    Public Sub SinDatosDeEmpresaDevuelveError()
        ' With an empty DTE the report must return a message beginning "Error|" instead of
        ' throwing.
        DTE = New DataTable
        Dim Mensaje As String = ""
        Dim Resultado As String = CrearReportReciboNom(MostrarNominasMDT(Base, "4", "00001", Mensaje), "4", "00001", IO.Path.Combine(IO.Path.GetTempPath, "x.pdf"), "VACACIONES", Base)
        Assert.StartsWith("Error|", Resultado)
    End Sub
End Class
