Option Strict Off
Option Explicit On


Namespace Activation
    
    ''' <summary>
    ''' WCF client proxy for the activationSoap contract: ClientBase creates the channel from the
    ''' endpoint or binding chosen by the constructor, and each operation passes its arguments
    ''' unchanged to MyBase.Channel and returns whatever the service sends back.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class activationSoapClient
        Inherits System.ServiceModel.ClientBase(Of DalmeNex.Activation.activationSoap)
        Implements DalmeNex.Activation.activationSoap
        
        ''' <summary>
        ''' Takes the endpoint for the activationSoap contract from the application configuration
        ''' file.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Uses the configuration endpoint element that has this name.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration endpoint, but this address string replaces the configured
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the channel from code alone, with no configuration lookup.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks until the service replies; the account data comes back as a DataSet, and service
        ''' or transport faults are raised as exceptions from the channel.
        ''' </summary>
        Public Function GetAccount(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal objAuthentication As DalmeNex.Activation.Authentication) As System.Data.DataSet Implements DalmeNex.Activation.activationSoap.GetAccount
            Return MyBase.Channel.GetAccount(strEmail, strPassword, strActivationKey, objAuthentication)
        End Function
        
        Public Function GetAccountAsync(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal objAuthentication As DalmeNex.Activation.Authentication) As System.Threading.Tasks.Task(Of System.Data.DataSet) Implements DalmeNex.Activation.activationSoap.GetAccountAsync
            Return MyBase.Channel.GetAccountAsync(strEmail, strPassword, strActivationKey, objAuthentication)
        End Function
        
        ''' <summary>
        ''' Sends the client MAC address string along with the credentials and activation key, and
        ''' returns the service's key string as it arrives.
        ''' </summary>
        Public Function GetFinalActivationKey(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal strClientMacAddress As String, ByVal objAuthentication As DalmeNex.Activation.Authentication) As String Implements DalmeNex.Activation.activationSoap.GetFinalActivationKey
            Return MyBase.Channel.GetFinalActivationKey(strEmail, strPassword, strActivationKey, strClientMacAddress, objAuthentication)
        End Function
        
        ''' <summary>
        ''' Task-based form of GetFinalActivationKey; the task completes with the same string that
        ''' the synchronous call would return.
        ''' </summary>
        Public Function GetFinalActivationKeyAsync(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal strClientMacAddress As String, ByVal objAuthentication As DalmeNex.Activation.Authentication) As System.Threading.Tasks.Task(Of String) Implements DalmeNex.Activation.activationSoap.GetFinalActivationKeyAsync
            Return MyBase.Channel.GetFinalActivationKeyAsync(strEmail, strPassword, strActivationKey, strClientMacAddress, objAuthentication)
        End Function
    End Class
End Namespace
