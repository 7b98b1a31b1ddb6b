Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.ExceptionServices
Imports System.Threading

' Drives the real MainForm, created as Sub Main creates it, against the stand-ins in stubs/:
' the browser engine and archive.org, reached through http_proxy. HOME is a folder of the test's.
Public Class MainFormTests
    Private Shared ReadOnly Items As String = Path.Combine(Path.GetTempPath(), "archive-" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Tests As New BlockingCollection(Of Action)
    Private Shared ReadOnly Downloads As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")

    Shared Sub New()
        ' An item a line: its name, then the size of each of its files.
        Dim random As New Random(1)
        For Each item In {"three 1000 2000 3000", "one 5000", "big 1000 4000000 4000000 4000000",
                          "mixed 1000 1000000 2000 1000000"}
            Dim spec As String() = item.Split(" "c)
            Directory.CreateDirectory(Path.Combine(Items, spec(0)))
            For i As Integer = 1 To spec.Length - 1
                Dim data(CInt(spec(i)) - 1) As Byte
                random.NextBytes(data)
                Dim file As String = Path.Combine(Items, spec(0), spec(0) & (i - 1) & ".bin")
                IO.File.WriteAllBytes(file, data)
                IO.File.SetLastWriteTime(file, New Date(2024, 1, 2, 3, 3 + i, 0))
            Next
        Next
        Directory.CreateDirectory(Downloads)
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim server As Process = Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ArchiveOrg.exe"), port & " " & Items & " 1000000")
        server.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() server.Kill()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
        Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
        Dim ui As New Thread(
            Sub()
                For Each test As Action In Tests.GetConsumingEnumerable()
                    test()
                Next
            End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
    End Sub

    Private Shared Function Start(program As String, arguments As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", program & " " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    ' Runs each test on one UI thread, as the program runs on one, with a new MainForm.
    Private Shared Sub Run(test As Action(Of MainForm))
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        Tests.Add(Sub()
                      Try
                          Using form As New MainForm()
                              form.Show()
                              test(form)
                          End Using
                      Catch ex As Exception
                          failure = ExceptionDispatchInfo.Capture(ex)
                      End Try
                      done.Set()
                  End Sub)
        done.Wait()
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ' Lets the window run until the condition holds.
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(60)
        Do Until condition()
            Assert.True(Date.Now < deadline, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Sub Search(form As MainForm, url As String)
        form.UrlTextBox.Text = url
        form.SearchButton.PerformClick()
        WaitFor(Function() form.ToolStripStatusLabel1.Text <> "検索中")
    End Sub

    Private Shared Function Statuses(form As MainForm) As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(4).Value)).ToArray()
    End Function

    ' Starts the download of a listed item and waits until the menus are reset.
    Private Shared Sub Download(form As MainForm, item As String)
        Search(form, "http://archive.org/download/" & item & "/")
        form.M05_Start.PerformClick()
        WaitFor(Function() form.SearchButton.Enabled)
        Assert.False(form.M05_Start.Enabled)
        Assert.False(form.M07_Stop.Enabled)
    End Sub

    <Fact>
    Sub StartShowsTheReadyWindow()
        Run(Sub(form)
                Assert.EndsWith(" Version 0.01β", form.Text)
                Assert.Equal(InternetArchiveDownloader.My.Resources.s32_floppy.Size, form.Icon.Size)
                Assert.Equal("初期化完了", form.ToolStripStatusLabel1.Text)
                Assert.False(form.M05_Start.Enabled Or form.M06_Pause.Enabled Or form.M07_Stop.Enabled)
                Assert.True(form.SearchButton.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub SearchListsTheFilesOfTheItem()
        Run(Sub(form)
                Search(form, "http://archive.org/download/three/")
                Assert.Equal("ヒット数:3", form.ToolStripStatusLabel1.Text)
                Dim rows = form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray()
                Assert.Equal({"0|three0.bin|1000|" & New Date(2024, 1, 2, 3, 4, 0).ToString() & "|未処理",
                              "1|three1.bin|2000|" & New Date(2024, 1, 2, 3, 5, 0).ToString() & "|未処理",
                              "2|three2.bin|3000|" & New Date(2024, 1, 2, 3, 6, 0).ToString() & "|未処理"}, rows)
                Assert.True(form.M05_Start.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub SearchWithoutAFileListsNothing()
        Run(Sub(form)
                Search(form, "http://example.com/download/three/")
                Dim later As Date = Date.Now.AddSeconds(1)
                WaitFor(Function() Date.Now > later)
                Assert.Equal("初期化完了", form.ToolStripStatusLabel1.Text)
                Search(form, "http://archive.org/download/none/")
                Assert.Equal("検索ｴﾗｰです", form.ToolStripStatusLabel1.Text)
                Assert.Equal(0, form.DataGridView1.Rows.Count)
                Assert.False(form.M05_Start.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub DownloadFetchesEveryFileWholeThenSkipsThem()
        Run(Sub(form)
                Download(form, "mixed")
                Assert.All(Statuses(form), Sub(s) Assert.Equal("完了", s))
                For Each file In Directory.GetFiles(Path.Combine(Items, "mixed"))
                    Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(Path.Combine(Downloads, Path.GetFileName(file))))
                Next
                Download(form, "mixed")
                Assert.Equal(Enumerable.Repeat("除外", 4), Statuses(form))
            End Sub)
    End Sub

    <Fact>
    Sub DownloadOfOneFile()
        Run(Sub(form)
                Download(form, "one")
                Assert.Equal({"完了"}, Statuses(form))
                Assert.Equal(5000, New FileInfo(Path.Combine(Downloads, "one0.bin")).Length)
            End Sub)
    End Sub

    <Fact>
    Sub StopCancelsTheRunningDownloads()
        Run(Sub(form)
                ' The first file is there already: the three workers still take three files at once.
                IO.File.Copy(Path.Combine(Items, "big", "big0.bin"), Path.Combine(Downloads, "big0.bin"))
                Search(form, "http://archive.org/download/big/")
                form.M05_Start.PerformClick()
                WaitFor(Function() Statuses(form).Skip(1).All(Function(s) s = "処理中") AndAlso form.ToolStripStatusLabel1.Text.Contains("%"))
                form.M07_Stop.PerformClick()
                WaitFor(Function() form.M05_Start.Enabled)
                Assert.Equal({"除外", "ｷｬﾝｾﾙ", "ｷｬﾝｾﾙ", "ｷｬﾝｾﾙ"}, Statuses(form))
                Assert.False(form.M07_Stop.Enabled)
                Assert.False(form.SysTimer.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub VersionInformationShowsTheVersionUntilOK()
        Run(Sub(form)
                Dim shown As String = Nothing
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                AddHandler timer.Tick,
                    Sub()
                        Dim dialog = Application.OpenForms.OfType(Of VersionDialog).FirstOrDefault()
                        If dialog Is Nothing OrElse Not dialog.Visible Then Return
                        timer.Stop()
                        shown = dialog.VersionLabel.Text
                        dialog.OKButton.PerformClick()
                    End Sub
                form.M08_Help_T02.PerformClick()
                Assert.Equal("Version 0.01β", shown)
                Assert.Empty(Application.OpenForms.OfType(Of VersionDialog))
            End Sub)
    End Sub

    <Fact>
    Sub SettingResetsTheMenus()
        Run(Sub(form)
                Search(form, "http://archive.org/download/none/")
                form.M02_Setting.PerformClick()
                Assert.False(form.SysTimer.Enabled)
                Assert.False(form.M05_Start.Enabled Or form.M07_Stop.Enabled)
                Assert.True(form.SearchButton.Enabled And form.M02_Setting.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub ExitEndsTheProgram()
        Using probe As Process = Start(GetType(ExitProbe).Assembly.Location, "")
            Assert.True(probe.WaitForExit(60000))
            Assert.Equal(0, probe.ExitCode)
        End Using
    End Sub
End Class

' Started by ExitEndsTheProgram: opens the window as Sub Main does and chooses ファイル > 終了.
Module ExitProbe
    Sub Main()
        Dim form As New MainForm()
        form.Show()
        form.M01_File_T03.PerformClick()
        Environment.Exit(1)
    End Sub
End Module
