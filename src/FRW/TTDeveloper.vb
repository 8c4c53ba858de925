Imports System.IO
Imports WELNONO.DAL_WELNONO

Namespace Global.WELNONOFRW.FRW.TTDeveloper

    ''' <summary>
    ''' Resource texts (captions and messages) and XML helpers.
    ''' </summary>
    Public Class StrManip
        Private ObjWELNONO As New clsWELNONO

        ''' <summary>
        ''' The text of a key for the language, else for the branch's default language, else "".
        ''' </summary>
        Public Function FNReadResource(ByVal StrKey As String, ByVal StrLang As String, ByVal StrType As String) As String
            Dim objVal As Object = ObjWELNONO.FnExecuteScalar("SELECT ResValue FROM SAM_tResource WHERE ResKey=@p0 AND ResType=@p1 AND LangId=@p2", StrKey, StrType, StrLang)
            If objVal Is Nothing Then
                Dim StrDefLang As String = Nothing
                If HttpContext.Current IsNot Nothing AndAlso HttpContext.Current.Session IsNot Nothing Then
                    StrDefLang = HttpContext.Current.Session("evBrDefLangId")
                End If
                If StrDefLang Is Nothing Then StrDefLang = ObjWELNONO.FnExecuteScalar("SELECT DefLangId FROM SAM_tBrMst ORDER BY BrId LIMIT 1")
                objVal = ObjWELNONO.FnExecuteScalar("SELECT ResValue FROM SAM_tResource WHERE ResKey=@p0 AND ResType=@p1 AND LangId=@p2", StrKey, StrType, StrDefLang)
            End If
            Return If(objVal Is Nothing, "", CStr(objVal))
        End Function

        Public Function FnXMLToDS(ByVal StrXml As String, Optional ByVal StrSchema As String = "") As DataSet
            Dim dsRes As New DataSet
            If Trim(StrSchema) <> "" Then dsRes.ReadXmlSchema(New StringReader(StrSchema))
            If Trim(StrXml) <> "" Then dsRes.ReadXml(New StringReader(StrXml))
            Return dsRes
        End Function
    End Class

    ''' <summary>
    ''' Keeps multi-line text on one line through the dataset and the XML message (which drop
    ''' line breaks), and brings it back.
    ''' </summary>
    Public Class Encoder
        Public Function Encode(ByVal StrText As String) As String
            Return Replace(Replace(Replace(StrText, "%", "%25"), vbCr, "%0D"), vbLf, "%0A")
        End Function

        Public Function Decode(ByVal StrText As String) As String
            Return Replace(Replace(Replace(StrText, "%0A", vbLf), "%0D", vbCr), "%25", "%")
        End Function
    End Class

End Namespace
