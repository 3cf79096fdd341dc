Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports ConnectFEA_Update
Imports Xunit

' Drives Form1 as the program shows it, against update files served on 127.0.0.1 (see App.config).
Public Class Form1Tests
    Shared ReadOnly Startup As String = Application.StartupPath
    ''' <summary>
    ''' AppData is the parent of the test host's folder: an entry sent to %appdata%sub\ is expected
    ''' under it.
    ''' </summary>
    Shared ReadOnly AppData As String = Directory.GetParent(Startup).FullName
    Shared ReadOnly Served As String = Path.Combine(Startup, "served")
    ''' <summary>
    ''' Entries sent to %docs% are expected to land in this fixed folder under My Documents.
    ''' </summary>
    Shared ReadOnly Docs As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "ZALMETIX", "Connection")
    ''' <summary>
    ''' Shared initializers run in the order written, so Served is already set when the serving
    ''' thread first reads it.
    ''' </summary>
    Shared ReadOnly Server As HttpListener = StartServer()

    Private Shared Function StartServer() As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:8765/")
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Do
                    Dim context = listener.GetContext()
                    ' A request path maps straight onto the served folder. For example, GET
                    ' /cfaupdate.txt reads served/cfaupdate.txt, and an absent file gets a 404,
                    ' which FailedDownloadSaysItCouldNotUpdate relies on.
                    Dim file = Path.Combine(Served, context.Request.Url.AbsolutePath.TrimStart("/"c))
                    If IO.File.Exists(file) Then
                        Dim bytes = IO.File.ReadAllBytes(file)
                        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                    Else
                        context.Response.StatusCode = 404
                    End If
                    ' Closing each response lets the client finish its download before the next
                    ' GetContext.
                    context.Response.Close()
                Loop
            End Sub) With {.IsBackground = True}
        serve.Start()
        Return listener
    End Function

    ' Serves an update list of version 2.0 with the given lines and a zip holding the given files.
    Private Shared Sub Serve(listLines As String(), zipFiles As String())
        ' Wiping the folder drops any zip from an earlier test, so passing Nothing really leaves
        ' the zip unserved.
        If Directory.Exists(Served) Then Directory.Delete(Served, True)
        Directory.CreateDirectory(Served)
        Directory.CreateDirectory(Path.Combine(Startup, "temp"))
        ' The installed version is reset to 1.0 on each call, because a successful update rewrites
        ' it to 2.0.
        File.WriteAllText(Path.Combine(Startup, "cfa.txt"), "1.0")
        ' The served list holds a title line, the latest version and a "--List--" marker. Each
        ' line after the marker is an entry of the form "name | destination".
        File.WriteAllLines(Path.Combine(Served, "cfaupdate.txt"), {"ConnectFEA update", "2.0", "--List--"}.Concat(listLines))
        If zipFiles Is Nothing Then Return
        Using zip = ZipFile.Open(Path.Combine(Served, "CFAUpdate.zip"), ZipArchiveMode.Create)
            For Each name In zipFiles
                Using writer As New StreamWriter(zip.CreateEntry(name).Open())
                    ' Each zip entry holds its own name as content, so a test can check which file
                    ' reached which folder.
                    writer.Write(name)
                End Using
            Next
        End Using
    End Sub

    ' Pumps the form's messages until the condition holds, closing any message box it shows.
    Private Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20)
        Using closer As New Timer With {.Interval = 200}
            ' Every 200 ms this closes each open form that is not a Form1, so a dialog cannot
            ' block the wait.
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f IsNot Form1).ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            Dim until = Date.Now.AddSeconds(seconds)
            While Not condition() AndAlso Date.Now < until
                ' The form runs on the test's own thread, so its events and timers only progress
                ' while messages are pumped here.
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        End Using
        ' Checking once more after the deadline turns a timeout into a failed assertion instead of
        ' a silent pass.
        Assert.True(condition())
    End Sub

    Private Shared Function Open() As Form1
        Dim form As New Form1
        form.Show()
        ' The tests treat an enabled Update button as the sign that the form has finished loading.
        WaitFor(Function() form.Controls("btnUpdate").Enabled)
        Return form
    End Function

    Private Shared Sub Click(form As Form1, name As String)
        DirectCast(form.Controls(name), Button).PerformClick()
    End Sub

    Private Shared Function Update(form As Form1) As String
        Dim info = form.Controls("txtInfo")
        Click(form, "btnUpdate")
        ' A finished run ends its log with "!" ("up to date!" or "not able to update!") or with
        ' "Partially Updated".
        WaitFor(Function() info.Text.EndsWith("!") OrElse info.Text.EndsWith("Updated"))
        Return info.Text
    End Function

    <Fact>
    Public Sub OpeningClearsTempAndShowsLatestAndInstalledVersion()
        Serve({}, Nothing)
        ' A file is left at the top of temp and another in a subfolder, so the test shows that
        ' opening the form clears nested contents too.
        File.WriteAllText(Path.Combine(Startup, "temp", "left.txt"), "")
        Directory.CreateDirectory(Path.Combine(Startup, "temp", "sub"))
        File.WriteAllText(Path.Combine(Startup, "temp", "sub", "left.txt"), "")
        Using form = Open()
            Assert.False(File.Exists(Path.Combine(Startup, "temp", "left.txt")))
            Assert.False(File.Exists(Path.Combine(Startup, "temp", "sub", "left.txt")))
            Assert.True(File.Exists(Path.Combine(Startup, "cfaupdate.txt")))
            Assert.StartsWith("Latest Version: 2.0" & vbCrLf & "Installed Version: 1.0" & vbCrLf, form.Controls("txtInfo").Text)
            Assert.Equal("Ready", form.Controls("progbar").Text)
        End Using
    End Sub

    <Fact>
    Public Sub WaitsUntilConnectFEAHasExited()
        Serve({}, Nothing)
        Dim fakeApp = Path.Combine(Path.GetTempPath(), "ConnectFEA")
        ' Copying /bin/sleep under the name ConnectFEA gives a running process with that name for
        ' 60 seconds. This only works where /bin/sleep exists.
        File.Copy("/bin/sleep", fakeApp, True)
        Using running = Process.Start(fakeApp, "60"), form As New Form1
            form.Show()
            Dim button = form.Controls("btnUpdate")
            WaitFor(Function() form.Controls("progbar").Text = "Ready")
            Dim until = Date.Now.AddSeconds(2)
            ' Messages keep being pumped for 2 seconds, and the button must stay disabled while
            ' that process lives.
            WaitFor(Function() Date.Now > until)
            Assert.False(button.Enabled)
            running.Kill()
            WaitFor(Function() button.Enabled AndAlso button.Text = "Update Now")
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCopiesEachListedFileAndRecordsTheNewVersion()
        ' The middle line has no " | " separator, and the log still has to end in success, so such
        ' a line is passed over.
        Serve({"a.txt | %appdata%sub\", "no destination here", "b.txt | %docs%"}, {"a.txt", "b.txt"})
        ' Removing any earlier b.txt makes the later check prove that this run copied it.
        File.Delete(Path.Combine(Docs, "b.txt"))
        Using form = Open()
            Dim log = Update(form)
            Assert.Equal("a.txt", File.ReadAllText(Path.Combine(AppData, "sub", "a.txt")))
            Assert.Equal("b.txt", File.ReadAllText(Path.Combine(Docs, "b.txt")))
            Assert.Contains("a.txt -- Success", log)
            Assert.Contains("b.txt -- Success", log)
            Assert.EndsWith("ConnectFEA is now up to date!", log)
            Assert.Equal("2.0", File.ReadAllText(Path.Combine(Startup, "cfa.txt")))
            ' After success both the downloaded zip and the list are gone from the startup folder.
            Assert.False(File.Exists(Path.Combine(Startup, "CFAUpdate.zip")))
            Assert.False(File.Exists(Path.Combine(Startup, "cfaupdate.txt")))
            Assert.Equal("Close and Restart ConnectFEA", form.Controls("btnUpdate").Text)
        End Using
    End Sub

    <Fact>
    Public Sub FileMissingFromZipLeavesAPartialUpdate()
        ' missing.txt is listed but absent from the zip. The installed version must then stay 1.0
        ' and the ring must be hidden.
        Serve({"a.txt | %appdata%sub\", "missing.txt | %appdata%"}, {"a.txt"})
        Using form = Open()
            Dim log = Update(form)
            Assert.Contains("missing.txt -- Failed (", log)
            Assert.EndsWith("ConnectFEA Partially Updated", log)
            Assert.False(form.Controls("progbar").Visible)
            Assert.Equal("1.0", File.ReadAllText(Path.Combine(Startup, "cfa.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub FailedDownloadSaysItCouldNotUpdate()
        Serve({"a.txt | %appdata%"}, Nothing)
        Using form = Open()
            Assert.Equal("ConnectFEA was not able to update!", Update(form))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorButtonShowsAndHidesTheRing()
        Serve({}, Nothing)
        Using form = Open()
            Dim ring = form.Controls("progbar")
            Click(form, "btnError")
            Assert.False(ring.Visible)
            Click(form, "btnError")
            Assert.True(ring.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub RestartStartsConnectFEAAndCloses()
        Serve({}, Nothing)
        Dim mark = Path.Combine(Startup, "started")
        File.Delete(mark)
        ' A shell script named ConnectFEA.exe in AppData creates the mark file when run, so the
        ' mark file proves that the restart launched it.
        File.WriteAllText(Path.Combine(AppData, "ConnectFEA.exe"), "#!/bin/sh" & vbLf & "touch '" & mark & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(AppData, "ConnectFEA.exe")).WaitForExit()
        Using form = Open()
            ' Setting the caption directly puts the form in its restart state without running an
            ' update.
            form.Controls("btnUpdate").Text = "Close and Restart ConnectFEA"
            Click(form, "btnUpdate")
            WaitFor(Function() File.Exists(mark))
            Assert.True(form.IsDisposed)
        End Using
    End Sub
End Class
