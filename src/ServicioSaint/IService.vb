' WCF client contract for a service that takes a serial and an API key and returns a string,
' offered as blocking and Task-based calls.
Namespace ServicioSaint
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServicioSaint.IService")>  _
    Public Interface IService
        
        ''' <summary>
        ''' Uses the same SOAP action and reply action as the async variant, so both send one
        ''' message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetLicenseBySerial", ReplyAction:="http://tempuri.org/IService/GetLicenseBySerialResponse")>  _
        Function GetLicenseBySerial(ByVal serial As String, ByVal apikey As String) As String
        
        ''' <summary>
        ''' Returns a Task rather than blocking while the reply arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetLicenseBySerial", ReplyAction:="http://tempuri.org/IService/GetLicenseBySerialResponse")>  _
        Function GetLicenseBySerialAsync(ByVal serial As String, ByVal apikey As String) As System.Threading.Tasks.Task(Of String)
        
    End Interface
    
End Namespace
