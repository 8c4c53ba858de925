' Runs component setup at page Init; any failure is published, turned into a session error message
' and redirected to the error page.
Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web

Imports TTDateWeb
Imports System.Data.SqlClient

Partial Public Class UL_INS_InstanceEnt_View
    Inherits System.Web.UI.Page

#Region "Page Init"
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        Try
            InitializeComponent()

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            ' Inside a Catch block VB fills Err from the caught exception, so Err.Number and
            ' Err.Description describe ex.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' Redirect ends the response here, so the message is stored beforehand.
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub
#End Region

End Class
