Imports WELNONO.DAL_WELNONO

''' <summary>
''' The menu tree (SAM_tMnuMst) as the pages' Parent, Close and child-menu buttons read it.
''' </summary>
Public Class OM_MainPage
    Private ObjWELNONO As New clsWELNONO

    Private Const StrMenuSql As String = "SELECT m.MId, m.ScrId, m.MenuPath, IFNULL(r.AccessRights, '') AS AccessRights, m.Link AS link, m.MnuType, m.ParentMId " &
        "FROM SAM_tMnuMst m LEFT JOIN SAM_tJobRoleRights r ON r.MId = m.MId AND r.JobRole = @p1 WHERE m.MId = @p0"

    ''' <summary>The parent menu of MID.</summary>
    Public Function FnGetUpMenuDetl(ByVal StrUnqId As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Dim objParent As Object = ObjWELNONO.FnExecuteScalar("SELECT ParentMId FROM SAM_tMnuMst WHERE MId=@p0", StrMnuId)
        Return ObjWELNONO.FnGetDataSet(StrMenuSql, objParent, StrJobRole)
    End Function

    ''' <summary>The top menu above MID.</summary>
    Public Function FnGetTopMenuDetl(ByVal StrUnqId As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
        Dim StrTop As String = StrMnuId
        Dim objParent As Object = ObjWELNONO.FnExecuteScalar("SELECT ParentMId FROM SAM_tMnuMst WHERE MId=@p0", StrTop)
        Do While objParent IsNot Nothing AndAlso CStr(objParent) <> ""
            StrTop = CStr(objParent)
            objParent = ObjWELNONO.FnExecuteScalar("SELECT ParentMId FROM SAM_tMnuMst WHERE MId=@p0", StrTop)
        Loop
        Return ObjWELNONO.FnGetDataSet(StrMenuSql, StrTop, StrJobRole)
    End Function

    ''' <summary>
    ''' The child menus of MID that the role may open: a "menus" table and an "items" table joined
    ''' on the first column; a single column "Exit" where there is none.
    ''' </summary>
    Public Function FnGetChildMnuDetl(ByVal StrUnqId As String, ByVal StrToolTxt As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrJobRole As String) As DataSet
        Dim dtItems As DataTable = ObjWELNONO.FnGetDataTable("SELECT m.ParentMId AS PMId, m.MId, m.MnuName, m.Link FROM SAM_tMnuMst m JOIN SAM_tJobRoleRights r ON r.MId = m.MId AND r.JobRole = @p1 WHERE m.ParentMId = @p0", StrMnuId, StrJobRole)
        Dim dsRes As New DataSet
        If dtItems.Rows.Count = 0 Then
            dsRes.Tables.Add().Columns.Add("Exit")
            Return dsRes
        End If
        Dim dtMenus As DataTable = dsRes.Tables.Add()
        dtMenus.Columns.Add("PMId")
        dtMenus.Rows.Add(StrMnuId)
        dtItems.TableName = "items"
        dsRes.Tables.Add(dtItems.Copy())
        Return dsRes
    End Function

End Class
