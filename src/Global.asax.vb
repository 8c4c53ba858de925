Imports System.Configuration

Public Class Global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' The date format every screen formats its dates and audit stamps with (web.config DateFormat).
    ''' </summary>
    Public Shared ReadOnly DateFormat As String = ConfigurationManager.AppSettings("DateFormat")

End Class
