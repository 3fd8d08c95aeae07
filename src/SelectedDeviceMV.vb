''' <summary>
''' Wraps a DeviceMetadata so that list controls show its friendly name through ToString, and
''' exposes that name and the IDN string read-only.
''' </summary>
Public Class SelectedDeviceMV
    Public dMData As DeviceMetadata
    ReadOnly Property FriendlyName As String
        Get
            Return dMData.FriendlyName
        End Get
    End Property
    ReadOnly Property IDNString As String
        Get
            Return dMData.IDNString
        End Get

    End Property
    Overrides Function ToString() As String
        Return FriendlyName
    End Function
    Sub New(dMetaData As DeviceMetadata)
        dMData = dMetaData
    End Sub
End Class
