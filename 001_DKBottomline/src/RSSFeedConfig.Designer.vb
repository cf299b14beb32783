<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RSSFeedConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblRSSFeed = New System.Windows.Forms.Label
        Me.txtRSSFeed = New System.Windows.Forms.TextBox
        Me.lstRSSFeeds = New System.Windows.Forms.ListBox
        Me.btnLoad = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblRSSFeed
        '
        Me.lblRSSFeed.AutoSize = True
        Me.lblRSSFeed.Location = New System.Drawing.Point(12, 15)
        Me.lblRSSFeed.Name = "lblRSSFeed"
        Me.lblRSSFeed.Size = New System.Drawing.Size(56, 13)
        Me.lblRSSFeed.TabIndex = 0
        Me.lblRSSFeed.Text = "RSS Feed:"
        '
        'txtRSSFeed
        '
        Me.txtRSSFeed.Location = New System.Drawing.Point(74, 12)
        Me.txtRSSFeed.Name = "txtRSSFeed"
        Me.txtRSSFeed.Size = New System.Drawing.Size(317, 20)
        Me.txtRSSFeed.TabIndex = 1
        '
        'lstRSSFeeds
        '
        Me.lstRSSFeeds.FormattingEnabled = True
        Me.lstRSSFeeds.Location = New System.Drawing.Point(12, 41)
        Me.lstRSSFeeds.Name = "lstRSSFeeds"
        Me.lstRSSFeeds.Size = New System.Drawing.Size(460, 147)
        Me.lstRSSFeeds.TabIndex = 3
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(397, 10)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 2
        Me.btnLoad.Text = "Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'RSSFeedConfig
        '
        Me.AcceptButton = Me.btnLoad
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 200)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.lstRSSFeeds)
        Me.Controls.Add(Me.txtRSSFeed)
        Me.Controls.Add(Me.lblRSSFeed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RSSFeedConfig"
        Me.ShowInTaskbar = False
        Me.Text = "DKBottomline - RSS List"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRSSFeed As System.Windows.Forms.Label
    Friend WithEvents txtRSSFeed As System.Windows.Forms.TextBox
    Friend WithEvents lstRSSFeeds As System.Windows.Forms.ListBox
    Friend WithEvents btnLoad As System.Windows.Forms.Button

End Class
