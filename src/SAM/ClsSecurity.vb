Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace SAM

    ''' <summary>
    ''' Menu rights: a user's job role may open the menus it has rights for.
    ''' </summary>
    Public Class ClsSecurity
        Private ObjWELNONO As New clsWELNONO

        ''' <summary>
        ''' {"-1", ""} when the job role has the menu, else {"0", ERRMSG with the refusal}.
        ''' </summary>
        Public Function FuncisMnuValid(ByVal StrUnqId As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDateTime As String,
                                       ByVal StrBrId As String, ByVal StrJobRole As String, ByVal StrErrMsg As String) As String()
            Dim objRights As Object = ObjWELNONO.FnExecuteScalar("SELECT AccessRights FROM SAM_tJobRoleRights WHERE JobRole=@p0 AND MId=@p1", StrJobRole, StrMnuId)
            If objRights IsNot Nothing Then Return New String() {"-1", ""}
            Dim StrLang As String = CStr(ObjWELNONO.FnExecuteScalar("SELECT LangId FROM SAM_tUsrMst WHERE UsrId=@p0", StrUsrId))
            Dim StrText As String = New StrManip().FNReadResource("SAM001", StrLang, "MSG")
            Return New String() {"0", New clsXMLMessage().FnErrMsg(StrText, "VALIDATIONS")}
        End Function
    End Class

End Namespace
