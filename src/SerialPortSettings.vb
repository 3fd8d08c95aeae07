' Holds serial line parameters behind IPortSetting and serializes each one as an XML attribute, so
' a stored profile reads like BaudRate="9600" StopBits="One".
Imports System.Xml.Serialization

Public Class SerialPortSettings
    Implements IPortSetting
    ''' <summary>
    ''' Defaults are 9600 baud, 8 data bits, one stop bit, no parity and no handshake. XmlSerializer
    ''' runs this constructor before it fills attributes, so any attribute missing from stored XML
    ''' keeps its default.
    ''' </summary>
    Sub New()
        BaudRate = 9600
        DataBits = 8
        StopBits = IO.Ports.StopBits.One
        Parity = IO.Ports.Parity.None
        Handshake = IO.Ports.Handshake.None
    End Sub

    Private _BaudRate As Integer
    <XmlAttributeAttribute()>
    Public Property BaudRate As Integer Implements IPortSetting.BaudRate
        Get
            Return _BaudRate
        End Get
        Set(value As Integer)
            ' Setters store any value as given, with no range checks.
            _BaudRate = value
        End Set
    End Property

    Private _DataBits As Integer
    <XmlAttributeAttribute()>
    Public Property DataBits As Integer Implements IPortSetting.DataBits
        Get
            Return _DataBits
        End Get
        Set(value As Integer)
            _DataBits = value
        End Set
    End Property


    ''' <summary>
    ''' Enum-typed settings serialize as member names such as One or None rather than as numbers.
    ''' </summary>
    Private _StopBits As IO.Ports.StopBits
    <XmlAttributeAttribute()>
    Public Property StopBits As IO.Ports.StopBits Implements IPortSetting.StopBits
        Get
            Return _StopBits
        End Get
        Set(value As IO.Ports.StopBits)
            _StopBits = value
        End Set
    End Property


    Private _Parity As IO.Ports.Parity
    <XmlAttributeAttribute()>
    Public Property Parity As IO.Ports.Parity Implements IPortSetting.Parity
        Get
            Return _Parity
        End Get
        Set(value As IO.Ports.Parity)
            _Parity = value
        End Set
    End Property


    Private _Handshake As IO.Ports.Handshake
    <XmlAttributeAttribute()>
    Public Property Handshake As IO.Ports.Handshake Implements IPortSetting.Handshake
        Get
            Return _Handshake
        End Get
        Set(value As IO.Ports.Handshake)
            _Handshake = value
        End Set
    End Property

End Class
