Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Math
Imports System.Double
Imports System.DateTime
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.HttpUtility
Imports System.Xml.Serialization

Imports TTtext

Partial Public Class UL_INS_InstanceEnt_Add
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
