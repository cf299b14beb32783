' Runs a borderless, topmost strip that reserves space along the bottom edge of the primary
' monitor as a shell appbar and scrolls the headlines of one RSS feed across it. Form1_Load makes
' sure the Config files exist, reads the feed URL into LastRSSFeed, registers the appbar and calls
' GetRSSFeed. GetRSSFeed loads the feed into the shared xmlDoc and can fall back through ProxyFeed
' to a file produced by an external helper. It then builds one clickable MyLabels per headline
' inside Panel2 and starts Timer1, whose ticks slide that panel left and wrap it around.
' RegisterBar toggles appbar registration, ABSetPos negotiates the rectangle with the shell, and
' WndProc repeats that negotiation when the shell reports a position change.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Threading
Imports System.Threading.Thread
Imports System.Threading.Timer
Imports System.IO


Public Class Form1

    Public myFirstMenuLeft As Integer
    Public myprevMenusWidth As Integer
    ''' <summary>
    ''' URL of the current feed. It is read as the last line of Config\CurrRSSFeed.rss in
    ''' Form1_Load, loaded by GetRSSFeed, and shown in the no-data messages and the logo tooltip.
    ''' </summary>
    Public LastRSSFeed As String
    ''' <summary>
    ''' Count of proxy attempts. GetRSSFeed resets it to 0 and ProxyFeed raises it, showing the
    ''' no-data message instead of loading once it reaches 4.
    ''' </summary>
    Public myXTries As Integer
    ''' <summary>
    ''' Shared by GetRSSFeed's direct load and ProxyFeed's fallback load, so the parse at Rerun
    ''' reads whichever document loaded last.
    ''' </summary>
    Public xmlDoc As New XmlDocument

    Dim Labels() As MyLabels      ' Dimension an array to hold references to the new Labels.
    Const WM_NCLBUTTONDOWN As Integer = 161
    Const HTCAPTION As Short = 2

    ''' <summary>
    ''' True between an ABM_NEW and the matching ABM_REMOVE. RegisterBar flips it, and
    ''' HideToolStripMenuItem_Click reads it to decide whether to unregister.
    ''' </summary>
    Dim fBarRegistered As Boolean = False
    ''' <summary>
    ''' Message id from RegisterWindowMessage. It stays 0 until the first registration, and WndProc
    ''' compares incoming messages against it.
    ''' </summary>
    Dim uCallBack As Integer

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Double) As Integer
    Private Declare Sub ReleaseCapture Lib "user32" ()
    ''' <summary>
    ''' pData is passed by reference so the shell can write an adjusted rectangle back into it
    ''' during ABM_QUERYPOS.
    ''' </summary>
    Private Declare Function SHAppBarMessage Lib "shell32.dll" (ByVal dwMessage As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef pData As APPBARDATA) As Integer

    ' APPBARDATA structure
    Private Structure APPBARDATA
        ''' <summary>
        ''' Fields are marshaled in declaration order, so this order must match the shell's
        ''' structure. cbSize is filled with Marshal.SizeOf before every call.
        ''' </summary>
        Public cbSize As Integer
        Public hWnd As IntPtr
        Public uCallbackMessage As Integer
        Public uEdge As Integer
        Public rc As RECT
        Public lParam As IntPtr
    End Structure

    ''' <summary>
    ''' Screen coordinates in pixels, where width is right minus left and height is bottom minus
    ''' top.
    ''' </summary>
    Private Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    '------------------------------------------------
    ' Call this from Form_Load()
    '------------------------------------------------

    Private Sub RegisterBar()
        Dim abd As New APPBARDATA()
        abd.cbSize = Marshal.SizeOf(abd)
        abd.hWnd = Handle
        ' This toggles. A call while registered removes the bar, and the next call registers it
        ' again and positions it. Show, the monitor menu and Hide while registered each flip this
        ' state.
        If Not fBarRegistered Then
            ' The same string always yields the same id within a session, which lets WndProc
            ' recognise the shell's appbar notifications.
            uCallBack = RegisterWindowMessage("AppBarMessage")
            abd.uCallbackMessage = uCallBack

            ' ABM_NEW must precede ABM_QUERYPOS and ABM_SETPOS. ABSetPos, called next, relies on
            ' this registration.
            SHAppBarMessage(ABMsg.ABM_NEW, abd)

            fBarRegistered = True

            ' set the position
            ABSetPos()
        Else
            ' Releases the reserved strip so other windows may use that screen area again.
            SHAppBarMessage(ABMsg.ABM_REMOVE, abd)
            fBarRegistered = False
        End If
    End Sub 'RegisterBar

    '------------------------------------------------
    ' Sets the appbar's size/position.
    ' Should be called whenever:
    '  - The taskbar moves
    '  - A new appbar is added
    '  - An appbar is removed
    '------------------------------------------------

    Private Sub ABSetPos()

        Dim abd As New APPBARDATA()
        abd.cbSize = Marshal.SizeOf(abd)
        abd.hWnd = Handle
        ' The edge is fixed to the bottom, so only the bottom branches below run; the left, right
        ' and top branches are never taken.
        abd.uEdge = ABEdge.ABE_BOTTOM
        If abd.uEdge = ABEdge.ABE_LEFT OrElse abd.uEdge = ABEdge.ABE_RIGHT Then
            ' Fill out the APPBARDATA with the basic values
            abd.rc.top = 0
            abd.rc.bottom = SystemInformation.PrimaryMonitorSize.Height

            If abd.uEdge = ABEdge.ABE_LEFT Then
                abd.rc.left = 0
                abd.rc.right = Size.Width
            Else
                abd.rc.right = SystemInformation.PrimaryMonitorSize.Width
                abd.rc.left = abd.rc.right - Size.Width
            End If
        Else
            ' Fill out the APPBARDATA with the basic values
            abd.rc.left = 0
            abd.rc.right = SystemInformation.PrimaryMonitorSize.Width
            If abd.uEdge = ABEdge.ABE_TOP Then
                abd.rc.top = 0
                abd.rc.bottom = Size.Height
            Else
                abd.rc.bottom = SystemInformation.PrimaryMonitorSize.Height
                ' For a 1920 by 1080 primary monitor and a form 25 pixels high, this gives left 0,
                ' top 1055, right 1920, bottom 1080.
                abd.rc.top = abd.rc.bottom - Size.Height
            End If
        End If
        ' Query the system for an approved position
        SHAppBarMessage(ABMsg.ABM_QUERYPOS, abd)

        ' Adjust the rectangle, depending on the edge to which the
        ' appbar is anchored
        Select Case abd.uEdge
            Case ABEdge.ABE_LEFT
                abd.rc.right = abd.rc.left + Size.Width
                Exit Select
            Case ABEdge.ABE_RIGHT
                abd.rc.left = abd.rc.right - Size.Width
                Exit Select
            Case ABEdge.ABE_TOP
                abd.rc.bottom = abd.rc.top + Size.Height
                Exit Select
            ' The shell may have raised the bottom edge, for example to 1040 when a taskbar holds
            ' the last 40 pixels. The top is then recomputed to 1015 so the bar keeps its own
            ' height.
            Case ABEdge.ABE_BOTTOM
                abd.rc.top = abd.rc.bottom - Size.Height
                Exit Select
        End Select


        ' Pass the final bounding rectangle to the system
        SHAppBarMessage(ABMsg.ABM_SETPOS, abd)

        ' Move and size the appbar so that it conforms to the
        ' bounding rectangle passed to the system
        MoveWindow(CInt(abd.hWnd), abd.rc.left, abd.rc.top, abd.rc.right - abd.rc.left, abd.rc.bottom - abd.rc.top, CInt(True))
    End Sub 'ABSetPos

    ''' <summary>
    ''' bRepaint is passed CInt(True), which is -1 in Visual Basic and counts as nonzero, so the
    ''' window is repainted after the move.
    ''' </summary>
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

    Private Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Integer

    ''' <summary>
    ''' Values match the shell's ABE_ constants sent in uEdge. ABSetPos only ever chooses
    ''' ABE_BOTTOM.
    ''' </summary>
    Private Enum ABEdge
        ABE_LEFT = 0
        ABE_TOP = 1
        ABE_RIGHT = 2
        ABE_BOTTOM = 3
    End Enum

    ''' <summary>
    ''' Values match the shell's ABM_ codes passed as dwMessage to SHAppBarMessage.
    ''' </summary>
    Private Enum ABMsg
        ABM_NEW = 0
        ABM_REMOVE = 1
        ABM_QUERYPOS = 2
        ABM_SETPOS = 3
        ABM_GETSTATE = 4
        ABM_GETTASKBARPOS = 5
        ABM_ACTIVATE = 6
        ABM_GETAUTOHIDEBAR = 7
        ABM_SETAUTOHIDEBAR = 8
        ABM_WINDOWPOSCHANGED = 9
        ABM_SETSTATE = 10
    End Enum

    ''' <summary>
    ''' These arrive in wParam of the registered callback message; WndProc acts only on
    ''' ABN_POSCHANGED.
    ''' </summary>
    Private Enum ABNotify
        ABN_STATECHANGE = 0
        ABN_POSCHANGED = 1
        ABN_FULLSCREENAPP = 2
        ABN_WINDOWARRANGE = 3
    End Enum

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Every window message passes through here. Only the registered callback carrying
        ' ABN_POSCHANGED gets extra work before the base class handles the message.
        On Error GoTo processit
        If m.Msg = uCallBack Then
            Select Case m.WParam.ToInt32()
                Case ABNotify.ABN_POSCHANGED
                    ' Called when the taskbar's position has changed
                    ABSetPos()
                    Exit Select
            End Select
        End If

        MyBase.WndProc(m)
        Exit Sub

processit:
        ' Error 5 is Visual Basic's invalid procedure call or argument and 53 is file not found.
        ' Only the Case Else branch resumes at the statement after the failing one.
        Select Case Err.Number

            Case 5
                lblBottomline.Visible = True
                lblBottomline.Text = "Windows Message: No RSS data found for: " & LastRSSFeed & "    ...Try another RSS Feed."
            Case 53
                MsgBox("Windows Message: ProxyRSSFeed.xml file not found.")
            Case Else
                MsgBox("Windows Message - Error: " & Err.Number & " " & Err.Description)
                Resume Next
        End Select
    End Sub 'WndProc

    ''' <summary>
    ''' WinForms reads this when it creates the window handle, so these styles apply from the start
    ''' rather than being changed afterwards.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            ' Window Styles
            Const WS_CAPTION As Integer = &HC00000
            Const WS_BORDER As Integer = &H800000

            ' Makes the window a topmost tool window
            Const WS_EX_TOOLWINDOW As Integer = &H80
            Const WS_EX_TOPMOST As Integer = &H8

            ' Clearing the caption and border bits leaves a bare strip. ExStyle is assigned
            ' outright, so any base extended styles are replaced by exactly tool window plus
            ' topmost, which keeps the bar above normal windows and out of the taskbar's button
            ' list.
            cp.Style = (cp.Style And Not WS_CAPTION)
            cp.Style = (cp.Style And Not WS_BORDER)
            cp.ExStyle = WS_EX_TOOLWINDOW Or WS_EX_TOPMOST

            Return cp
        End Get
    End Property

    Private scrollingText As String = String.Empty

    Public Sub New()
        ' Set before any Load so loaded documents resolve no external resources through a
        ' resolver.
        xmlDoc.XmlResolver = Nothing
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' One more than the index of the headline being laid out in GetRSSFeed.
    ''' </summary>
    Private iLabelNumber As Integer


    ''' <summary>
    ''' Headline label whose Name holds the item's link, set by GetRSSFeed. It turns blue and pauses
    ''' scrolling while the pointer is over it, and opens the link when pressed.
    ''' </summary>
    Public Class MyLabels
        Inherits Label
        Sub New()

        End Sub 'New


        Private Sub MyLabels_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            On Error Resume Next
            Dim linkUri As Uri = Nothing
            ' Only an absolute http or https address is opened, so an empty Name or any other
            ' scheme does nothing; On Error Resume Next swallows a failed launch.
            If Uri.TryCreate(Me.Name.Trim, UriKind.Absolute, linkUri) AndAlso (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                Process.Start(Me.Name.Trim)
            End If
        End Sub
        Private Sub MyLabels_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
            CType(sender, Label).ForeColor = Color.Blue
            ' Stops scrolling through Form1's default instance while the pointer is over a
            ' headline; MouseLeave below restarts it.
            Form1.Timer1.Stop()
        End Sub

        Private Sub MyLabels_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
            CType(sender, Label).ForeColor = Color.White
            Form1.Timer1.Start()
        End Sub

        Private Sub MyLabels_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        End Sub

        Private Sub MyLabels_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged

        End Sub
    End Class
    Private Sub StopTimer()
        Timer1.Stop()
    End Sub

    Private Sub StartTimer()
        Timer1.Start()
    End Sub


    ''' <summary>
    ''' Fallback for a failed direct load: it runs DKGetXML.exe to completion, then loads
    ''' ProxyRSSFeed.xml from the startup folder into xmlDoc.
    ''' </summary>
    Private Sub ProxyFeed()
        On Error GoTo processit

        LaunchGetXML()
        myXTries += 1
        ' After GetRSSFeed's reset, the first call makes the count 1 and loads the file. A fourth
        ' or later call only shows the no-data text.
        If myXTries >= 4 Then
            lblBottomline.Visible = True
            lblBottomline.Text = "No RSS data found for: " & LastRSSFeed & "    Try another RSS Feed."
        ElseIf myXTries >= 1 Then
            xmlDoc.Load(Application.StartupPath & "\ProxyRSSFeed.xml")
        End If
        Exit Sub

processit:
        Select Case Err.Number

            Case 5
                ' Error 5 continues with the next statement; anything else, including a missing
                ' file, ends in a message box.
                Resume Next
            Case Else
                MsgBox("Proxy Feed - Error: " & Err.Number & " " & Err.Description)
        End Select
    End Sub

    Private Sub LaunchGetXML()
        Dim myProgramToLaunch As String

        myProgramToLaunch = System.IO.Path.Combine(Application.StartupPath, "DKGetXML.exe")

        ' Waiting blocks the UI thread until the helper exits, so ProxyFeed reads ProxyRSSFeed.xml
        ' only after the helper has finished.
        Dim myProcess As Process = Process.Start(myProgramToLaunch)
        myProcess.WaitForExit()
        myProcess.Close()
    End Sub

    ' Parse RSS Feed.
    Public Sub GetRSSFeed()
        On Error GoTo processit
        Dim myTitles As String = Nothing
        Dim myLinks As String = Nothing
        myTitles = String.Empty
        myLinks = String.Empty

        lblBottomline.Visible = True
        lblBottomline.Text = "Loading RSS Feed . . ."
        ' Resetting here gives every refresh a fresh run of proxy attempts.
        myXTries = 0
        ' If this raises error 5, processit tries the proxy file and re-enters the parse at Rerun.
        xmlDoc.Load(LastRSSFeed)                 'Invoke XML To Open The XML File
        Dim instanceTitleNdList As XmlNodeList
        Dim instanceLinkNdList As XmlNodeList
Rerun:
        instanceTitleNdList = xmlDoc.SelectNodes("/rss/channel/item/title")   'Find the title nodes in the XML
        Dim sNode As XmlNode
        For Each sNode In instanceTitleNdList
            ' Titles end up joined as "A  *  B  *  ", with a separator after every title,
            ' including the last.
            myTitles = myTitles & sNode.InnerText & "  *  "

        Next sNode

        instanceLinkNdList = xmlDoc.SelectNodes("/rss/channel/item/link")
        Dim sLinkNode As XmlNode
        For Each sLinkNode In instanceLinkNdList
            ' Links are joined the same way, with "*" after each, so the same item order pairs
            ' link i with title i.
            myLinks = myLinks & sLinkNode.InnerText & "*"
        Next sLinkNode

        ' The check is on links, so a feed that has titles but no link elements also stops here,
        ' with the message left on lblBottomline.
        If myLinks = "" Then
            lblBottomline.Visible = True
            lblBottomline.Text = "No RSS data found for: " & LastRSSFeed & "    Try another RSS Feed."
            Exit Sub
        End If
        Dim arrNewLabels As Array = Nothing
        ' Splitting "A  *  B  *  " on "*" gives "A  ", "  B  " and a trailing "  ", so UBound
        ' equals the number of titles.
        arrNewLabels = Split(myTitles, "*", , CompareMethod.Text)

        ' Create a new Label for each headline.

        Dim iCount As Integer = 0
        Dim myTop As Integer = 0
        Dim myLeft As Integer = 0
        Dim iLabelWidth As Integer

        ' Stopping below UBound skips the trailing piece after the last separator, giving exactly
        ' one label per title.
        Do While iCount < UBound(arrNewLabels)

            iLabelNumber = iCount + 1

            ' ReDim without Preserve clears earlier entries. Panel2.Controls, not Labels, is what
            ' keeps every headline and what the link loop below reads.
            ReDim Labels(iLabelNumber)
            Labels(iLabelNumber - 1) = New MyLabels
            With Labels(iLabelNumber - 1)           ' MyLabels
                ' Labels sit side by side. With widths 120 and 90, the second starts at 120 and
                ' Panel2 ends up 210 wide.
                .Location = New Point(myLeft, myTop)
                .TextAlign = ContentAlignment.TopLeft
                .ForeColor = Color.White
                .BackColor = Color.Black

                .Text = arrNewLabels(iCount)
                .AutoSize = True

                .BringToFront()
                Me.Panel2.Controls.Add(Labels(iLabelNumber - 1))
                iLabelWidth = .Width

                iCount = iCount + 1
                myLeft = myLeft + iLabelWidth
            End With

            Me.Panel2.Width = myLeft

        Loop
        Dim arrlinks As Array
        arrlinks = Split(myLinks, "*", , CompareMethod.Text)
        Dim i As Integer = 0


        ' Assigns link i to the i-th control in Panel2, counting on the labels having been added
        ' in title order.
        Do While i < UBound(arrlinks)
            If TypeOf Me.Panel2.Controls.Item(i) Is Label Then
                Me.Panel2.Controls.Item(i).Name = arrlinks(i)
                i = i + 1
            Else
                i = i + 1
            End If


        Loop
        lblBottomline.Visible = False
        ' Starts the strip 55 pixels left of Panel1's right edge, the same point Timer1_Tick wraps
        ' to.
        Me.Panel2.Left = Me.Panel1.Width - 55
        ' One pixel per 25 ms tick gives about 40 pixels of scrolling per second.
        Timer1.Interval = 25
        Timer1.Start()
        Exit Sub

processit:
        ' Error 5 takes the proxy path and then jumps back to parse whatever xmlDoc now holds.
        ' Error 53 reports the missing proxy file.
        Select Case Err.Number

            Case 5
                ProxyFeed()
                GoTo Rerun
            Case 53
                MsgBox("Get RSS Feed: ProxyRSSFeed.xml file not found.")
            Case Else
                MsgBox("Get RSS Feed - Error: " & Err.Number & " " & Err.Description)
        End Select

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' remove the appbar
        Dim abd As New APPBARDATA()
        abd.cbSize = Marshal.SizeOf(abd)
        abd.hWnd = Handle
        SHAppBarMessage(ABMsg.ABM_REMOVE, abd)
        fBarRegistered = False
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo processit

        lblBottomline.Visible = True
        lblBottomline.Text = "Loading RSS Feed . . ."
        ' Blocks the UI thread for two seconds before setup continues.
        System.Threading.Thread.Sleep(2000)
        NotifyIcon1.Icon = My.Resources.dkBL
        Me.AutoScaleBaseSize = New System.Drawing.Size(13, 5)
        Me.ClientSize = New Size(960, 25)

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.RegisterBar()
        Me.Invalidate()
        Me.Panel1.Width = Me.ClientSize.Width - Me.lblLogo.Width
        Me.Panel1.Left = Me.lblLogo.Left + Me.lblLogo.Width + 5
        Me.Panel2.Height = 16
        Me.Panel2.Width = Me.Panel1.Width - Me.lblLogo.Width
        Me.Panel2.Left = Me.Panel1.Left - Me.lblLogo.Width + 5


        Dim strConfigFolder As String = My.Application.Info.DirectoryPath & "\Config"
        Dim strConfigFile As String

        If System.IO.Directory.Exists(strConfigFolder) Then

        Else
            ' Created under the startup folder so the config files below have somewhere to live.
            System.IO.Directory.CreateDirectory(Application.StartupPath & ("\Config"))
        End If
        strConfigFile = My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss"
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss") Then

        Else

            ' A missing current-feed file is created holding one default URL.
            Dim objLogFile As System.IO.FileInfo = New System.IO.FileInfo(strConfigFile)
            Dim objWriter As System.IO.StreamWriter = objLogFile.CreateText()
            objWriter.WriteLine("http://www.dailytech.com/rss.aspx")
            objWriter.Close()
            ' The feed list file is checked and created only inside this branch, that is, only
            ' when CurrRSSFeed.rss was missing.
            strConfigFile = My.Application.Info.DirectoryPath & "\Config\RSSFeedList.lst"

            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Config\RSSFeedList.lst") Then

            Else

                Dim objLogFile1 As System.IO.FileInfo = New System.IO.FileInfo(strConfigFile)
                Dim objWriter1 As System.IO.StreamWriter = objLogFile1.CreateText()
                objWriter1.WriteLine("http://www.dailytech.com/rss.aspx")
                objWriter1.Close()
            End If
        End If
        strConfigFile = My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss"

        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss") Then
            Dim objStreamFileO As System.IO.StreamReader
            objStreamFileO = System.IO.File.OpenText(strConfigFile)
            ' Each line overwrites the last, so LastRSSFeed ends up as the file's final line. An
            ' empty file leaves it unchanged.
            Do While objStreamFileO.Peek <> -1

                LastRSSFeed = objStreamFileO.ReadLine
            Loop
            objStreamFileO.Close()
        End If


        ' Lets pending paint messages run before the thread blocks again, so the loading text can
        ' appear.
        Application.DoEvents()
        System.Threading.Thread.Sleep(2000)
        GetRSSFeed()
        ' Hidden after the feed loads, since the logo and the Refresh menu open this form on
        ' demand.
        RSSFeedConfig.Hide()
        Exit Sub

processit:
        Select Case Err.Number
            Case Else
                MsgBox("BKBottomline Load - Error: " & Err.Number & " " & Err.Description)
                ' Any error is reported and setup continues at the next statement, so a failure
                ' partway still reaches GetRSSFeed.
                Resume Next
        End Select
    End Sub


    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim intMouseDowns As Short
        ' Left alone gives 1, right alone gives 2, and left plus right gives 3.
        intMouseDowns = CShort(e.Button \ MouseButtons.Left)    'Which mouse buttons are pressed


        If intMouseDowns = 1 Then
            ReleaseCapture()
            ' Releasing capture and posting a non-client press on the caption lets the user drag
            ' the captionless strip as if by a title bar.
            SendMessage(Me.Handle.ToInt32(), WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub HideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideToolStripMenuItem.Click
        Me.Visible = False

        Me.AutoScaleBaseSize = New System.Drawing.Size(13, 5)
        ' A height of 0 marks the bar as hidden; Show and the tray double-click test for a height
        ' below 20.
        Me.ClientSize = New Size(960, 0)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        ' Called only while registered, so the toggle removes the appbar and frees its strip.
        If fBarRegistered Then Me.RegisterBar()

    End Sub

    Private Sub ShowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToolStripMenuItem.Click
        ' The height test means a Show while already visible does nothing, so it cannot toggle the
        ' appbar off.
        If Me.ClientSize.Height < 20 Then


            Me.AutoScaleBaseSize = New System.Drawing.Size(16, 5)
            Me.ClientSize = New Size(960, 25)

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            ' The bar is unregistered here after Hide, so this call registers it again and
            ' ABSetPos puts it back at the bottom edge.
            Me.RegisterBar()
            Me.Visible = True
            Me.Invalidate()
        End If


    End Sub


    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAboutDKMC.ShowDialog()
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Same restore as ShowToolStripMenuItem_Click, reached from the tray icon.
        If Me.ClientSize.Height < 20 Then


            Me.AutoScaleBaseSize = New System.Drawing.Size(16, 5)
            Me.ClientSize = New Size(960, 25)

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.RegisterBar()
            Me.Visible = True
            Me.Invalidate()
        End If

    End Sub

    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        ' Opens the feed configuration form rather than reloading directly.
        RSSFeedConfig.Show()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error GoTo processit
        Dim i As Integer = 0

        ' From here on a failing statement is skipped and the loop carries on with the next
        ' control.
        On Error Resume Next
        Do While i < Me.Panel1.Controls.Count
            ' Only Panel children of Panel1 scroll. Every other child keeps its place but is still
            ' counted by i.
            If TypeOf Me.Panel1.Controls.Item(i) Is Panel Then
                Me.Panel1.Controls(i).Left -= 1

                If Me.Panel1.Controls(i).Left + Me.Panel1.Controls(i).Width < 0 Then
                    ' When the panel's right edge passes 0, it jumps back. For a Panel1 800 wide,
                    ' a 3000-wide panel wraps once Left falls below -3000 and restarts at 745.
                    Me.Panel1.Controls(i).Left = Me.Panel1.Width - 55

                End If
                i = i + 1
            Else
                i = i + 1

            End If

        Loop

        Exit Sub

processit:
        Select Case Err.Number

            Case Else
                MsgBox("Scroll RSS Feed - Error: " & Err.Number & " " & Err.Description)
                Resume Next
        End Select


    End Sub

    Private Sub lblBottomline_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBottomline.MouseHover
        ' Hovering over the status text pauses scrolling, the same as hovering over a headline.
        Timer1.Stop()
    End Sub

    Private Sub lblBottomline_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBottomline.MouseLeave

        Timer1.Start()
    End Sub
    Private Sub lblLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLogo.Click
        RSSFeedConfig.Show()
    End Sub

    Private Sub lblLogo_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLogo.MouseHover
        ' Shows the current feed URL, so the tooltip tracks any change to LastRSSFeed.
        ToolTip1.SetToolTip(Me.lblLogo, "DKBottomline - RSS Feed: " & LastRSSFeed)
    End Sub

    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        If Me.Visible = False Then
            ' Only sets the balloon text while the bar is hidden; nothing here shows the balloon.
            NotifyIcon1.BalloonTipText = "DKBottomline."
        End If
    End Sub

    Private Sub Screen2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Screen2ToolStripMenuItem.Click
        Dim monitor As Screen
        ' Each non-primary screen overwrites the position, so with several secondary screens the
        ' last one listed wins.
        For Each monitor In Screen.AllScreens
            If Not monitor.Primary Then
                Me.Location = New Point _
                    (monitor.WorkingArea.Left, _
                    monitor.WorkingArea.Top + _
                    monitor.WorkingArea.Height - Me.Height)
                Me.Width = monitor.WorkingArea.Width
            End If
        Next
        ' If the bar was registered, this removes it and the form stays on the secondary screen.
        ' If not, it registers again, and ABSetPos moves it back to the primary monitor's bottom
        ' edge.
        RegisterBar()
        ' Recomputes Panel1 from the new client width so the scrolling area follows the resized
        ' form.
        Me.Panel1.Width = Me.ClientSize.Width - Me.lblLogo.Width
        Me.Panel1.Left = Me.lblLogo.Left + Me.lblLogo.Width + 5

    End Sub
End Class 'Form1
