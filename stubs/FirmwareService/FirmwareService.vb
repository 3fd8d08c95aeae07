' Stand-in for the maker's firmware web service, which cannot be had here. It answers the three SOAP 1.1
' operations that WeldeZo's VPFirmwareServiceSoapClient sends, from a folder laid out as the firmware
' database window uploads files: FOLDER/FriendlyName/Version.hex, with the notes of each version in
' FOLDER/FriendlyName/Version.txt beside it. It listens on localhost only, on the port of the endpoint
' in the program's configuration file.
' Start: mono FirmwareService.exe FOLDER path/to/WeldeZo.exe.config
Imports System.IO
Imports System.Net
Imports System.Text

Module FirmwareService
    ReadOnly Service As XNamespace = "http://solbeviofirmware.com/"
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private root As String

    Sub Main(args As String())
        root = args(0)
        Dim endpoint = New Uri(XDocument.Load(args(1)).Descendants("endpoint").First().Attribute("address").Value)
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://localhost:{endpoint.Port}/")
        listener.Start()
        Console.WriteLine($"Firmware service stand-in serving {root} on http://localhost:{endpoint.Port}/")

        Do
            Dim context = listener.GetContext()
            Dim reply As XElement
            Try
                Dim operation = XDocument.Load(context.Request.InputStream).Descendants(Soap + "Body").Elements().First()
                reply = New XElement(Service + (operation.Name.LocalName & "Response"),
                                     New XElement(Service + (operation.Name.LocalName & "Result"), Answer(operation)))
            Catch ex As Exception
                context.Response.StatusCode = 500
                reply = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
            End Try
            Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", reply))
            Dim data = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(data, 0, data.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Argument(operation As XElement, name As String) As String
        Return operation.Element(Service + name).Value
    End Function

    ''' <summary>
    ''' The versions of a device, newest first; none for a device the folder does not hold.
    ''' </summary>
    Private Function Versions(deviceName As String) As IEnumerable(Of String)
        Dim folder = Path.Combine(root, deviceName)
        If Not Directory.Exists(folder) Then Return {}
        Return Directory.GetFiles(folder, "*.hex").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderByDescending(Function(v) New Version(v))
    End Function

    Private Function Answer(operation As XElement) As Object
        Select Case operation.Name.LocalName
            Case "GetFirmwareVersions"
                Return Versions(Argument(operation, "deviceName")).Select(Function(v) New XElement(Service + "string", v))
            Case "GetFile"
                Dim file = Path.Combine(root, Argument(operation, "folderName"), Argument(operation, "fileName") & ".hex")
                Return Convert.ToBase64String(IO.File.ReadAllBytes(file))
            Case "GetVersionInformation"
                Dim deviceName = Argument(operation, "deviceName")
                Dim current = New Version(Argument(operation, "version"))
                Return Versions(deviceName).Where(Function(v) New Version(v) > current).Select(
                    Function(v) New XElement(Service + "string", IO.File.ReadAllText(Path.Combine(root, deviceName, v & ".txt"))))
        End Select
        Throw New NotSupportedException($"Unknown operation {operation.Name.LocalName}.")
    End Function
End Module
