Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit

' DKBottomline's jobs, through Form1 as the program starts it.
Public Class BarTests

    Private Shared Function Headlines(ByVal bar As Global.DKBottomline.Form1) As String()
        Return bar.Panel2.Controls.Cast(Of Control)().Select(Function(label) label.Text.Trim() & " " & label.Name).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsEachTitleAsAHeadlineNamedByItsLink()
        ' Two items must give exactly two labels, in feed order, with the scrolling timer running
        ' and lblBottomline hidden.
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one", "Second headline", "http://127.0.0.1/two"))

        Assert.Equal({"First headline http://127.0.0.1/one", "Second headline http://127.0.0.1/two"}, Headlines(bar))
        Assert.False(bar.lblBottomline.Visible)
        Assert.True(bar.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub ScrollingMovesAndWrapsTheStripAndPausesWhileAHeadlineIsPointedAt()
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))
        Dim headline As Control = bar.Panel2.Controls(0)

        Dim start As Integer = bar.Panel2.Left
        Pump(300)
        Assert.True(bar.Panel2.Left < start)

        ' Pointing at a headline colours it blue and stops the strip, so Left must not change
        ' across 300 ms of pumped ticks until the pointer leaves.
        Raise(headline, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
        Dim paused As Integer = bar.Panel2.Left
        Pump(300)
        Assert.Equal(paused, bar.Panel2.Left)
        Assert.Equal(Color.Blue, headline.ForeColor)
        Raise(headline, "OnMouseLeave", EventArgs.Empty)
        Pump(300)
        Assert.True(bar.Panel2.Left < paused)

        ' Hovering lblBottomline switches Timer1 off; the leave that follows must turn it back on,
        ' because the wrap check below needs ticks.
        Raise(bar.lblBottomline, "OnMouseHover", EventArgs.Empty)
        Assert.False(bar.Timer1.Enabled)
        Raise(bar.lblBottomline, "OnMouseLeave", EventArgs.Empty)

        ' Once the strip has left the view, it starts again from the right.
        bar.Panel2.Left = -bar.Panel2.Width
        Pump(200)
        ' The test accepts a Left between Panel1.Width - 100 and Panel1.Width - 55, which leaves
        ' room for the ticks of the 200 ms pump after the restart.
        Assert.InRange(bar.Panel2.Left, bar.Panel1.Width - 100, bar.Panel1.Width - 55)
    End Sub

    <Fact>
    Public Sub ClickingAHeadlineOpensOnlyAnAbsoluteHttpOrHttpsLink()
        ' Process.Start here runs a program named as the link when one stands on PATH: each link
        ' gets a recorder of the test's own there.
        Dim links As String() = {"javascript:alert(1)", "news/one", "https://127.0.0.1/secure", "http://127.0.0.1/plain"}
        ' A fresh temp folder holds one recorder per link and opened.txt, which every recorder
        ' appends its link to.
        Dim recorders As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim opened As String = Path.Combine(recorders, "opened.txt")
        For Each link As String In links
            Dim recorder As String = Path.Combine(recorders, link.Replace("//", "/"))
            Directory.CreateDirectory(Path.GetDirectoryName(recorder))
            ' Each recorder is a shell script that writes its own link as one line of opened.txt.
            File.WriteAllText(recorder, "#!/bin/sh" & vbLf & "echo '" & link & "' >> '" & opened & "'" & vbLf)
            Process.Start("chmod", "+x '" & recorder & "'").WaitForExit()
        Next
        Environment.SetEnvironmentVariable("PATH", recorders & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim bar = StartBar(WriteFeed("Script", links(0), "Relative", links(1), "Secure", links(2), "Plain", links(3)))

        For Each headline As Control In bar.Panel2.Controls
            ' Every label gets a left press, including the javascript: and relative links that
            ' must stay unopened.
            Raise(headline, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Next
        ' Waits up to 10 s for two lines, then pumps another 500 ms so that a late third open
        ' would still show up in the check.
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        Do While (Not File.Exists(opened) OrElse File.ReadAllLines(opened).Length < 2) AndAlso DateTime.Now < until
            Pump(100)
        Loop
        Pump(500)

        ' Sorting removes any dependence on which recorder finished first; only the https and http
        ' links may appear, each once.
        Assert.Equal({"http://127.0.0.1/plain", "https://127.0.0.1/secure"}, File.ReadAllLines(opened).OrderBy(Function(link) link))
    End Sub

    <Fact>
    Public Sub TheLogosTooltipNamesTheCurrentFeed()
        Dim feed As String = WriteFeed("First headline", "http://127.0.0.1/one")
        Dim bar = StartBar(feed)

        Raise(bar.lblLogo, "OnMouseHover", EventArgs.Empty)

        Assert.Equal("DKBottomline - RSS Feed: " & feed, bar.ToolTip1.GetToolTip(bar.lblLogo))
    End Sub

    <Fact>
    Public Sub RssListLoadsTheChosenFeedAndAddsANewOneToTheList()
        Dim first As String = WriteFeed("First headline", "http://127.0.0.1/one")
        Dim second As String = WriteFeed("Third headline", "http://127.0.0.1/three", "Fourth headline", "http://127.0.0.1/four")
        Dim third As String = WriteFeed("Fifth headline", "http://127.0.0.1/five")
        Dim list As String = Path.Combine(ConfigFolder, "RSSFeedList.lst")
        File.WriteAllLines(list, {first, second})
        Dim bar = StartBar(first)
        Dim rssList = Global.DKBottomline.My.MyProject.Forms.RSSFeedConfig

        ' The Refresh item shows the list window, which refills lstRSSFeeds from RSSFeedList.lst
        ' and puts the current feed into txtRSSFeed.
        bar.RefreshToolStripMenuItem.PerformClick()
        Assert.True(rssList.Visible)
        Assert.Equal({first, second}, rssList.lstRSSFeeds.Items.Cast(Of String)())
        Assert.Equal(first, rssList.txtRSSFeed.Text)
        rssList.lstRSSFeeds.SelectedIndex = 1
        rssList.btnLoad.PerformClick()

        ' Load hides the window, replaces the old labels with the second feed's two, writes second
        ' as the last line of CurrRSSFeed.rss, and leaves the list file unchanged because second
        ' was already listed.
        Assert.False(rssList.Visible)
        Assert.Equal({"Third headline http://127.0.0.1/three", "Fourth headline http://127.0.0.1/four"}, Headlines(bar))
        Assert.Equal(second, File.ReadAllLines(Path.Combine(ConfigFolder, "CurrRSSFeed.rss")).Last())
        Assert.Equal({first, second}, File.ReadAllLines(list))

        ' Clicking the logo reopens the same instance; a typed address that is not in the list is
        ' loaded and appended as a third line.
        Raise(bar.lblLogo, "OnClick", EventArgs.Empty)
        Assert.True(rssList.Visible)
        rssList.txtRSSFeed.Text = third
        rssList.btnLoad.PerformClick()

        Assert.Equal({"Fifth headline http://127.0.0.1/five"}, Headlines(bar))
        Assert.Equal({first, second, third}, File.ReadAllLines(list))
    End Sub

    <Fact>
    Public Sub RssListLoadsNothingForAnEmptyAddress()
        Dim feed As String = WriteFeed("First headline", "http://127.0.0.1/one")
        Dim bar = StartBar(feed)
        Dim rssList = Global.DKBottomline.My.MyProject.Forms.RSSFeedConfig
        ' Snapshot of every Config file's text, so the check after the rejected load shows that
        ' nothing was written.
        Dim config As String() = Directory.GetFiles(ConfigFolder).Select(Function(name) File.ReadAllText(name)).ToArray()

        bar.RefreshToolStripMenuItem.PerformClick()
        ' A single space trims to "", so Load only shows the prompt and returns before any file,
        ' label or LastRSSFeed changes.
        rssList.txtRSSFeed.Text = " "

        Assert.Equal({"Please enter an RSS Feed address."}, MessageBoxes(Sub() rssList.btnLoad.PerformClick()))
        Assert.Equal(config, Directory.GetFiles(ConfigFolder).Select(Function(name) File.ReadAllText(name)))
        Assert.Equal({"First headline http://127.0.0.1/one"}, Headlines(bar))
        Assert.Equal(feed, bar.LastRSSFeed)
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionAndOkClosesIt()
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))
        Dim about = Global.DKBottomline.My.MyProject.Forms.frmAboutDKMC
        Dim shown As String = Nothing

        ' The tick has to fire while PerformClick is still running, because the Using disposes the
        ' timer once it returns; stopping first makes it read the labels and click OK only once.
        Using reader As New Timer With {.Interval = 200}
            AddHandler reader.Tick, Sub()
                                        reader.Stop()
                                        shown = about.lblProductName.Text & " " & about.lblVersion.Text
                                        about.btnOK.PerformClick()
                                    End Sub
            reader.Start()
            bar.AboutToolStripMenuItem.PerformClick()
        End Using

        Assert.Equal("DKBottomline Version 1.0.0.0", shown)
        Assert.False(about.Visible)
        Assert.True(bar.Visible)
    End Sub

    <Fact>
    Public Sub StartDocksTheBarAtTheBottomOfThePrimaryScreenAndTheShellsNoticeDocksItAgain()
        Dim bar As Global.DKBottomline.Form1 = Nothing
        Dim calls As String = ShellCalls(Sub() bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one")))
        Dim screen As Size = SystemInformation.PrimaryMonitorSize
        ' With a 1920x1080 primary screen and a 30-pixel bar, top is 1050, so docked expects
        ' "rc=0,1050,1920,1080" twice and "MoveWindow x=0 y=1050 width=1920 height=30".
        Dim top As Integer = screen.Height - bar.Height
        Dim docked As String = String.Format("ABM_QUERYPOS edge=3 rc=0,{0},{1},{2}\n.*ABM_SETPOS edge=3 rc=0,{0},{1},{2}\n.*MoveWindow x=0 y={0} width={1} height={3}\n", top, screen.Width, screen.Height, bar.Height)

        Assert.Matches("ABM_NEW .*\n.*" & docked, calls)

        ' The callback number is read as hex from the log line that registers "AppBarMessage"; for
        ' example, 0xC0F2 gives 49394.
        Dim callback As Integer = Convert.ToInt32(Regex.Match(calls, "AppBarMessage"" = 0x([0-9A-F]+)").Groups(1).Value, 16)
        ' WndProc is protected, so it is invoked by reflection with a message built from the bar's
        ' handle, that callback number and a wParam of 1.
        Dim notice As Message = Message.Create(bar.Handle, callback, New IntPtr(1), IntPtr.Zero)
        calls = ShellCalls(Sub() GetType(Global.DKBottomline.Form1).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, New Object() {notice}))

        ' The ^ and $ anchors require that the notice produces just the three docking lines and no
        ' other call such as ABM_NEW.
        Assert.Matches("^.*" & docked & "$", calls)
    End Sub

    <Fact>
    Public Sub DraggingWithTheLeftButtonHandsTheBarToTheShell()
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))

        ' A move with only the right button held makes no shell call; with the left button held,
        ' the bar releases capture and then sends the drag message.
        Assert.Equal("", ShellCalls(Sub() Raise(bar, "OnMouseMove", New MouseEventArgs(MouseButtons.Right, 0, 5, 5, 0))))
        Assert.Matches("ReleaseCapture\n.*SendMessageA msg=161 wParam=2\n", ShellCalls(Sub() Raise(bar, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 5, 0))))
    End Sub

    <Fact>
    Public Sub HideRemovesTheBarAndShowRegistersItAgain()
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))

        ' Hide must unregister the bar with ABM_REMOVE and hide the window.
        Assert.Contains("ABM_REMOVE", ShellCalls(Sub() bar.HideToolStripMenuItem.PerformClick()))
        Assert.False(bar.Visible)
        ' Hide while hidden leaves the bar unregistered.
        Assert.DoesNotContain("ABM_NEW", ShellCalls(Sub() bar.HideToolStripMenuItem.PerformClick()))

        Assert.Matches("ABM_NEW(.*\n)*.*ABM_SETPOS", ShellCalls(Sub() bar.ShowToolStripMenuItem.PerformClick()))
        Assert.True(bar.Visible)
    End Sub

    <Fact>
    Public Sub ToggleMonitorsPutsTheBarAtTheBottomOfTheOtherScreen()
        Assert.True(Screen.AllScreens.Length > 1, "The test needs a second screen (see README).")
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))

        bar.Screen2ToolStripMenuItem.PerformClick()

        Dim other As Rectangle = Screen.AllScreens(1).WorkingArea
        ' If the second working area has Left 1920, Bottom 1040 and Width 1280, a 30-pixel bar
        ' must end up with bounds (1920, 1010, 1280, 30).
        Assert.Equal(New Rectangle(other.Left, other.Bottom - bar.Height, other.Width, bar.Height), bar.Bounds)
    End Sub

    <Fact>
    Public Sub ExitRemovesTheBarAndCloses()
        Dim bar = StartBar(WriteFeed("First headline", "http://127.0.0.1/one"))

        ' Exit must unregister the bar and close it without any message box, leaving the form
        ' disposed.
        Assert.Contains("ABM_REMOVE", ShellCalls(Sub() Assert.Empty(MessageBoxes(Sub() bar.ExitToolStripMenuItem.PerformClick()))))
        Assert.True(bar.IsDisposed)
    End Sub
End Class
