' Sign-in stand-in: no password and no sign-in service. It sets the session values the screens
' read from the seed's user and branch rows and lists the screens of the menu table as links.
Imports WELNONO.DAL_WELNONO

Public Class UI_login
    Inherits System.Web.UI.Page

    Protected WithEvents txtUsrId As TextBox
    Protected WithEvents btnLogin As Button
    Protected WithEvents lblMsg As Label
    Protected WithEvents litScreens As Literal
    Private ObjWELNONO As New clsWELNONO

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        Dim dtUsr As DataTable = ObjWELNONO.FnGetDataTable("SELECT u.UsrId, u.JobRole, u.LangId, b.* FROM SAM_tUsrMst u JOIN SAM_tBrMst b ON b.BrId = u.BrId WHERE u.UsrId = @p0", UCase(Trim(txtUsrId.Text)))
        If dtUsr.Rows.Count = 0 Then
            lblMsg.Text = "Unknown user id."
            Return
        End If
        Dim drUsr As DataRow = dtUsr.Rows(0)
        lblMsg.Text = ""
        Session.Clear()
        Session("evUsrId") = drUsr("UsrId")
        Session("evJobRole") = drUsr("JobRole")
        Session("evBrId") = drUsr("BrId")
        Session("evBrName") = drUsr("BrName")
        Session("evBnkName") = drUsr("BnkName")
        Session("evBusnsDt") = Format(CDate(drUsr("BusnsDt")), Global_asax.DateFormat)
        Session("evBrCyId") = drUsr("CyId")
        Session("evBrDefLangId") = drUsr("DefLangId")
        Session("evUsrBrwLang") = drUsr("LangId")
        Session("evCmpName") = drUsr("CmpName")
        Session("evPrdDesc") = drUsr("PrdDesc")
        Session("evLogDt") = Format(Now, Global_asax.DateFormat)
        Session("evLogTime") = Format(Now, "HH:mm:ss")
        Session("evDateTime") = Format(Now, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString()
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
        If CStr(Session("evUsrId")) = "" Then Return
        Dim StrHtml As String = "<p>Signed in as " & HttpUtility.HtmlEncode(Session("evUsrId")) & " [" & HttpUtility.HtmlEncode(Session("evJobRole")) & "]</p><ul>"
        For Each drMenu As DataRow In ObjWELNONO.FnGetDataTable("SELECT MId, ScrId, MnuName, MenuPath, Link FROM SAM_tMnuMst WHERE MnuType = 'S' ORDER BY MId").Rows
            Dim objAcr As Object = ObjWELNONO.FnExecuteScalar("SELECT AccessRights FROM SAM_tJobRoleRights WHERE JobRole = @p0 AND MId = @p1", Session("evJobRole"), drMenu("MId"))
            Dim StrUrl As String = drMenu("Link") & "?ACR=" & HttpUtility.UrlEncode(CStr(If(objAcr, ""))) & "&MID=" & drMenu("MId") & "&SCR=" & drMenu("ScrId") & "&MPT=" & HttpUtility.UrlEncode(drMenu("MenuPath"))
            StrHtml &= "<li><a href=""" & HttpUtility.HtmlAttributeEncode(StrUrl) & """>" & HttpUtility.HtmlEncode(drMenu("MnuName")) & "</a></li>"
        Next
        litScreens.Text = StrHtml & "</ul>"
    End Sub

End Class
