' Defines the client-side WCF contract for a SOAP firmware service with three operations: listing
' firmware versions, fetching a file, and getting version information. Each operation appears
' twice, as a blocking call and as a Task-returning async call, and both use the same Action. The
' pair therefore maps to one SOAP operation. Every call takes a message-wrapper request object and
' returns a matching response object, so parameters travel inside those classes rather than as
' method arguments.
Option Strict On
Option Explicit On


Namespace CYNOLORFirmwareServices
    
    ''' <summary>
    ''' ConfigurationName must match the contract attribute of an endpoint in the application
    ''' config, or a proxy built from config cannot find its endpoint; Namespace sets the XML
    ''' namespace of every message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://solbeviofirmware.com/", ConfigurationName:="CYNOLORFirmwareServices.CYNOLORFirmwareServiceSoap")>  _
    Public Interface CYNOLORFirmwareServiceSoap
        
        ''' <summary>
        ''' ReplyAction "*" lets any reply action header pass, so the response is matched by message
        ''' shape only.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetFirmwareVersions", ReplyAction:="*")>  _
        Function GetFirmwareVersions(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetFirmwareVersionsRequest) As WeldeZo.CYNOLORFirmwareServices.GetFirmwareVersionsResponse
        
        ''' <summary>
        ''' Sharing GetFirmwareVersions' Action makes WCF treat this as that operation's async form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetFirmwareVersions", ReplyAction:="*")>  _
        Function GetFirmwareVersionsAsync(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetFirmwareVersionsRequest) As System.Threading.Tasks.Task(Of WeldeZo.CYNOLORFirmwareServices.GetFirmwareVersionsResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetFile", ReplyAction:="*")>  _
        Function GetFile(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetFileRequest) As WeldeZo.CYNOLORFirmwareServices.GetFileResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetFile", ReplyAction:="*")>  _
        Function GetFileAsync(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetFileRequest) As System.Threading.Tasks.Task(Of WeldeZo.CYNOLORFirmwareServices.GetFileResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetVersionInformation", ReplyAction:="*")>  _
        Function GetVersionInformation(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetVersionInformationRequest) As WeldeZo.CYNOLORFirmwareServices.GetVersionInformationResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://solbeviofirmware.com/GetVersionInformation", ReplyAction:="*")>  _
        Function GetVersionInformationAsync(ByVal request As WeldeZo.CYNOLORFirmwareServices.GetVersionInformationRequest) As System.Threading.Tasks.Task(Of WeldeZo.CYNOLORFirmwareServices.GetVersionInformationResponse)
    End Interface
    
End Namespace
