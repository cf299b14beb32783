' Stands in for Internet Explorer's browser control (SHDocVw through COM, and its AxSHDocVw
' wrapper), which this machine doesn't have: only the members that DKGetXML calls. Navigate
' downloads the page, and ExecWB with OLECMDID_SAVEAS saves it.

Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_SAVEAS = 4
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

    <Flags()> _
    Public Enum OLECMDF
        OLECMDF_SUPPORTED = 1
        OLECMDF_ENABLED = 2
    End Enum
End Namespace

Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private m_Document As String

        Public Property OcxState As System.Windows.Forms.AxHost.State

        ' The downloaded text, or Nothing when there is none.
        Public ReadOnly Property Document As Object
            Get
                Return m_Document
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String)
            m_Document = Nothing
            Try
                Using client As New System.Net.WebClient
                    m_Document = client.DownloadString(URL)
                End Using
            Catch ex As System.Net.WebException
                ' A browser shows its error page here; the page leaves no document.
            End Try
        End Sub

        Public Function QueryStatusWB(ByVal cmdID As SHDocVw.OLECMDID) As SHDocVw.OLECMDF
            If m_Document Is Nothing Then Return SHDocVw.OLECMDF.OLECMDF_SUPPORTED
            Return SHDocVw.OLECMDF.OLECMDF_SUPPORTED Or SHDocVw.OLECMDF.OLECMDF_ENABLED
        End Function

        ' Saves the document to the path in pvaIn.
        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, ByRef pvaIn As Object, ByRef pvaOut As Object)
            If m_Document Is Nothing Then Throw New InvalidOperationException("There is no document to save.")
            System.IO.File.WriteAllText(CStr(pvaIn), m_Document)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
