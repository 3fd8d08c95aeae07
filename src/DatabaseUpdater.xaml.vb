' A WPF window for keeping a database table of firmware releases in step with the .hex files on an
' FTP server. On load it fills one DataTable through a SqlDataAdapter and shows it in the grid;
' the adapter's insert, update and delete commands all use FriendlyName and Version as the row
' key. Double-clicking a row puts the form into edit mode by setting EditRow; there Add saves only
' the notes and Delete removes the row and then the file, and Reset returns to add mode. In add
' mode the device folder is created if it is missing, the file is uploaded as Version.hex, and
' only then is the row inserted; if the insert fails, the upload is deleted again.
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports Microsoft.Win32
Imports System.Windows.Media.Animation

Public Class DatabaseUpdater

    Private Shared ReadOnly FTPusername As String = ConfigurationManager.AppSettings("FTPusername")
    Private Shared ReadOnly FTPpassword As String = ConfigurationManager.AppSettings("FTPpassword")
    Private Shared ReadOnly ConnectionString As String = ConfigurationManager.ConnectionStrings("SolbeVioFirmware").ConnectionString
    ''' <summary>
    ''' FTP base URI used for the folder listing. Folder and file names are appended to it with no
    ''' separator, so it must end with a slash for paths such as base + "DevA/1.4.hex" to form.
    ''' </summary>
    Private Shared ReadOnly RemoteTarget As String = ConfigurationManager.AppSettings("RemoteTarget")

    ''' <summary>
    ''' Built once from the settings above and shared by every FTP request.
    ''' </summary>
    Private Shared netCredentials As New NetworkCredential(FTPusername, FTPpassword)

    ''' <summary>
    ''' The one connection used by all four adapter commands; Fill and Update open and close it
    ''' themselves when it is closed.
    ''' </summary>
    Private connection As SqlConnection
    Private da As SqlDataAdapter
    Private dt As DataTable
    Private view As DataView

    Public Property SelectableDevices As ObservableCollection(Of SelectedDeviceMV) = New ObservableCollection(Of SelectedDeviceMV)
    ''' <summary>
    ''' Nothing means add mode and a row means edit mode; OnAddPressed and OnDeletePressed branch on
    ''' this.
    ''' </summary>
    Private Property EditRow As DataRow = Nothing
    ''' <summary>
    ''' Kept as a field because OnAddPressed later opens the chosen file through OpenFile, not
    ''' through the path shown in the text box.
    ''' </summary>
    Private firmwareSelect As OpenFileDialog = New OpenFileDialog

    Private Sub OnLoad() Handles Me.Loaded
        Me.DataContext = Me
        Me.firmwareSelect.Filter = "Firmware (.hex)|*.hex"
        Me.firmwareSelect.Title = "Select Firmware..."
        Me.firmwareSelect.Multiselect = False

        ' Must exist before InitializeDT, which builds every command against it.
        Me.connection = New SqlConnection(ConnectionString)

        InitializeDT()
        InitializeDeviceOptions()

        ' The form starts in add mode, where there is no row to reset or delete.
        ResetButton.IsEnabled = False
        DeleteButton.IsEnabled = False
    End Sub

    Private Sub OnClose() Handles Me.Closed
        connection.Dispose()
    End Sub

    Private Sub InitializeDT()
        ' Version is VarChar, so the descending sort compares text: "9" comes before "10" because
        ' "9" > "1".
        Dim selectCommand As SqlCommand = New SqlCommand("SELECT * FROM SolbeVioFirmware ORDER BY FriendlyName ASC, Version DESC", connection)
        ' VALUES has no column list, so the table's columns must be exactly these five in this
        ' order. The fourth argument of each Add names the source column that Update reads from
        ' each row.
        Dim insertCommand As SqlCommand = New SqlCommand("INSERT INTO SolbeVioFirmware VALUES (@FriendlyName, @IDNString, @ReleaseDate, @Version, @Notes)", connection)
        insertCommand.Parameters.Add("@FriendlyName", SqlDbType.VarChar, 50, "FriendlyName")
        insertCommand.Parameters.Add("@IDNString", SqlDbType.VarChar, 20, "IDNString")
        insertCommand.Parameters.Add("@ReleaseDate", SqlDbType.Date, 0, "ReleaseDate")
        insertCommand.Parameters.Add("@Version", SqlDbType.VarChar, 10, "Version")
        insertCommand.Parameters.Add("@Notes", SqlDbType.NVarChar, 4000, "Notes")
        ' Only Notes can change. The edit form locks device and version because they form the
        ' WHERE key.
        Dim updateCommand As SqlCommand = New SqlCommand("UPDATE SolbeVioFirmware SET Notes = @Notes WHERE FriendlyName = @FriendlyName AND Version = @Version", connection)
        updateCommand.Parameters.Add("@FriendlyName", SqlDbType.VarChar, 50, "FriendlyName")
        updateCommand.Parameters.Add("@Version", SqlDbType.VarChar, 10, "Version")
        updateCommand.Parameters.Add("@Notes", SqlDbType.NVarChar, 4000, "Notes")
        Dim deleteCommand As SqlCommand = New SqlCommand("DELETE FROM SolbeVioFirmware WHERE FriendlyName = @FriendlyName AND Version = @Version", connection)
        deleteCommand.Parameters.Add("@FriendlyName", SqlDbType.VarChar, 50, "FriendlyName")
        deleteCommand.Parameters.Add("@Version", SqlDbType.VarChar, 10, "Version")

        da = New SqlDataAdapter(selectCommand)
        da.InsertCommand = insertCommand
        da.UpdateCommand = updateCommand
        da.DeleteCommand = deleteCommand

        dt = New DataTable
        da.Fill(dt)

        view = dt.DefaultView

        DGrid.ItemsSource = view

        ' Gives the last generated column all remaining width; skipped when no columns were
        ' generated.
        If (DGrid.Columns.Count <> 0) Then
            Dim lastColumn As DataGridColumn

            lastColumn = DGrid.Columns.Last()
            lastColumn.Width = New DataGridLength(1, DataGridLengthUnitType.Star)
        End If
    End Sub

    Private Sub InitializeDeviceOptions()
        ' Cleared first so that a repeat call does not duplicate devices; the order follows the
        ' enumeration of Metadata.Values.
        Me.SelectableDevices.Clear()
        For Each dev As DeviceMetadata In DeviceScanner.Metadata.Values
            Me.SelectableDevices.Add(New SelectedDeviceMV(dev))

        Next
    End Sub

    Private Sub OnFirmwareSelect()
        ' ShowDialog returns a nullable Boolean; only True (OK) copies the path.
        If firmwareSelect.ShowDialog Then
            firmwareFileBox.Text = firmwareSelect.FileName
        End If
    End Sub

    Private Function BuildByteStream(filename As String) As Byte()
        Return File.ReadAllBytes(filename)
    End Function

    Private Sub DateViewOverride(sender As Object, args As DataGridAutoGeneratingColumnEventArgs)
        ' Shows DateTime columns such as ReleaseDate in the current culture's short date format;
        ' the cast expects a generated text column.
        If args.PropertyType Is GetType(DateTime) Then
            CType(args.Column, DataGridTextColumn).Binding.StringFormat = "d"
        End If
    End Sub

    Private Function CheckFTPStatus(ftpStatus As FtpStatusCode) As Boolean
        ' 1xx and 2xx codes count as success. For example, 226 (ClosingData) after an upload gives
        ' True, and 550 (ActionNotTakenFileUnavailable) gives False.
        If ftpStatus >= 100 And ftpStatus < 300 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Linear search by name that returns the first match. Nothing leaves the device selector empty
    ''' in edit mode.
    ''' </summary>
    Private Function FindDeviceMV(fName As String) As SelectedDeviceMV
        For Each sd As SelectedDeviceMV In SelectableDevices
            If sd.FriendlyName = fName Then
                Return sd
            End If
        Next

        Return Nothing
    End Function

    Private Sub DGrid_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Dim row As DataGridRow = sender
        ' Rows whose item is not a DataRowView, such as the new-item placeholder, are ignored.
        Dim rowView As DataRowView = TryCast(row.Item, DataRowView)
        If rowView Is Nothing Then
            Return
        End If

        EditRow = rowView.Row
        SelectDeviceField.IsEnabled = False
        SelectDeviceField.SelectedItem = FindDeviceMV(EditRow.Item("FriendlyName"))
        VersionField.IsEnabled = False
        VersionField.Text = EditRow.Item("Version")
        firmwareFileBox.Text = "Remote Server..."
        FirmwareField.IsEnabled = False
        ' Cleared before appending so that notes from a previously edited row do not pile up.
        NotesField.Document.Blocks.Clear()
        NotesField.AppendText(EditRow.Item("Notes"))
        AddButton.Content = "Save"

        ResetButton.IsEnabled = True
        DeleteButton.IsEnabled = True
    End Sub

    Private Sub ResetClick()
        EditRow = Nothing
        SelectDeviceField.SelectedItem = Nothing
        SelectDeviceField.IsEnabled = True
        VersionField.Text = Nothing
        VersionField.IsEnabled = True
        firmwareFileBox.Text = "Select a file..."
        FirmwareField.IsEnabled = True
        NotesField.Document.Blocks.Clear()

        DeleteButton.IsEnabled = False
        ResetButton.IsEnabled = False
        AddButton.Content = "Add"
    End Sub

    Private Async Sub OnAddPressed()
        If Not EditRow Is Nothing Then
            Dim editedNotes As String = New TextRange(NotesField.Document.ContentStart, NotesField.Document.ContentEnd).Text

            EditRow.Item("Notes") = editedNotes
            Try
                ' Only rows in the Modified state exist here, so only the update command runs.
                da.Update(dt)
            Catch ex As Exception
                ' The grid goes back to the notes that are saved.
                dt.RejectChanges()
                MsgBox("Update failed with message: " & ex.Message, MsgBoxStyle.Critical)
            End Try
        Else
            Dim SelectedDevice As SelectedDeviceMV = SelectDeviceField.SelectedItem
            Dim Version As String = VersionField.Text
            Dim Notes As String = New TextRange(NotesField.Document.ContentStart, NotesField.Document.ContentEnd).Text

            ' LoadFTPFolder returns an empty list on any failure, and that leads to an attempt to
            ' create the folder.
            Dim dirList As List(Of String) = Await LoadFTPFolder(RemoteTarget)
            ' Set while the uploaded file has no saved row; such a file is deleted again below.
            Dim unsavedUpload As Boolean = False

            Try
                ' If no device is selected, SelectedDevice is Nothing and this access throws,
                ' which ends in the Catch below with a message box.
                If Not dirList.Contains(SelectedDevice.FriendlyName) Then
                    ' Exceptions from the folder request are not caught there and land in this
                    ' Catch; a False result stops here before any upload.
                    If Not Await AddDirectoryFTPRequest(SelectedDevice.FriendlyName) Then
                        Return
                    End If
                End If

                ' The remote name is the version plus ".hex". For example, device "DevA" and
                ' version "1.4" give DevA/1.4.hex under the base. AddFileFTPRequest closes the
                ' stream it is given.
                If Await AddFileFTPRequest(firmwareSelect.OpenFile, SelectedDevice.FriendlyName, Version & ".hex") Then
                    unsavedUpload = True
                    Dim row As DataRow

                    row = dt.NewRow
                    row.Item("FriendlyName") = SelectedDevice.FriendlyName
                    row.Item("IDNString") = SelectedDevice.IDNString
                    ' The time of day is dropped when saved, because the insert parameter is
                    ' SqlDbType.Date.
                    row.Item("ReleaseDate") = Date.Now()
                    row.Item("Version") = Version
                    row.Item("Notes") = Notes
                    dt.Rows.Add(row)

                    ' The new row is in the Added state, so the insert command runs for it.
                    da.Update(dt)
                    ' Reached only once the insert has succeeded, so the uploaded file is kept.
                    unsavedUpload = False
                    ResetClick()
                End If
            Catch ex As Exception
                Console.WriteLine("Update failed with message: " & ex.Message)
                MsgBox("Update failed with message: " & ex.Message, MsgBoxStyle.Critical)
                ' A row that was not saved leaves the grid.
                dt.RejectChanges()
            End Try

            ' Runs after the Catch so that the server holds no file without a row. A failed upload
            ' never sets the flag, so nothing is deleted in that case.
            If unsavedUpload Then
                Await DeleteFileFTPRequest(SelectedDevice.FriendlyName, Version & ".hex")
            End If
        End If
    End Sub

    ''' <summary>
    ''' ListDirectory returns one entry per line. Errors are only logged, so the caller cannot tell
    ''' a failed listing from an empty folder.
    ''' </summary>
    Private Async Function LoadFTPFolder(serverStr As String) As Task(Of List(Of String))
        Dim list As List(Of String) = New List(Of String)
        Dim request As FtpWebRequest = WebRequest.Create(serverStr)
        request.Credentials = netCredentials
        request.KeepAlive = False
        request.Method = WebRequestMethods.Ftp.ListDirectory

        Try
            Using response As FtpWebResponse = Await request.GetResponseAsync
                If CheckFTPStatus(response.StatusCode) Then
                    Using stream As StreamReader = New StreamReader(response.GetResponseStream)
                        While Not stream.EndOfStream
                            Dim buff As String = stream.ReadLine
                            list.Add(buff)
                        End While
                    End Using
                Else
                    Console.WriteLine("Failed to enumerate results.")
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine("Failed to enumerate results due to error: " & ex.Message)
        End Try

        Return list
    End Function

    Private Async Function AddDirectoryFTPRequest(folderName As String) As Task(Of Boolean)
        ' The trailing slash marks the URI as a directory. Exceptions from the request are not
        ' caught here and reach the caller.
        Dim request As FtpWebRequest = WebRequest.Create(String.Format("{0}{1}/", RemoteTarget, folderName))
        request.Credentials = netCredentials
        request.KeepAlive = False
        request.Method = WebRequestMethods.Ftp.MakeDirectory

        Using response As FtpWebResponse = Await request.GetResponseAsync
            If CheckFTPStatus(response.StatusCode) Then
                Return True
            Else
                Console.WriteLine("Failed to add directory to the remote.")
                Return False
            End If

        End Using
    End Function

    Private Async Function AddFileFTPRequest(fileStream As FileStream, folderName As String, filename As String) As Task(Of Boolean)
        Dim request As FtpWebRequest = WebRequest.Create(String.Format("{0}{1}/{2}", RemoteTarget, folderName, filename))
        request.Credentials = netCredentials
        request.KeepAlive = False
        request.Method = WebRequestMethods.Ftp.UploadFile
        request.UseBinary = True

        ' Reads and writes in 1024-byte chunks, and each write sends only numBytes. For example, a
        ' 2500-byte file goes as 1024, 1024 and 452 bytes, then a Read of 0 ends the loop.
        Dim bytes = New Byte(1023) {}
        ' Both streams are closed also when opening the request stream or a write fails. The request
        ' stream must be closed before asking for the response, or the upload does not complete.
        Using fileStream
            ' Opening the request stream connects and is outside the Try below, so its exceptions
            ' reach the caller.
            Using requestStream As Stream = request.GetRequestStream
                Dim numBytes = fileStream.Read(bytes, 0, bytes.Length)

                While numBytes <> 0
                    requestStream.Write(bytes, 0, numBytes)
                    numBytes = fileStream.Read(bytes, 0, bytes.Length)

                End While
            End Using
        End Using

        Try
            Using response As FtpWebResponse = Await request.GetResponseAsync
                If CheckFTPStatus(response.StatusCode) Then
                    Return True
                Else
                    Console.WriteLine(String.Format("Failed to write to ftp server due to the following error: {0}", response.StatusDescription))
                    Return False
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine(String.Format("Failed to write to ftp server due to the following unhandled exception: {0}", ex.Message))
        End Try

        ' Reached when getting the response throws.
        Return False
    End Function

    Private Async Function DeleteFileFTPRequest(folderName As String, fileName As String) As Task(Of Boolean)
        ' Failures are logged and return False. The add path ignores the result, and the delete
        ' path only logs success.
        Dim request As FtpWebRequest = WebRequest.Create(String.Format("{0}{1}/{2}", RemoteTarget, folderName, fileName))
        request.Credentials = netCredentials
        request.KeepAlive = False
        request.Method = WebRequestMethods.Ftp.DeleteFile

        Try
            Using response As FtpWebResponse = Await request.GetResponseAsync
                If CheckFTPStatus(response.StatusCode) Then
                    Return True
                Else
                    Console.WriteLine(String.Format("Failed to delete from the ftp server due to the following error: {0}", response.StatusDescription))
                    Return False
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine(String.Format("Failed to delete from the ftp server due to the following unhandled exception: {0}", ex.Message))
        End Try

        Return False
    End Function

    Private Async Sub OnDeletePressed(sender As Object, e As RoutedEventArgs)
        If Not EditRow Is Nothing Then
            ' Both values are read before Delete, because a deleted row's current values can no
            ' longer be read.
            Dim friendlyName As String = EditRow.Item("FriendlyName").ToString
            Dim fileName As String = EditRow.Item("Version").ToString & ".hex"

            ' The database row goes first; the server file is removed only if that delete
            ' succeeds, so no row is left pointing at a deleted file.
            Try
                EditRow.Delete()
                ' Runs the delete command for the one Deleted row; once it succeeds, the row
                ' leaves the table.
                da.Update(dt)
            Catch ex As Exception
                ' The row stays, in the grid as in the database.
                dt.RejectChanges()
                MsgBox("Delete failed with message: " & ex.Message, MsgBoxStyle.Critical)
                Return
            End Try

            ' The row is already gone from the database, so a failed file delete is not undone.
            If Await DeleteFileFTPRequest(friendlyName, fileName) Then
                Console.WriteLine(String.Format("Successfully deleted the file from the file server."))
            End If
            EditRow = Nothing

            ResetClick()
        End If
    End Sub
End Class
