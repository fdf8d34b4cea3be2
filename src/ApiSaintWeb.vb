Imports Newtonsoft.Json.Linq

''' <summary>
''' The company's data and licence expiry as the licence service gives them for the serial and key
''' of SWNOMPAR. A refusal (fault, error or no answer) leaves every value empty, so the licence
''' counts as expired.
''' </summary>
Module ApiSaintWeb
    Public Api_Rif As String = ""
    Public Api_DescripEmp As String = ""
    Public Api_DirecEmp As String = ""
    Public Api_Telefono As String = ""
    Public Api_Email As String = ""
    ''' <summary>
    ''' yyyy-MM-dd
    ''' </summary>
    Public Api_FechaVenc As String = ""

    ''' <summary>
    ''' Returns True when the service accepted the serial and its answer was read.
    ''' </summary>
    Public Function ConsultarLicencia() As Boolean
        Dim Respuesta As String = ""
        Try
            Dim Par As DataTable = MostrarSWNOMPAR()
            ' Off the UI thread: under Mono a call made there now and then waits out the send timeout
            ' (a minute) and counts as refused.
            Respuesta = Threading.Tasks.Task.Run(Function() New ServicioSaint.ServiceClient().GetLicenseBySerial(Par.Rows(0)("LICSERIAL").ToString, Par.Rows(0)("LICKEY").ToString)).Result
        Catch ex As Exception
        End Try
        Return LeerRespuesta(Respuesta)
    End Function

    ''' <summary>
    ''' Reads the service's JSON answer, fields named as the variables without "Api_".
    ''' </summary>
    Public Function LeerRespuesta(ByVal Respuesta As String) As Boolean
        Dim Datos As JObject = Nothing
        Try
            Datos = JObject.Parse(Respuesta)
        Catch ex As Exception
        End Try
        Api_Rif = Campo(Datos, "Rif")
        Api_DescripEmp = Campo(Datos, "DescripEmp")
        Api_DirecEmp = Campo(Datos, "DirecEmp")
        Api_Telefono = Campo(Datos, "Telefono")
        Api_Email = Campo(Datos, "Email")
        Api_FechaVenc = Campo(Datos, "FechaVenc")
        Return Datos IsNot Nothing
    End Function

    Private Function Campo(ByVal Datos As JObject, ByVal Nombre As String) As String
        If Datos Is Nothing OrElse Datos(Nombre) Is Nothing Then Return ""
        Return Datos(Nombre).ToString
    End Function
End Module
