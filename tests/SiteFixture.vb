Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports WELNONO.DAL_WELNONO

''' <summary>
''' Starts the built site (start.sh, without its build) on a free loopback port with a database of
''' its own, for the job tests, and stops it after them.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly BaseUrl As String
    Public ReadOnly DbPath As String
    Private ReadOnly objProc As Process

    Public Sub New()
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        Dim IntPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
        BaseUrl = "http://127.0.0.1:" & IntPort
        DbPath = Path.Combine(Path.GetTempPath(), "welnono-test-" & IntPort & ".db")
        File.Delete(DbPath)
        Dim objInfo As New ProcessStartInfo("bash", "start.sh") With {.WorkingDirectory = FnRepoRoot(), .UseShellExecute = False}
        objInfo.EnvironmentVariables("WELNONO_PORT") = CStr(IntPort)
        objInfo.EnvironmentVariables("WELNONO_NOBUILD") = "1"
        objInfo.EnvironmentVariables("WELNONO_DB") = DbPath
        objProc = Process.Start(objInfo)
        Dim dtEnd As DateTime = DateTime.Now.AddMinutes(3)
        Do
            Try
                Using objClient As New WebClient
                    objClient.DownloadString(BaseUrl & "/Includes/TTErrPage.aspx")
                End Using
                Exit Do
            Catch ex As WebException When DateTime.Now < dtEnd
                Threading.Thread.Sleep(500)
            End Try
        Loop
    End Sub

    ''' <summary>Changes the site's data as its administrator would, with the values as parameters.</summary>
    Public Sub FnExecute(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object)
        FnUseFreshDb()
        clsWELNONO.DbPath = DbPath
        Call New clsWELNONO().FnExecuteNonQuery(StrSql, ArrParams)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & objProc.Id).WaitForExit()
        objProc.WaitForExit(20000)
        File.Delete(DbPath)
    End Sub

End Class
