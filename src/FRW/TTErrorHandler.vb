Imports System.IO

Namespace Global.WELNONOFRW.FRW.TTErrorHandler

    ''' <summary>
    ''' Writes the exceptions that the screens' handlers catch to App_Data/TTError.log.
    ''' </summary>
    Public Class ExceptionManager
        Private Shared ReadOnly objLock As New Object

        Public Shared Sub Publish(ByVal ex As Exception)
            Dim StrPath As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data", "TTError.log")
            SyncLock objLock
                File.AppendAllText(StrPath, Format(DateTime.Now, "yyyy-MM-dd HH:mm:ss") & "  " & ex.ToString() & Environment.NewLine)
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Builds the message that the error page shows.
    ''' </summary>
    Public Class TTException
        Public Shared Function GetErrMsg(ByVal IntErrNo As Integer, ByVal StrErrDesc As String, ByVal StrLang As String, ByVal ex As Exception) As String
            Dim StrDesc As String = StrErrDesc
            If Trim(StrDesc) = "" And Not ex Is Nothing Then StrDesc = ex.Message
            Return "Error " & IntErrNo & ": " & StrDesc
        End Function
    End Class

    ''' <summary>
    ''' The error handler object that each screen holds.
    ''' </summary>
    Public Class ErrorHandler
    End Class

End Namespace
