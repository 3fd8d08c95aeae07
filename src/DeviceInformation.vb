''' <summary>
''' An object containing metadata about a given device (metadata such as baud rate, whether
''' the device needs to restart, the friendly name, etc.
''' </summary>
Public Class DeviceInformation
    ''' <summary>
    ''' These fields are set only in the constructor and nothing changes them afterwards.
    ''' </summary>
    Private _Version As String
    Private _COM As String
    Private _Metadata As DeviceMetadata

    ''' <summary>
    ''' Gets a user-friendly name for the device to use in displaying
    ''' </summary>
    Public ReadOnly Property FriendlyName As String
        Get
            ' FriendlyName, IDNString and NeedsRestart all read through Metadata, so they throw if
            ' the instance was built with a Nothing mData.
            Return Me.Metadata.FriendlyName
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return _Version
        End Get
    End Property

    Public ReadOnly Property COM As String
        Get
            Return _COM
        End Get
    End Property

    Public ReadOnly Property IDNString As String
        Get
            Return Me.Metadata.IDNString
        End Get
    End Property

    Public ReadOnly Property NeedsRestart() As Boolean
        Get
            Return Me.Metadata.Restart
        End Get
    End Property

    Public ReadOnly Property Metadata() As DeviceMetadata
        Get
            Return _Metadata
        End Get
    End Property

    Public Sub New(mData As DeviceMetadata, comport As String, v As String)
        _COM = comport
        _Version = v
        _Metadata = mData
    End Sub

    Public Overrides Function ToString() As String
        ' For example, FriendlyName "Sensor" on port "COM3" gives "Sensor (COM3)".
        Return $"{Me.FriendlyName} ({Me.COM})"
    End Function
End Class
