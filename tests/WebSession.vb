Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' A browser's side of a Web Forms page over HTTP: it keeps the cookies, reads the form's fields
''' (__VIEWSTATE, hidden fields, boxes, lists) and posts them back with __EVENTTARGET set to a button.
''' </summary>
Public Class WebSession
    Private ReadOnly StrBase As String
    Private ReadOnly objCookies As New CookieContainer
    Public Page As String = ""
    Public Url As String = ""

    Public Sub New(ByVal StrBaseUrl As String)
        StrBase = StrBaseUrl
    End Sub

    Private Function FnSend(ByVal StrUrl As String, ByVal StrBody As String) As String
        Dim objReq As HttpWebRequest = WebRequest.Create(StrUrl)
        objReq.CookieContainer = objCookies
        If StrBody IsNot Nothing Then
            objReq.Method = "POST"
            objReq.ContentType = "application/x-www-form-urlencoded"
            Dim ArrBody() As Byte = Text.Encoding.UTF8.GetBytes(StrBody)
            objReq.GetRequestStream().Write(ArrBody, 0, ArrBody.Length)
        End If
        Using objResp As HttpWebResponse = objReq.GetResponse(), objReader As New IO.StreamReader(objResp.GetResponseStream())
            Url = objResp.ResponseUri.ToString()
            Page = objReader.ReadToEnd()
        End Using
        Return Page
    End Function

    Public Function GetPage(ByVal StrPath As String) As String
        Return FnSend(StrBase & StrPath, Nothing)
    End Function

    ''' <summary>The form's fields; those a browser posts leave out the disabled ones.</summary>
    Public Function Fields(Optional ByVal blnPosted As Boolean = False) As Dictionary(Of String, String)
        Dim dicFields As New Dictionary(Of String, String)
        For Each objMatch As Match In Regex.Matches(Page, "<input((?:[^>""]|""[^""]*"")*)>")
            Dim StrAttrs As String = objMatch.Groups(1).Value
            Dim StrName As String = Regex.Match(StrAttrs, "name=""([^""]*)""").Groups(1).Value
            Dim StrType As String = Regex.Match(StrAttrs, "type=""([^""]*)""").Groups(1).Value
            If StrName = "" Or StrType = "button" Or StrType = "submit" Or (StrType = "checkbox" And Not StrAttrs.Contains("checked")) Or (blnPosted And StrAttrs.Contains("disabled=")) Then Continue For
            dicFields(WebUtility.HtmlDecode(StrName)) = WebUtility.HtmlDecode(Regex.Match(StrAttrs, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each objMatch As Match In Regex.Matches(Page, "<textarea[^>]*name=""([^""]*)""([^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
            If blnPosted And objMatch.Groups(2).Value.Contains("disabled=") Then Continue For
            dicFields(objMatch.Groups(1).Value) = WebUtility.HtmlDecode(objMatch.Groups(3).Value).TrimStart(vbCr, vbLf)
        Next
        For Each objMatch As Match In Regex.Matches(Page, "<select[^>]*name=""([^""]*)""([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            If blnPosted And objMatch.Groups(2).Value.Contains("disabled=") Then Continue For
            Dim objSel As Match = Regex.Match(objMatch.Groups(3).Value, "<option selected=""selected"" value=""([^""]*)""")
            dicFields(objMatch.Groups(1).Value) = WebUtility.HtmlDecode(objSel.Groups(1).Value)
        Next
        Return dicFields
    End Function

    Public Function Value(ByVal StrName As String) As String
        Dim StrVal As String = Nothing
        Fields().TryGetValue(StrName, StrVal)
        Return StrVal
    End Function

    ''' <summary>The text of a server-side table cell such as the status bar's sbRecStatus.</summary>
    Public Function Cell(ByVal StrId As String) As String
        Return Regex.Match(Page, "id=""" & StrId & """>([^<]*)").Groups(1).Value
    End Function

    ''' <summary>The message that FnDispMsg shows on this page, "" when there is none.</summary>
    Public Function Message() As String
        Return Regex.Unescape(Regex.Match(Page, "FnDispMsg\('(.*?)','").Groups(1).Value)
    End Function

    ''' <summary>Posts the form as the button StrTarget does, with the fields given as name, value pairs.</summary>
    Public Function Post(ByVal StrTarget As String, ByVal ParamArray ArrValues() As String) As String
        Dim dicFields As Dictionary(Of String, String) = Fields(True)
        dicFields("__EVENTTARGET") = StrTarget
        dicFields("__EVENTARGUMENT") = ""
        For IntLoop As Integer = 0 To ArrValues.Length - 2 Step 2
            If ArrValues(IntLoop + 1) Is Nothing Then dicFields.Remove(ArrValues(IntLoop)) Else dicFields(ArrValues(IntLoop)) = ArrValues(IntLoop + 1)
        Next
        Dim StrAction As String = WebUtility.HtmlDecode(Regex.Match(Page, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim StrBody As String = String.Join("&", dicFields.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return FnSend(New Uri(New Uri(Url), StrAction).ToString(), StrBody)
    End Function

    ''' <summary>A toolbar click: the letter goes into ToolTxt and btnToolHidden (btnGHUHidden for G, H, U) posts.</summary>
    Public Function Toolbar(ByVal StrLetter As String, ByVal ParamArray ArrValues() As String) As String
        Return Post(If("GHU".Contains(StrLetter), "btnGHUHidden", "btnToolHidden"), {"ToolTxt", StrLetter}.Concat(ArrValues).ToArray())
    End Function

    Public Sub SignIn(ByVal StrUsrId As String)
        GetPage("/UI_login.aspx")
        Post("", "txtUsrId", StrUsrId, "btnLogin", "Sign in")
    End Sub

    ''' <summary>A new session of the user, signed in, on the page StrPath.</summary>
    Public Shared Function FnOpen(ByVal StrBaseUrl As String, ByVal StrUsrId As String, ByVal StrPath As String) As WebSession
        Dim objWeb As New WebSession(StrBaseUrl)
        objWeb.SignIn(StrUsrId)
        objWeb.GetPage(StrPath)
        Return objWeb
    End Function
End Class
