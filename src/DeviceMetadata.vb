Imports System.Xml.Serialization

''' <summary>
''' The settings of one device type, read by DeviceScanner.LoadSettings from an element of
''' Scripts/ScriptConfig.xml. Settings holds that element itself, for the attributes that are not
''' read into properties here (WizardName, MainAppFile and the wizards' own).
''' </summary>
Public Class DeviceMetadata
    <XmlAttribute()>
    Public Property FriendlyName As String

    <XmlAttribute()>
    Public Property IDNString As String

    <XmlAttribute("NeedsRestart")>
    Public Property Restart As Boolean

    ''' <summary>
    ''' The script in the Scripts folder that flashes a firmware file onto this type of device.
    ''' </summary>
    <XmlAttribute("BootloadScript")>
    Public Property Script As String

    Public Property PortSettings As New SerialPortSettings

    <XmlIgnore()>
    Public Property Settings As XElement
End Class
