Imports CircularProgressBar
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.ComponentModel
Public Class Form1

    ''' <summary>
    ''' Becomes True once the downloaded version file has been read. It decides whether the
    ''' completion handler treats a finished download as the version file or as the update package,
    ''' and whether the timer enables the update button.
    ''' </summary>
    Dim readlist As Boolean
    ''' <summary>
    ''' Parent folder of this updater's startup folder, with a trailing backslash. It is used as the
    ''' install location for launching the executable. The %appdata% placeholder in the file list
    ''' expands to the same path.
    ''' </summary>
    Dim strAppData As String = Directory.GetParent(Application.StartupPath).FullName & "\"
    Dim timer1 As Timer
    ''' <summary>
    ''' Second line of cfaupdate.txt. It is written to cfa.txt only after every listed file copies
    ''' without failure.
    ''' </summary>
    Dim strNewVer As String

    ''' <summary>
    ''' Runs once per second until the named process has exited. Only then is the button relabeled
    ''' and enabled, and only if the version file was read, so an update cannot start while the
    ''' application is running.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        Dim blnProcessRunning As Boolean = Process.GetProcessesByName("ConnectFEA").Length > 0
        If blnProcessRunning = True Then
            progbar.SuperscriptText = ""
            progbar.Value = 0
        Else
            timer1.Stop()
            btnUpdate.Text = "Update Now"
            progbar.Text = "Ready"
            progbar.SuperscriptText = ""
            progbar.Value = 0
            btnUpdate.Enabled = readlist
        End If
    End Sub

    ''' <summary>
    ''' Progress is shown only while the button reads "Update Now". Downloads that finish before the
    ''' timer relabels the button leave the progress ring untouched.
    ''' </summary>
    Private Sub WebClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        If btnUpdate.Text = "Update Now" Then
            progbar.Value = e.ProgressPercentage
            progbar.Text = e.ProgressPercentage
            progbar.Refresh()
            Me.Refresh()
            progbar.SuperscriptText = "%"
        End If
    End Sub

    Private Sub WebClient_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf e.Cancelled Then
            progbar.Text = "Cancelled"
            MessageBox.Show("Download cancelled.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The first successful completion is the version file fetched at load; any later one
            ' is the update package.
            If readlist = False Then
                txtInfo.Text = ""
                Using sr As New StreamReader(Path.Combine(Application.StartupPath, "cfaupdate.txt"))
                    ' The first line of cfaupdate.txt is skipped, and the second holds the latest
                    ' version.
                    strNewVer = sr.ReadLine()
                    strNewVer = sr.ReadLine()
                End Using
                ' cfa.txt holds the installed version, which this updater rewrites after a fully
                ' successful update.
                Dim vercurrent = File.ReadAllText(Application.StartupPath & "\cfa.txt")
                txtInfo.Text = "Latest Version: " & strNewVer & vbCrLf & "Installed Version: " & vercurrent & vbCrLf
                txtInfo.Text += vbCrLf & "Locations: " & vbCrLf & vbCrLf & "ConnectFEA Install Path: " & strAppData & vbCrLf
                readlist = True
                progbar.Text = "Ready"
            Else
                txtInfo.Text = "ConnectFEA is now up to date!"
                btnUpdate.Visible = True
                btnUpdate.Text = "Close and Restart ConnectFEA"
                progbar.Text = "Done"
            End If


        End If
    End Sub

    ''' <summary>
    ''' Empties the temp folder because ZipFile.ExtractToDirectory in the update path throws if an
    ''' extracted file already exists there.
    ''' </summary>
    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clear Temp folder
        Dim strTempFiles As String() = Directory.GetFiles(Path.Combine(Application.StartupPath, "temp"), "*.*", SearchOption.AllDirectories)
        For Each strFile As String In strTempFiles
            My.Computer.FileSystem.DeleteFile(strFile)
        Next


        txtInfo.Text = "Waiting for ConnectFEA.exe to exit..."
        progbar.Text = "..."
        progbar.SuperscriptText = ""
        progbar.Value = 0

        Try
            btnUpdate.Enabled = False
            ' UpdateUrl is concatenated directly with the file name, so the configured value must
            ' end with a path separator.
            Dim fileurl As String = ConfigurationManager.AppSettings("UpdateUrl") & "cfaupdate.txt"

            Using client = New WebClient
                AddHandler client.DownloadProgressChanged, AddressOf WebClient_DownloadProgressChanged
                AddHandler client.DownloadFileCompleted, AddressOf WebClient_DownloadFileCompleted
                ' Start the asynchronous download.
                Await client.DownloadFileTaskAsync(New Uri(fileurl), Application.StartupPath & "\cfaupdate.txt")
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The timer starts whether or not the version download succeeded. If it failed,
            ' readlist stays False and the button stays disabled.
            timer1 = New Timer()
            timer1.Interval = 1000
            AddHandler timer1.Tick, AddressOf Timer_Tick
            timer1.Start()
            btnUpdate.Enabled = False
        End Try

    End Sub


    Private Async Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        ' The button text selects the mode: after an update it relaunches the installed executable
        ' and closes; otherwise it downloads and applies the package.
        If btnUpdate.Text = "Close and Restart ConnectFEA" Then
            Process.Start(strAppData & "ConnectFEA.exe")
            Me.Close()
        Else
            Dim blnNoErrors As Boolean = True
            txtInfo.Text = "Attempting to download the ConnectFEA update..."
            progbar.Text = "Busy"
            Try
                btnUpdate.Visible = False
                Dim fileurl As String = ConfigurationManager.AppSettings("UpdateUrl") & "CFAUpdate.zip"

                Using client = New WebClient
                    ' Subscribe to events
                    AddHandler client.DownloadProgressChanged, AddressOf WebClient_DownloadProgressChanged
                    AddHandler client.DownloadFileCompleted, AddressOf WebClient_DownloadFileCompleted
                    ' Start the asynchronous download.
                    Await client.DownloadFileTaskAsync(New Uri(fileurl), Application.StartupPath & "\CFAUpdate.zip")
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                blnNoErrors = False
            Finally
                ' Files are applied only when the download raised no exception; otherwise the
                ' button is shown again so the user can retry.
                If blnNoErrors = True Then
                    Dim strZipPath As String = Path.Combine(Application.StartupPath, "CFAUpdate.zip")
                    Dim strInfoPath As String = Path.Combine(Application.StartupPath, "cfaupdate.txt")
                    Dim strTempPath As String = Path.Combine(Application.StartupPath, "temp")
                    Directory.CreateDirectory(strTempPath)

                    ZipFile.ExtractToDirectory(strZipPath, strTempPath)

                    ' Only lines after the "--List--" marker are instructions. Each one with a "|"
                    ' is "source | destination", and lines without "|" are ignored. For example,
                    ' "bin\a.dll | %appdata%lib\" copies temp\bin\a.dll to the parent folder's
                    ' lib\a.dll. Fields after the second "|" are ignored.
                    Dim strLines = File.ReadAllLines(strInfoPath)
                    Dim blnReadList As Boolean = False
                    For Each strLine As String In strLines
                        If strLine = "--List--" Then
                            blnReadList = True
                        Else
                            If blnReadList = True Then
                                If strLine.Contains("|") Then
                                    Dim strDetails = strLine.Split("|")
                                    Dim strSource As String = strDetails(0).Trim
                                    Dim strDestination As String = strDetails(1).Trim
                                    ' Destinations are folder prefixes, so the source file name is
                                    ' appended below. A trailing backslash makes GetDirectoryName
                                    ' return that folder itself, which is then created if absent.
                                    strDestination = strDestination.Replace("%appdata%", Directory.GetParent(Application.StartupPath).FullName & "\")
                                    strDestination = strDestination.Replace("%docs%", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\ZALMETIX\Connection\")
                                    Dim dirName As String = Path.GetDirectoryName(strDestination)
                                    If Not Directory.Exists(dirName) Then
                                        Directory.CreateDirectory(dirName)
                                    End If
                                    Try
                                        ' Existing files are overwritten. A failure on one file is
                                        ' recorded and does not stop the remaining copies.
                                        File.Copy(Path.Combine(strTempPath, strSource), strDestination & Path.GetFileName(strSource), True)
                                        txtInfo.Text += vbCrLf & strDestination & Path.GetFileName(strSource) & " -- Success"
                                    Catch ex As Exception
                                        txtInfo.Text += vbCrLf & strDestination & Path.GetFileName(strSource) & " -- Failed (" & ex.ToString & ")"
                                        ' The red colour of btnError doubles as the failure flag
                                        ' checked after the loop.
                                        btnError.ForeColor = Color.Red

                                    End Try
                                End If
                            End If
                        End If
                    Next
                    ' The package and version file are deleted in both outcomes.
                    My.Computer.FileSystem.DeleteFile(strZipPath)
                    My.Computer.FileSystem.DeleteFile(strInfoPath)
                    ' On partial failure cfa.txt is not rewritten, so the installed version still
                    ' reads as the old one. The progress ring is hidden to expose the detailed
                    ' output.
                    If btnError.ForeColor = Color.Red Then
                        txtInfo.Text += vbCrLf & "ConnectFEA Partially Updated"
                        btnUpdate.Text = "Close and Restart ConnectFEA"
                        MsgBox("Some issues prevented the update from completing successfully. Please refer to the output window for specific details.", MsgBoxStyle.Critical, "ConnectFEA Update")
                        progbar.Visible = False
                    Else
                        File.WriteAllText(Application.StartupPath & "\cfa.txt", strNewVer)
                        txtInfo.Text += vbCrLf & "ConnectFEA is now up to date!"
                        btnUpdate.Text = "Close and Restart ConnectFEA"
                    End If
                Else
                    txtInfo.Text = "ConnectFEA was not able to update!"
                    btnUpdate.Visible = True
                End If

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles the progress ring so the output text underneath can be shown or hidden.
    ''' </summary>
    Private Sub btnError_Click(sender As Object, e As EventArgs) Handles btnError.Click
        progbar.Visible = Not progbar.Visible
    End Sub
End Class
