Public Class RSSFeedConfig

    ' Each time the window is shown it lists the feeds in RSSFeedList.lst and the current feed.
    Private Sub RSSFeedConfig_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub

        lstRSSFeeds.Items.Clear()
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Config\RSSFeedList.lst") Then
            lstRSSFeeds.Items.AddRange(System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\Config\RSSFeedList.lst"))
        End If
        txtRSSFeed.Text = Form1.LastRSSFeed
    End Sub

    Private Sub lstRSSFeeds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRSSFeeds.SelectedIndexChanged
        If lstRSSFeeds.SelectedItem IsNot Nothing Then
            txtRSSFeed.Text = lstRSSFeeds.SelectedItem.ToString
        End If
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim strRSSFeed As String = txtRSSFeed.Text.Trim

        If strRSSFeed = "" Then
            MsgBox("Please enter an RSS Feed address.")
            Exit Sub
        End If

        ' Form1 takes the last line of CurrRSSFeed.rss as the feed.
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\Config\CurrRSSFeed.rss", strRSSFeed & vbNewLine)
        If Not lstRSSFeeds.Items.Contains(strRSSFeed) Then
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\Config\RSSFeedList.lst", strRSSFeed & vbNewLine)
            lstRSSFeeds.Items.Add(strRSSFeed)
        End If

        ' GetRSSFeed adds labels and names them by position, so the old headlines go first.
        Form1.LastRSSFeed = strRSSFeed
        Form1.Panel2.Controls.Clear()
        Form1.GetRSSFeed()
        Me.Hide()
    End Sub
End Class
