Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts DKBottomline's bar in this process as the program does, through Form1's default
' instance, and drives it as the mouse and the menu do.
Public Module Bar

    ' Where DKBottomline.exe is, and so its Config folder.
    Public ReadOnly ProgramFolder As String = Path.GetDirectoryName(GetType(Global.DKBottomline.Form1).Assembly.Location)
    Public ReadOnly ConfigFolder As String = Path.Combine(ProgramFolder, "Config")

    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal oldfd As Integer, ByVal newfd As Integer) As Integer
    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer

    ' Writes a feed file of the test's own, an item for each title and link, and gives its path.
    Public Function WriteFeed(ByVal ParamArray titlesAndLinks As String()) As String
        Dim items As String = ""
        For i As Integer = 0 To titlesAndLinks.Length - 1 Step 2
            items &= "<item><title>" & titlesAndLinks(i) & "</title><link>" & titlesAndLinks(i + 1) & "</link></item>"
        Next
        Dim feed As String = Path.GetTempFileName()
        File.WriteAllText(feed, "<?xml version=""1.0"" encoding=""utf-8""?><rss version=""2.0""><channel><title>Test</title>" & items & "</channel></rss>")
        Return feed
    End Function

    ' Names the feed in Config/CurrRSSFeed.rss and shows a new Form1, which loads it; no box may come up.
    Public Function StartBar(ByVal feed As String) As Global.DKBottomline.Form1
        Directory.CreateDirectory(ConfigFolder)
        File.WriteAllText(Path.Combine(ConfigFolder, "CurrRSSFeed.rss"), feed & vbLf)
        Global.DKBottomline.My.MyProject.Forms.Form1 = Nothing
        Global.DKBottomline.My.MyProject.Forms.RSSFeedConfig = Nothing
        Dim started As Global.DKBottomline.Form1 = Global.DKBottomline.My.MyProject.Forms.Form1
        Assert.Empty(MessageBoxes(Sub() started.Show()))
        Return started
    End Function

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While DateTime.Now < until
    End Sub

    ' Calls a control's On... method, as the mouse over it does.
    Public Sub Raise(ByVal target As Control, ByVal onEvent As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    ' Runs the action, closing each message box that comes up, and gives the boxes' texts (which
    ' Mono's message box form keeps in msgbox_text).
    Public Function MessageBoxes(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using watcher As New Timer With {.Interval = 100}
            AddHandler watcher.Tick, Sub()
                                         For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                             texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                             box.Close()
                                         Next
                                     End Sub
            watcher.Start()
            action()
        End Using
        Return texts
    End Function

    ' Runs the action and gives the lines that the shell stand-in wrote to standard error meanwhile.
    Public Function ShellCalls(ByVal action As Action) As String
        Dim log As String = Path.GetTempFileName()
        Dim saved As Integer = dup(2)
        Dim logFile As Integer = open(log, 1, 0)
        dup2(logFile, 2)
        close(logFile)
        Try
            action()
        Finally
            dup2(saved, 2)
            close(saved)
        End Try
        Return File.ReadAllText(log)
    End Function
End Module
