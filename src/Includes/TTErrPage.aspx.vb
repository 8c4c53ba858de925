''' <summary>
''' The page every handler redirects to after an exception: it shows Session("TTErrMsg").
''' </summary>
Public Class TTErrPage
    Inherits System.Web.UI.Page

    Protected WithEvents lblErrMsg As Label

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblErrMsg.Text = HttpUtility.HtmlEncode(CStr(Session("TTErrMsg")))
    End Sub

End Class
