' Implements a WCF client proxy for the licence service. The constructors pass an endpoint
' configuration name, an address or a binding straight to ClientBase, which builds the channel.
' Both lookup methods forward their serial and API key to that channel unchanged.
Option Strict On
Option Explicit On


Namespace ServicioSaint
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiceClient
        Inherits System.ServiceModel.ClientBase(Of ServicioSaint.IService)
        Implements ServicioSaint.IService
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Blocks until the service replies. Communication and fault exceptions from the channel
        ''' reach the caller unchanged.
        ''' </summary>
        Public Function GetLicenseBySerial(ByVal serial As String, ByVal apikey As String) As String Implements ServicioSaint.IService.GetLicenseBySerial
            Return MyBase.Channel.GetLicenseBySerial(serial, apikey)
        End Function

        ''' <summary>
        ''' Returns the channel's task without awaiting it, so any failure surfaces when the caller
        ''' awaits the task.
        ''' </summary>
        Public Function GetLicenseBySerialAsync(ByVal serial As String, ByVal apikey As String) As System.Threading.Tasks.Task(Of String) Implements ServicioSaint.IService.GetLicenseBySerialAsync
            Return MyBase.Channel.GetLicenseBySerialAsync(serial, apikey)
        End Function
    End Class
End Namespace
