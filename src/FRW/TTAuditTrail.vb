Imports WELNONO.DAL_WELNONO

Namespace Global.WELNONOFRW.FRW.TTAuditTrail

    ''' <summary>
    ''' Writes one audit row per call: session id, kind, user, menu, date and action.
    ''' </summary>
    Public Class DAL_AuditTrial
        Private ObjWELNONO As New clsWELNONO

        Public Function FnCallFrmUIInsertAudit(ByVal StrSessionId As String, ByVal StrKind As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDate As String, ByVal StrAction As String) As Integer
            Return ObjWELNONO.FnExecuteNonQuery("INSERT INTO SAM_tAuditTrail (SessionId, AudType, UsrId, MId, AudDate, Action, AudTime) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                                                StrSessionId, StrKind, StrUsrId, StrMnuId, StrDate, StrAction, Format(Now, "HH:mm:ss"))
        End Function
    End Class

End Namespace
