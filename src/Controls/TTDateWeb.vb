Imports System.Collections.Specialized

Namespace Global.TTDateWeb.TTControl

    ''' <summary>
    ''' A date field: its inner input has the client id &lt;ID&gt;_TEXT and posts its value back.
    ''' </summary>
    Public Class TTDateWeb
        Inherits WebControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' Kept in ViewState; "" until set or posted.
        ''' </summary>
        Public Property Text As String
            Get
                Return If(CStr(ViewState("Text")), "")
            End Get
            Set(ByVal value As String)
                ViewState("Text") = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' Registered so LoadPostData runs on every postback, even when the input is absent
            ' from the form data, as a disabled input is.
            Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            ' The id carries the _TEXT suffix while the name stays UniqueID, the key LoadPostData
            ' looks up.
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_TEXT")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text)
            ' The configured date format is upper-cased as a hint; for example dd/MM/yyyy shows as
            ' DD/MM/YYYY.
            writer.AddAttribute("placeholder", UCase(Global.WELNONO.Global_asax.DateFormat))
            If Not Enabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim StrPosted As String = postCollection(UniqueID)
            ' A missing field or a disabled control leaves Text as ViewState restored it. False is
            ' returned in every case, so no change event follows.
            If StrPosted Is Nothing Or Not Enabled Then Return False
            Text = StrPosted
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class

End Namespace
