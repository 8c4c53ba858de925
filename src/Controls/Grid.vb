Imports System.Collections.Specialized
Imports System.Xml

''' <summary>
''' A grid of rows kept as XML (&lt;ROWS&gt;&lt;ROW&gt;&lt;column&gt;value&lt;/column&gt;...&lt;/ROW&gt;&lt;/ROWS&gt;) across
''' postbacks. Fields names the page's entry controls whose values make a row; the column is the
''' control id less its type prefix (TXTNominID gives NominID). The page's btnAddToGRD&lt;name&gt; button
''' adds a row in the browser (WGrid.AddRow); a deleted row's key (its first column) goes into GetDelRows.
''' </summary>
Public Class Grid
    Inherits WebControl
    Implements IPostBackDataHandler

    ''' <summary>
    ''' Written to the div's data-fields attribute; "" until set.
    ''' </summary>
    Public Property Fields As String
        Get
            Return If(CStr(ViewState("Fields")), "")
        End Get
        Set(ByVal value As String)
            ViewState("Fields") = value
        End Set
    End Property

    ''' <summary>
    ''' Rendered into the hidden _XML input, and replaced from it when a postback carries that
    ''' field.
    ''' </summary>
    Public Property GetGridXml As String
        Get
            Return If(CStr(ViewState("GridXml")), "")
        End Get
        Set(ByVal value As String)
            ViewState("GridXml") = value
            ' Setting the XML recounts GetRecCnt, so the count follows each assignment, including
            ' ClearGrid and posted data; for example "<ROWS><ROW/><ROW/></ROWS>" gives 2.
            GetRecCnt = FnCountRows(value)
        End Set
    End Property

    Public Property GetTotXml As String
        Get
            Return If(CStr(ViewState("TotXml")), "")
        End Get
        Set(ByVal value As String)
            ViewState("TotXml") = value
        End Set
    End Property

    ''' <summary>
    ''' The keys of rows deleted in the browser, carried to and from the hidden _DEL input.
    ''' </summary>
    Public Property GetDelRows As String
        Get
            Return If(CStr(ViewState("DelRows")), "")
        End Get
        Set(ByVal value As String)
            ViewState("DelRows") = value
        End Set
    End Property

    ''' <summary>
    ''' 0 until GetGridXml is first assigned.
    ''' </summary>
    Public Property GetRecCnt As Integer
        Get
            Return If(ViewState("RecCnt"), 0)
        End Get
        Set(ByVal value As Integer)
            ViewState("RecCnt") = value
        End Set
    End Property

    ''' <summary>
    ''' Clearing the XML through its setter also sets GetRecCnt back to 0.
    ''' </summary>
    Public Sub ClearGrid()
        GetGridXml = ""
        GetTotXml = ""
        GetDelRows = ""
    End Sub

    ''' <summary>
    ''' Counts the ROW children of the root element, whatever the root is called. Blank text gives 0
    ''' without parsing; any other text goes through LoadXml, so it has to be well-formed XML.
    ''' </summary>
    Private Shared Function FnCountRows(ByVal StrXml As String) As Integer
        If Trim(StrXml) = "" Then Return 0
        Dim XDoc As New XmlDocument
        XDoc.LoadXml(StrXml)
        Return XDoc.SelectNodes("/*/ROW").Count
    End Function

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' Registering makes the page call LoadPostData on each postback. Without it the page would
        ' not, because no posted field is named exactly UniqueID, only UniqueID$XML and
        ' UniqueID$DEL.
        Page.RegisterRequiresPostBack(Me)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute("data-fields", Fields)
        writer.AddAttribute("data-enabled", If(Enabled, "true", "false"))
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        ' Two hidden inputs carry the row XML and the deleted keys. Their names are UniqueID plus
        ' $XML or $DEL, which are the keys LoadPostData reads back.
        For Each StrPart As String In {"XML", "DEL"}
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_" & StrPart)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID & "$" & StrPart)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, If(StrPart = "XML", GetGridXml, GetDelRows))
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        Next
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_TBL")
        writer.AddAttribute(HtmlTextWriterAttribute.Border, "1")
        writer.RenderBeginTag(HtmlTextWriterTag.Table)
        writer.RenderEndTag()
        writer.RenderEndTag()
        ' The script tag comes after the div, so the elements with these ids already exist when
        ' the browser runs it; the table itself is written empty.
        writer.Write("<script type=""text/javascript"">WGrid.Render('" & ClientID & "');</script>")
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        ' No _XML field means the grid's inputs were not in the posted form, so the ViewState
        ' values stay as they were.
        If postCollection(UniqueID & "$XML") Is Nothing Then Return False
        GetGridXml = postCollection(UniqueID & "$XML")
        GetDelRows = postCollection(UniqueID & "$DEL")
        ' Returning False means the page never calls RaisePostDataChangedEvent, so no change event
        ' is raised.
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class
