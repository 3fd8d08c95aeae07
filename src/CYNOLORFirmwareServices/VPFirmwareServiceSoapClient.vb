Imports System.ServiceModel
Imports System.ServiceModel.Configuration

Namespace CYNOLORFirmwareServices

    ''' <summary>
    ''' Client of the firmware web service at the endpoint named FirmwareServiceSoap in the program's
    ''' configuration file. The endpoint is read here rather than by WCF, since Mono's WCF looks the
    ''' contract up through every type of the program and cannot load the WPF ones. The Task-returning
    ''' calls run the synchronous operation on a worker task, since Mono's WCF client cannot call the
    ''' contract's Task-returning operations.
    ''' </summary>
    Public Class VPFirmwareServiceSoapClient
        Inherits ClientBase(Of CYNOLORFirmwareServiceSoap)
        Implements CYNOLORFirmwareServiceSoap

        ''' <summary>
        ''' Both the binding and the address come from the configuration file. The binding is the
        ''' basicHttpBinding entry named FirmwareServiceSoap, and the address is the endpoint of
        ''' that name.
        ''' </summary>
        Public Sub New()
            MyBase.New(New BasicHttpBinding("FirmwareServiceSoap"), New EndpointAddress(ConfiguredAddress()))
        End Sub

        Private Shared Function ConfiguredAddress() As Uri
            Dim client As ClientSection = ConfigurationManager.GetSection("system.serviceModel/client")
            ' First throws InvalidOperationException when no endpoint has this name, and takes the
            ' earliest one when several do. FirmwareService takes its port from the first endpoint
            ' element of the same file, so the client and the service agree when this endpoint is
            ' listed first.
            Return client.Endpoints.Cast(Of ChannelEndpointElement).First(Function(endpoint) endpoint.Name = "FirmwareServiceSoap").Address
        End Function

        Public Function GetFirmwareVersions(request As GetFirmwareVersionsRequest) As GetFirmwareVersionsResponse Implements CYNOLORFirmwareServiceSoap.GetFirmwareVersions
            ' ClientBase opens Channel on first use. The call blocks until the reply arrives, and
            ' a SOAP fault in that reply is raised as a FaultException.
            Return Channel.GetFirmwareVersions(request)
        End Function

        Public Function GetFirmwareVersionsAsync(request As GetFirmwareVersionsRequest) As Task(Of GetFirmwareVersionsResponse) Implements CYNOLORFirmwareServiceSoap.GetFirmwareVersionsAsync
            ' Any exception from the blocking call is kept in the task and thrown again at Await.
            ' This is how a fault reaches callers of the Async methods.
            Return Task.Run(Function() GetFirmwareVersions(request))
        End Function

        ''' <summary>
        ''' This overload is outside the contract and only wraps its argument in the request and
        ''' body objects.
        ''' </summary>
        Public Function GetFirmwareVersionsAsync(deviceName As String) As Task(Of GetFirmwareVersionsResponse)
            Dim body As New GetFirmwareVersionsRequestBody With {.deviceName = deviceName}
            Return GetFirmwareVersionsAsync(New GetFirmwareVersionsRequest With {.Body = body})
        End Function

        Public Function GetFile(request As GetFileRequest) As GetFileResponse Implements CYNOLORFirmwareServiceSoap.GetFile
            Return Channel.GetFile(request)
        End Function

        Public Function GetFileAsync(request As GetFileRequest) As Task(Of GetFileResponse) Implements CYNOLORFirmwareServiceSoap.GetFileAsync
            Return Task.Run(Function() GetFile(request))
        End Function

        ''' <summary>
        ''' The service appends ".hex" to fileName within the folderName folder. For example,
        ''' ("Capacitance Manometer", "1.10.0") reads Capacitance Manometer/1.10.0.hex.
        ''' </summary>
        Public Function GetFileAsync(folderName As String, fileName As String) As Task(Of GetFileResponse)
            Dim body As New GetFileRequestBody With {.folderName = folderName, .fileName = fileName}
            Return GetFileAsync(New GetFileRequest With {.Body = body})
        End Function

        Public Function GetVersionInformation(request As GetVersionInformationRequest) As GetVersionInformationResponse Implements CYNOLORFirmwareServiceSoap.GetVersionInformation
            Return Channel.GetVersionInformation(request)
        End Function

        Public Function GetVersionInformationAsync(request As GetVersionInformationRequest) As Task(Of GetVersionInformationResponse) Implements CYNOLORFirmwareServiceSoap.GetVersionInformationAsync
            Return Task.Run(Function() GetVersionInformation(request))
        End Function

        ''' <summary>
        ''' The version given is the one the device already has. The answer holds only the notes of
        ''' versions strictly newer than it.
        ''' </summary>
        Public Function GetVersionInformationAsync(deviceName As String, version As String) As Task(Of GetVersionInformationResponse)
            Dim body As New GetVersionInformationRequestBody With {.deviceName = deviceName, .version = version}
            Return GetVersionInformationAsync(New GetVersionInformationRequest With {.Body = body})
        End Function
    End Class

End Namespace
