Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports SHDocVw

<PermissionSetAttribute(SecurityAction.Demand, Name:="FullTrust")> _
Public Class Form1

    Inherits System.Windows.Forms.Form

    Dim LastRSSFeed As String = Nothing
    Public myTries As Integer = 0

    Private Function IsSaveAsAvailable() As Boolean

        ' Query the state of the SaveAs command.
        Dim status As Integer = WebBrowser1.QueryStatusWB(OLECMDID.OLECMDID_SAVEAS)

    End Function

    Private Sub Navigate(ByVal address As String)

        ' Don't navigate to nothing, to a blank address, or to a file
        If String.IsNullOrEmpty(address) OrElse address.Equals("about:blank") Then Return

        ' If the address does not begin with a protocol, assume HTTP.
        If Not address.StartsWith("http://") And Not address.StartsWith("https://") Then
            address = "http://" + address
        End If

        ' Navigate to the page.
        Try
            WebBrowser1.Navigate(address)
        Catch ex As UriFormatException
            ' A malformed address is dropped without a message, and the save attempts and timers
            ' still run.
            Return
        End Try


    End Sub

    Private Sub SaveNoPrompt()

        Dim myfilenamePath As String

        Dim vaPath As Object = WebBrowser1.Document

        myfilenamePath = Application.StartupPath + "\ProxyRSSFeed.xml"
        ' Sleep blocks the UI thread for a second, so timer ticks and browser events wait until it
        ' returns.
        System.Threading.Thread.Sleep(1000)

        ' From here every error is skipped, so a failed save only shows up as a missing file, or one
        ' with no RSS feed, at the next Timer1 tick.
        On Error Resume Next

        WebBrowser1.ExecWB(OLECMDID.OLECMDID_SAVEAS, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, myfilenamePath, vaPath)
        myTries = myTries + 1
        Debug.Write("myTries: " & myTries & vbNewLine)

        ' Every call counts as a try, even when ExecWB failed silently, and the toolbar button
        ' counts too. From the third call, a save that left no feed in the file is replaced by the
        ' placeholder feed and the process ends.
        If myTries >= 3 AndAlso Not (System.IO.File.Exists(myfilenamePath) AndAlso System.IO.File.ReadAllText(myfilenamePath) Like "*<rss*") Then

            Dim myfile As System.IO.FileInfo = New System.IO.FileInfo(myfilenamePath)

            Dim fileStr As System.IO.StreamWriter
            fileStr = myfile.CreateText
            fileStr.WriteLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            fileStr.WriteLine("<rss version=""2.0"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:atom=""http://www.w3.org/2005/Atom"">")
            fileStr.WriteLine("<channel>")
            fileStr.WriteLine("<docs>http://www.rssboard.org/rss-specification</docs>")
            fileStr.WriteLine("<atom:link rel=""self"" type=""application/rss+xml"" href=""http://www.TelreRel.example"" />")
            fileStr.WriteLine("<title>RSS Feed</title>")
            fileStr.WriteLine("<description>Invalid RSS Feed.</description>")
            fileStr.WriteLine("<link>http://www.TelreRel.example</link>")
            fileStr.WriteLine("<language>en-us</language>")
            fileStr.WriteLine("<copyright>Copyright 2008 TelreRel</copyright>")
            fileStr.WriteLine("<dc:creator>TelreRel</dc:creator>")
            fileStr.WriteLine("" & vbNewLine)
            fileStr.WriteLine(" <item>")
            fileStr.WriteLine("    <title>RSS Feed - Initialization Failed for: " & System.Security.SecurityElement.Escape(LastRSSFeed) & "    Please try another Feed.</title>")
            fileStr.WriteLine("    <description><![CDATA[ Invalid address.]]></description>")
            fileStr.WriteLine("    <link>" & System.Security.SecurityElement.Escape(LastRSSFeed) & "</link>")
            fileStr.WriteLine("        <pubDate>" & Now.ToUniversalTime.ToString("r") & "</pubDate>")
            fileStr.WriteLine("        <dc:creator>TelreRel</dc:creator>")
            fileStr.WriteLine("        <guid isPermaLink=""false"">tag:www.TelreRel.example</guid>")
            fileStr.WriteLine(" </item>")
            fileStr.WriteLine(" </channel>")
            fileStr.WriteLine("</rss>")
            fileStr.Close()

            ' End stops the process at once, so FormClosing and Dispose do not run.
            Application.DoEvents()
            End
        End If

        ' Timer1 checks the file 3000 ms later and calls this method again if the file holds no
        ' RSS feed.
        Timer1.Enabled = True


    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error GoTo ErrorHandle

        ' Moving the form to x = 10000 and hiding it keeps the helper off screen. The designer
        ' also starts it minimized and out of the taskbar.
        Me.Left = 10000
        Me.Visible = False

        'Get last RSS Feed
        Dim SettingsRSSConfigFilePath As String = My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss"
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss") = True Then
            Dim sr As System.IO.StreamReader = System.IO.File.OpenText(SettingsRSSConfigFilePath)
            ' Only the last line of the config file is kept. An empty or missing file leaves
            ' LastRSSFeed as Nothing, and Navigate then does nothing.
            While Not sr.Peek = -1
                LastRSSFeed = sr.ReadLine
            End While
            sr.Close()
        End If

        Navigate(LastRSSFeed)
        Application.DoEvents()

        Dim myfilename As String
        myfilename = Application.StartupPath + "\ProxyRSSFeed.xml"
        ' An old saved feed is deleted so Timer1_Tick cannot take it for a fresh save. When none
        ' exists, a one-line file with no "<rss" in it is created, which the tick check also
        ' rejects.
        If My.Computer.FileSystem.FileExists(myfilename) Then
            My.Computer.FileSystem.DeleteFile(myfilename)
        Else
            Dim myfile As System.IO.FileInfo = New System.IO.FileInfo(myfilename)

            Dim fileStr As System.IO.StreamWriter
            fileStr = myfile.CreateText
            fileStr.WriteLine("DKBottomline RSS Reader.")
            fileStr.Close()
        End If
        Application.DoEvents()


        System.Threading.Thread.Sleep(1000)
        SaveNoPrompt()
        Return

ErrorHandle:

        Select Case Err.Number
            ' This error ends the load handler at once and skips the remaining steps. Every other
            ' error shows a box and resumes with the next statement.
            Case -2147221248
                'saveas initialization, then form closed
                Exit Sub
            Case 53
                MsgBox("Get XML file - Error: ProxyRSSFeed.xml file not found.")
            Case Else
                MsgBox("Get XML file - Error: " & Err.Number & " " & Err.Description)
        End Select

        Resume Next

    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

    End Sub

    Private Sub webBrowser1_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        'Purpose: Check ProxyRSSFeed.xml; exit once it holds an RSS feed, otherwise try the save again.
        Try
            Dim myFile As String = Application.StartupPath & "\ProxyRSSFeed.xml"
            Dim myCurrData As String = Nothing

            If System.IO.File.Exists(myFile) = True Then
                Dim sr As System.IO.StreamReader = System.IO.File.OpenText(myFile)

                Do While sr.Peek <> -1
                    myCurrData = myCurrData & sr.ReadLine()
                    ' The pattern is tested on all text read so far, so an "<rss" element anywhere in
                    ' the file ends the process at once through End, before the reader is closed.
                    If myCurrData Like "*<rss*" Then
                        End
                    End If
                Loop
                sr.Close()
            End If


            ' The timer is stopped before saving again so no tick fires during the one-second
            ' sleep. SaveNoPrompt turns it back on.
            Timer1.Enabled = False
            SaveNoPrompt()

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        SaveNoPrompt()
    End Sub

    ''' <summary>
    ''' This timer is on from startup, so 30000 ms after launch it overwrites ProxyRSSFeed.xml with
    ''' the placeholder and exits, whatever the file holds at that moment.
    ''' </summary>
    Private Sub tmrExitApp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrExitApp.Tick

        Try
            Dim myfilenamePath As String
            myfilenamePath = Application.StartupPath + "\ProxyRSSFeed.xml"
            Dim myfile As System.IO.FileInfo = New System.IO.FileInfo(myfilenamePath)

            Dim fileStr As System.IO.StreamWriter
            fileStr = myfile.CreateText()
            fileStr.WriteLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            fileStr.WriteLine("<rss version=""2.0"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:atom=""http://www.w3.org/2005/Atom"">")
            fileStr.WriteLine("<channel>")
            fileStr.WriteLine("<docs>http://www.rssboard.org/rss-specification</docs>")
            fileStr.WriteLine("<atom:link rel=""self"" type=""application/rss+xml"" href=""http://www.TelreRel.example"" />")
            fileStr.WriteLine("<title>RSS Feed</title>")
            fileStr.WriteLine("<description>Invalid RSS Feed.</description>")
            fileStr.WriteLine("<link>http://www.TelreRel.example</link>")
            fileStr.WriteLine("<language>en-us</language>")
            fileStr.WriteLine("<copyright>Copyright 2008 TelreRel</copyright>")
            fileStr.WriteLine("<dc:creator>TelreRel</dc:creator>")
            fileStr.WriteLine("" & vbNewLine)
            fileStr.WriteLine(" <item>")
            fileStr.WriteLine("    <title>RSS Feed - Initialization Failed for: " & System.Security.SecurityElement.Escape(LastRSSFeed) & "    Please try another Feed.</title>")
            fileStr.WriteLine("    <description><![CDATA[ Invalid address.]]></description>")
            fileStr.WriteLine("    <link>" & System.Security.SecurityElement.Escape(LastRSSFeed) & "</link>")
            fileStr.WriteLine("        <pubDate>" & Now.ToUniversalTime.ToString("r") & "</pubDate>")
            fileStr.WriteLine("        <dc:creator>TelreRel</dc:creator>")
            fileStr.WriteLine("        <guid isPermaLink=""false"">tag:www.TelreRel.example</guid>")
            fileStr.WriteLine(" </item>")
            fileStr.WriteLine(" </channel>")
            fileStr.WriteLine("</rss>")
            fileStr.Close()

            Application.DoEvents()

            End


        Catch ex As System.Exception
            MsgBox("Exit: " & ex.Message)
        End Try

    End Sub
End Class
