Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace CYNOLORFirmwareServices

    ''' <summary>
    ''' The SOAP messages of CYNOLORFirmwareServiceSoap. Each body is the element named after the
    ''' operation (or the operation and "Response") in the service's namespace.
    ''' </summary>
    <MessageContract(IsWrapped:=False)>
    Public Class GetFirmwareVersionsRequest
        ''' <summary>
        ''' The Name and Namespace here set the single element that the SOAP Body holds, because
        ''' IsWrapped is False and so no extra wrapper element is added. The FirmwareService program
        ''' picks the operation by this element's local name, so changing Name changes which
        ''' operation is called.
        ''' </summary>
        <MessageBodyMember(Name:="GetFirmwareVersions", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetFirmwareVersionsRequestBody
    End Class

    ''' <summary>
    ''' The data contract namespace also applies to the child elements such as deviceName.
    ''' FirmwareService reads each argument as an element in the service namespace, so a body in
    ''' another namespace would leave its arguments unfound.
    ''' </summary>
    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetFirmwareVersionsRequestBody
        ''' <summary>
        ''' Order fixes where each member's element goes in the body. Without it,
        ''' DataContractSerializer sorts members alphabetically.
        ''' </summary>
        <DataMember(Order:=0)>
        Public deviceName As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class GetFirmwareVersionsResponse
        <MessageBodyMember(Name:="GetFirmwareVersionsResponse", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetFirmwareVersionsResponseBody
    End Class

    ''' <summary>
    ''' Deserialization expects the result element inside the response body to be named after this
    ''' field, that is, the operation name plus "Result".
    ''' </summary>
    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetFirmwareVersionsResponseBody
        <DataMember(Order:=0)>
        Public GetFirmwareVersionsResult As ArrayOfString
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class GetFileRequest
        <MessageBodyMember(Name:="GetFile", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetFileRequestBody
    End Class

    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetFileRequestBody
        ''' <summary>
        ''' The orders keep folderName ahead of fileName. Alphabetical order would put fileName
        ''' first.
        ''' </summary>
        <DataMember(Order:=0)>
        Public folderName As String
        <DataMember(Order:=1)>
        Public fileName As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class GetFileResponse
        <MessageBodyMember(Name:="GetFileResponse", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetFileResponseBody
    End Class

    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetFileResponseBody
        ''' <summary>
        ''' DataContractSerializer carries a Byte() as base64 text, which matches the
        ''' Convert.ToBase64String reply of the FirmwareService program.
        ''' </summary>
        <DataMember(Order:=0)>
        Public GetFileResult As Byte()
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class GetVersionInformationRequest
        <MessageBodyMember(Name:="GetVersionInformation", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetVersionInformationRequestBody
    End Class

    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetVersionInformationRequestBody
        <DataMember(Order:=0)>
        Public deviceName As String
        <DataMember(Order:=1)>
        Public version As String
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class GetVersionInformationResponse
        <MessageBodyMember(Name:="GetVersionInformationResponse", [Namespace]:="http://solbeviofirmware.com/")>
        Public Body As GetVersionInformationResponseBody
    End Class

    <DataContract([Namespace]:="http://solbeviofirmware.com/")>
    Public Class GetVersionInformationResponseBody
        ''' <summary>
        ''' The list holds one string per version newer than the one asked about, and each string is
        ''' that version's notes.
        ''' </summary>
        <DataMember(Order:=0)>
        Public GetVersionInformationResult As ArrayOfString
    End Class

    ''' <summary>
    ''' A list of strings, each sent as a "string" element in the service's namespace.
    ''' </summary>
    <CollectionDataContract([Namespace]:="http://solbeviofirmware.com/", ItemName:="string")>
    Public Class ArrayOfString
        Inherits List(Of String)
    End Class

End Namespace
