Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' The jobs that need the programs' own folder: each runs a built exe as a process in a folder of
' the test's own, beside a copy of the build.
Public Class ProgramTests

    ''' <summary>
    ''' The exact body that every successful request gets; the saved ProxyRSSFeed.xml is compared to
    ''' it character for character.
    ''' </summary>
    Private Const Feed As String = "<?xml version=""1.0"" encoding=""utf-8""?><rss version=""2.0""><channel><title>Served</title>" &
        "<item><title>Served headline</title><link>http://127.0.0.1/served</link></item></channel></rss>"

    ' Serves Feed on 127.0.0.1; with failFirst the first request gets a 503.
    Private Class FeedServer
        Implements IDisposable

        Private ReadOnly listener As New HttpListener
        Public ReadOnly Address As String = "127.0.0.1:" & FreePort() & "/feed.xml"
        ''' <summary>
        ''' Counted on the serving thread for every request, whether it failed or not.
        ''' </summary>
        Public Requests As Integer

        Public Sub New(ByVal failFirst As Boolean)
            listener.Prefixes.Add("http://" & Address.Replace("feed.xml", ""))
            listener.Start()
            Dim serve As New Threading.Thread(Sub()
                                                  Try
                                                      Do
                                                          ' GetContext blocks until a request arrives; closing
                                                          ' the listener makes it throw, and the Catch then
                                                          ' ends the loop.
                                                          Dim context As HttpListenerContext = listener.GetContext()
                                                          Requests += 1
                                                          ' With failFirst, only request 1 gets the 503 and no
                                                          ' body; each later request gets Feed.
                                                          If failFirst AndAlso Requests = 1 Then
                                                              context.Response.StatusCode = 503
                                                          Else
                                                              Dim body As Byte() = Text.Encoding.UTF8.GetBytes(Feed)
                                                              context.Response.OutputStream.Write(body, 0, body.Length)
                                                          End If
                                                          context.Response.Close()
                                                      Loop
                                                  Catch ex As Exception
                                                      ' The listener was stopped.
                                                  End Try
                                              End Sub)
            ' A background thread does not keep the test process running once the tests end.
            serve.IsBackground = True
            serve.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick an unused loopback port, which is read back before the probe
        ' stops.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ' Copies the build into a new folder whose Config/CurrRSSFeed.rss names the feed, and starts the program there.
    Private Shared Function Run(ByVal program As String, ByVal feedAddress As String, ByRef folder As String) As Process
        folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' Copies only the top-level files, so the program finds the Config folder beside its own
        ' copy rather than the shared build's.
        For Each built As String In Directory.GetFiles(ProgramFolder)
            File.Copy(built, Path.Combine(folder, Path.GetFileName(built)))
        Next
        Directory.CreateDirectory(Path.Combine(folder, "Config"))
        File.WriteAllText(Path.Combine(folder, "Config", "CurrRSSFeed.rss"), feedAddress & vbLf)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(folder, program) & """") With {.UseShellExecute = False}
        ' MONO_IOMAP=all lets Mono resolve the programs' backslash paths such as
        ' "\Config\CurrRSSFeed.rss".
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(start)
    End Function

    <Fact>
    Public Sub GetXmlSavesTheFeedAndExits()
        Using server As New FeedServer(failFirst:=False)
            Dim folder As String = Nothing
            Dim helper As Process = Run("DKGetXML.exe", server.Address, folder)

            ' WaitForExit gives false after 20 s, so a helper that never exits fails here.
            Assert.True(helper.WaitForExit(20000))
            Assert.Equal(Feed, File.ReadAllText(Path.Combine(folder, "ProxyRSSFeed.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub GetXmlWritesThePlaceholderFeedWhenNothingAnswers()
        ' Nothing listens on the fresh port, so the connection is refused and the helper must
        ' write its placeholder instead.
        Dim address As String = "http://127.0.0.1:" & FreePort() & "/feed.xml"
        Dim folder As String = Nothing
        Dim helper As Process = Run("DKGetXML.exe", address, folder)

        Assert.True(helper.WaitForExit(25000))
        ' The placeholder title holds the given address, followed by four spaces before "Please
        ' try another Feed."
        Assert.Contains("<title>RSS Feed - Initialization Failed for: " & address & "    Please try another Feed.</title>", File.ReadAllText(Path.Combine(folder, "ProxyRSSFeed.xml")))
    End Sub

    <Fact>
    Public Sub TheBarShowsTheFeedThatItsHelperFetchesWhenItCannotLoadItself()
        ' failFirst makes the bar's own request get the 503, so the headline can only come from
        ' the helper's fetch.
        Using server As New FeedServer(failFirst:=True)
            Dim folder As String = Nothing
            Dim bar As Process = Run("DKBottomline.exe", "http://" & server.Address, folder)
            Try
                ' Mono names each label's window after its text.
                Dim windows As String = ""
                Dim until As DateTime = DateTime.Now.AddSeconds(40)
                ' Polls the X window tree every 500 ms for up to 40 s; the label text ends in two
                ' spaces, and the quoted name must include them.
                Do Until windows.Contains("""Served headline  """) OrElse DateTime.Now > until
                    Threading.Thread.Sleep(500)
                    Dim xwininfo As Process = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    windows = xwininfo.StandardOutput.ReadToEnd()
                    xwininfo.WaitForExit()
                Loop

                Assert.Contains("""Served headline  """, windows)
                ' Two requests: the 503 and the helper's successful fetch.
                Assert.Equal(2, server.Requests)
                Assert.Equal(Feed, File.ReadAllText(Path.Combine(folder, "ProxyRSSFeed.xml")))
            Finally
                ' Kill runs in Finally, so the bar process never outlives the test, even when an
                ' assertion fails.
                bar.Kill()
            End Try
        End Using
    End Sub
End Class
