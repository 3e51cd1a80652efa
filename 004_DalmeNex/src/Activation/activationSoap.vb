' Declares the client-side WCF contract for a SOAP activation service with two operations, account
' lookup and final activation key retrieval. Each operation has a blocking form and a
' Task-returning form sharing one SOAP action, so callers can use either.
Namespace Activation
    
    ''' <summary>
    ''' The ConfigurationName string must match the contract name in the client endpoint
    ''' configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Activation.activationSoap")>  _
    Public Interface activationSoap
        
        ''' <summary>
        ''' XmlSerializer handles the DataSet reply, and SupportFaults lets SOAP faults reach the
        ''' caller as FaultException.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAccount", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetAccount(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal objAuthentication As Authentication) As System.Data.DataSet
        
        ''' <summary>
        ''' The shared Action and Async suffix make WCF treat this as the same operation as
        ''' GetAccount.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAccount", ReplyAction:="*")>  _
        Function GetAccountAsync(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal objAuthentication As Authentication) As System.Threading.Tasks.Task(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Takes the same credentials as GetAccount plus a client MAC address string, and returns
        ''' the key as a string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetFinalActivationKey", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetFinalActivationKey(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal strClientMacAddress As String, ByVal objAuthentication As Authentication) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetFinalActivationKey", ReplyAction:="*")>  _
        Function GetFinalActivationKeyAsync(ByVal strEmail As String, ByVal strPassword As String, ByVal strActivationKey As String, ByVal strClientMacAddress As String, ByVal objAuthentication As Authentication) As System.Threading.Tasks.Task(Of String)
    End Interface
    
End Namespace
