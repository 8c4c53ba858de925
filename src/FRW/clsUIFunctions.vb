Imports WELNONO.DAL_WELNONO

Namespace Global.TTUIFunctions.FRW

    ''' <summary>
    ''' GetIt: a screen's code typed in the page header, optionally followed, after the delimiter,
    ''' by a toolbar letter and the key values that the opened screen takes over.
    ''' </summary>
    Public Class clsUIFunctions
        Private ObjWELNONO As New clsWELNONO

        Public Function FnGetDelimiter(ByVal StrPurpose As String) As String
            Return "/"
        End Function

        ''' <summary>
        ''' The collection FnGetIt reads for a code whose menu the role may open, Nothing otherwise.
        ''' </summary>
        Public Function FnGetItCommon(ByVal StrText As String, ByVal StrScrId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As Collection
            Dim StrDelim As String = FnGetDelimiter("GetIt")
            Dim ArrParts() As String = Split(Trim(StrText), StrDelim)
            Dim dtMenu As DataTable = ObjWELNONO.FnGetDataTable("SELECT m.MId, m.ScrId, m.MenuPath, r.AccessRights, m.Link, m.ScrType FROM SAM_tMnuMst m " &
                "JOIN SAM_tJobRoleRights r ON r.MId = m.MId AND r.JobRole = @p1 WHERE m.GetItCode = @p0", ArrParts(0), StrJobRole)
            If ArrParts(0) = "" Or dtMenu.Rows.Count = 0 Then Return Nothing
            Dim drMenu As DataRow = dtMenu.Rows(0)
            Dim StrUrl As String = drMenu("Link") & "?ACR=" & drMenu("AccessRights") & "&MID=" & drMenu("MId") & "&SCR=" & drMenu("ScrId") & "&MPT=" & drMenu("MenuPath")
            Dim coColn As New Collection
            coColn.Add(-1, "HasValues")
            coColn.Add(CStr(drMenu("MId")), "MnuId")
            coColn.Add(CStr(drMenu("ScrId")), "ScreenId")
            coColn.Add(CStr(drMenu("MenuPath")), "MenuPath")
            coColn.Add(CStr(drMenu("AccessRights")), "AccessRights")
            coColn.Add(ArrParts(0), "ScrAcronym")
            coColn.Add(CStr(drMenu("ScrType")), "ScrType")
            coColn.Add(If(ArrParts.Length > 1, ArrParts(1), ""), "Mode")
            coColn.Add(If(ArrParts.Length > 2, Join(ArrParts.Skip(2).ToArray(), StrDelim), ""), "KeyFields")
            coColn.Add(ArrParts.Length, "SplitLength")
            If ArrParts.Length > 1 And (UCase(drMenu("ScrType")) = "EV" Or UCase(drMenu("ScrType")) = "N") Then
                coColn.Add("<script language='javascript'>window.open('" & StrUrl & "')</script>", "PageType")
            Else
                coColn.Add(StrUrl, "PageType")
            End If
            Return coColn
        End Function

        ''' <summary>
        ''' {"-1", maker} when the screen's record of these keys (branch, product, account, joined by
        ''' the delimiter) waits for authorisation, else {"0", ""}.
        ''' </summary>
        Public Function FnGetUnAuthorizedId(ByVal StrUnqId As String, ByVal StrScrId As String, ByVal StrKeyFields As String) As String()
            Dim objTable As Object = ObjWELNONO.FnExecuteScalar("SELECT MainTable FROM SAM_tMnuMst WHERE ScrId=@p0 AND MainTable <> ''", StrScrId)
            Dim ArrKeys() As String = Split(StrKeyFields, FnGetDelimiter("GetIt"))
            If objTable Is Nothing Or ArrKeys.Length < 3 Then Return New String() {"0", ""}
            Dim objMaker As Object = ObjWELNONO.FnExecuteScalar("SELECT MakerId FROM " & CStr(objTable) & " WHERE BrID=@p0 AND PrdID=@p1 AND AcctID=@p2 AND RecKind='U'", ArrKeys(0), ArrKeys(1), ArrKeys(2))
            Return If(objMaker Is Nothing, New String() {"0", ""}, New String() {"-1", CStr(objMaker)})
        End Function
    End Class

End Namespace
