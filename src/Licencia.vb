''' <summary>
''' Days of licence, counted from the payroll server's date (FechaSaint): the product's cloud
''' registration (DMXREGPROD) and the licence service's expiry. No registration or no answer
''' gives 0 days.
''' </summary>
Module Licencia
    ''' <summary>
    ''' Days from FechaSaint to DMXREGPROD.FechaFin.
    ''' </summary>
    Public Function DiasLic() As Integer
        Dim FechaFin As String = VerCampoProdNube("FechaFin")
        If Not IsDate(FechaFin) Then Return 0
        Return DateDiff(DateInterval.Day, FechaSaint.Date, CDate(FechaFin).Date)
    End Function

    ''' <summary>
    ''' Days since DMXREGPROD.UltValidac.
    ''' </summary>
    Public Function DiasSinValidar() As Integer
        Dim UltValidac As String = VerCampoProdNube("UltValidac")
        If Not IsDate(UltValidac) Then Return 0
        Return DateDiff(DateInterval.Day, CDate(UltValidac).Date, FechaSaint.Date)
    End Function

    ''' <summary>
    ''' Days to the licence service's expiry; 0 when the service refuses.
    ''' </summary>
    Public Function DiasLicApi() As Integer
        If Not ConsultarLicencia() Then Return 0
        Dim FechaVenc As Date
        If Not Date.TryParseExact(Api_FechaVenc, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, FechaVenc) Then Return 0
        Return DateDiff(DateInterval.Day, FechaSaint.Date, FechaVenc)
    End Function

    Public Function TipoLic() As Integer
        Dim Tipo As String = VerCampoProdNube("TipoLic")
        Return If(IsNumeric(Tipo), CInt(Tipo), 0)
    End Function

    ''' <summary>
    ''' Records a validation in the cloud only when the licence service accepts the serial.
    ''' </summary>
    Public Sub InsertarReg()
        If ConsultarLicencia() Then
            UpdateUltValidac()
        Else
            MsgBox("No se pudo validar la licencia, intente de nuevo o llame a su representante", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' The licence state that the licence screen (Form3) shows.
    ''' </summary>
    Public Function MostrarLicencia() As Consulta_CNX_APP
        Dim Consulta As New Consulta_CNX_APP With {
            .LicenciaGuardada = My.Settings.LicenSaintClient,
            .TipoLic = VerCampoProdNube("TipoLic"),
            .FechaExpLicSaint = If(ConsultarLicencia(), Api_FechaVenc, ""),
            .DiasLicApp = DiasLic()}
        Dim Fecha As String = VerCampoProdNube("FechaIni")
        If IsDate(Fecha) Then Consulta.FechaIni = CDate(Fecha)
        Fecha = VerCampoProdNube("FechaFin")
        If IsDate(Fecha) Then Consulta.FechaExp = CDate(Fecha)
        Fecha = VerCampoProdNube("UltValidac")
        If IsDate(Fecha) Then Consulta.FechaUltV = CDate(Fecha)
        Return Consulta
    End Function
End Module
