Imports System.IO
Imports System.Xml

Namespace Global.WELNONOFRW.FRW.TTXMLMessage

    ''' <summary>
    ''' The message between a page and its business object:
    ''' &lt;XMLMSG&gt;&lt;ENTITY&gt;name elements&lt;/ENTITY&gt;&lt;DETAIL&gt;dataset&lt;/DETAIL&gt;&lt;ERRMSG/&gt;&lt;/XMLMSG&gt;
    ''' </summary>
    Public Class clsXMLMessage

        ''' <summary>
        ''' Each collection holds the keys NAME and INNERTEXT and becomes an element of ENTITY, so
        ''' NAME must be a valid XML element name. Entries that are Nothing are skipped.
        ''' </summary>
        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Dim XDoc As New XmlDocument
            Dim ElmRoot As XmlElement = XDoc.CreateElement("XMLMSG")
            XDoc.AppendChild(ElmRoot)
            Dim ElmEnt As XmlElement = XDoc.CreateElement("ENTITY")
            ElmRoot.AppendChild(ElmEnt)
            If ColnEntVar IsNot Nothing Then
                For Each objCol As Collection In ColnEntVar
                    If objCol IsNot Nothing Then
                        ElmEnt.AppendChild(XDoc.CreateElement(CStr(objCol("NAME")))).InnerText = CStr(objCol("INNERTEXT"))
                    End If
                Next
            End If
            Dim ElmDet As XmlElement = XDoc.CreateElement("DETAIL")
            ElmRoot.AppendChild(ElmDet)
            If dsFlds IsNot Nothing Then
                Dim XDet As New XmlDocument
                ' GetXml wraps the tables in an element named after the dataset. Only its inner
                ' XML is copied, so DETAIL takes the place of that root.
                XDet.LoadXml(dsFlds.GetXml())
                ElmDet.InnerXml = XDet.DocumentElement.InnerXml
            End If
            Dim XErr As New XmlDocument
            ' StrErrMsg must be a single well-formed element; blank text gives an empty ERRMSG.
            XErr.LoadXml(If(Trim(StrErrMsg) = "", "<ERRMSG/>", StrErrMsg))
            ' ImportNode is needed because the element belongs to another document.
            ElmRoot.AppendChild(XDoc.ImportNode(XErr.DocumentElement, True))
            Return XDoc.OuterXml
        End Function

        ''' <summary>
        ''' ENTITY is merged into ColnEntVar rather than replacing it. A child whose name matches an
        ''' entry updates that entry's INNERTEXT; any other child is appended as a new entry.
        ''' </summary>
        Public Function FuncGetXMLString(ByVal StrXml As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, ByRef StrRtnErrMsg As String, ByVal StrDetXmlSchema As String) As String
            Dim XDoc As New XmlDocument
            ' With no resolver, LoadXml fetches no external DTDs or entities.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXml)
            Dim NodeEnt As XmlNode = XDoc.SelectSingleNode("XMLMSG/ENTITY")
            If NodeEnt IsNot Nothing Then
                For Each ElmVal As XmlNode In NodeEnt.ChildNodes
                    Dim blnFound As Boolean = False
                    If ColnEntVar IsNot Nothing Then
                        For Each objCol As Collection In ColnEntVar
                            If objCol IsNot Nothing AndAlso CStr(objCol("NAME")) = ElmVal.Name Then
                                ' A Collection item cannot be reassigned by key, so it is removed
                                ' and added again. Every entry with that name is updated, not only
                                ' the first.
                                objCol.Remove("INNERTEXT")
                                objCol.Add(ElmVal.InnerText, "INNERTEXT")
                                blnFound = True
                            End If
                        Next
                    End If
                    If Not blnFound Then
                        Dim objNew As New Collection
                        objNew.Add(ElmVal.InnerText, "INNERTEXT")
                        objNew.Add(ElmVal.Name, "NAME")
                        If ColnEntVar Is Nothing Then
                            ReDim ColnEntVar(0)
                        Else
                            ' The upper bound becomes the old length, which grows the array by
                            ' one. Starting from Nothing, two unknown elements give an array of
                            ' two.
                            ReDim Preserve ColnEntVar(ColnEntVar.Length)
                        End If
                        ColnEntVar(ColnEntVar.Length - 1) = objNew
                    End If
                Next
            End If
            ' The dataset is replaced on each call, so fields from an earlier message do not
            ' survive.
            dsFlds = New DataSet
            If Trim(StrDetXmlSchema) <> "" Then dsFlds.ReadXmlSchema(New StringReader(StrDetXmlSchema))
            Dim NodeDet As XmlNode = XDoc.SelectSingleNode("XMLMSG/DETAIL")
            If NodeDet IsNot Nothing AndAlso NodeDet.HasChildNodes Then
                ' DETAIL itself becomes the dataset's root and its children become the tables.
                ' When a schema is given, IgnoreSchema loads the data into the schema's tables and
                ' skips any inline schema.
                dsFlds.ReadXml(New StringReader(NodeDet.OuterXml), If(Trim(StrDetXmlSchema) <> "", XmlReadMode.IgnoreSchema, XmlReadMode.Auto))
            End If
            Dim NodeErr As XmlNode = XDoc.SelectSingleNode("XMLMSG/ERRMSG")
            ' Both the ByRef argument and the return value carry the ERRMSG element, or an empty
            ' one when the message has none.
            StrRtnErrMsg = If(NodeErr Is Nothing, "<ERRMSG></ERRMSG>", NodeErr.OuterXml)
            Return StrRtnErrMsg
        End Function

        ''' <summary>
        '' An ERRMSG element with the text and its type (PROCESS, VALIDATIONS or BREXCEPTIONS).
        ''' </summary>
        Public Function FnErrMsg(ByVal StrText As String, ByVal StrType As String) As String
            Dim XDoc As New XmlDocument
            XDoc.AppendChild(XDoc.CreateElement("ERRMSG"))
            ' StrType becomes an empty element after MSGVALUE, for example
            ' <ERRMSG><MSGVALUE>text</MSGVALUE><PROCESS/></ERRMSG>, so it must be a valid element
            ' name.
            XDoc.DocumentElement.AppendChild(XDoc.CreateElement("MSGVALUE")).InnerText = StrText
            XDoc.DocumentElement.AppendChild(XDoc.CreateElement(StrType))
            Return XDoc.OuterXml
        End Function

    End Class

End Namespace
