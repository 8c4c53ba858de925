Imports System.Configuration
Imports System.IO
Imports Mono.Data.Sqlite

Namespace DAL_WELNONO

    ''' <summary>
    ''' The database access the other classes share: one SQLite file (web.config DatabasePath, or the
    ''' WELNONO_DB environment variable), made on first use from App_Data/WELNONO.sql.
    ''' SQL takes its values as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Public Class clsWELNONO
        ''' <summary>
        ''' Resolved once, on the first connection, unless assigned beforehand.
        ''' </summary>
        Public Shared DbPath As String
        Public Shared ScriptPath As String
        Private Shared ReadOnly objLock As New Object

        Public Shared Function FnGetConnection() As SqliteConnection
            SyncLock objLock
                ' When DbPath is assigned before the first call, this block is skipped, so
                ' ScriptPath must then be assigned as well for a new database to be built.
                If DbPath Is Nothing Then
                    Dim StrApp As String = HttpRuntime.AppDomainAppPath
                    ' The environment variable takes precedence over the web.config setting.
                    DbPath = Environment.GetEnvironmentVariable("WELNONO_DB")
                    If String.IsNullOrEmpty(DbPath) Then
                        ' A "~/" prefix is dropped so that the setting joins the application
                        ' folder; "~/App_Data/x.db" becomes App_Data/x.db under it.
                        DbPath = Path.Combine(StrApp, Replace(ConfigurationManager.AppSettings("DatabasePath"), "~/", ""))
                    End If
                    If ScriptPath Is Nothing Then ScriptPath = Path.Combine(StrApp, "App_Data", "WELNONO.sql")
                End If
                ' The file is checked before Open, which creates a missing file, so the script
                ' runs only for a file this call creates. The lock keeps two first requests from
                ' both running it.
                Dim blnNew As Boolean = Not File.Exists(DbPath)
                Dim objCon As New SqliteConnection("Data Source=" & DbPath & ";Version=3;")
                objCon.Open()
                If blnNew Then
                    Using objCmd As New SqliteCommand(File.ReadAllText(ScriptPath), objCon)
                        objCmd.ExecuteNonQuery()
                    End Using
                End If
                ' The caller owns the open connection and must dispose it, as the methods below do
                ' with Using.
                Return objCon
            End SyncLock
        End Function

        Private Shared Function FnCommand(ByVal objCon As SqliteConnection, ByVal StrSql As String, ByVal ArrParams() As Object) As SqliteCommand
            Dim objCmd As New SqliteCommand(StrSql, objCon)
            For IntLoop As Integer = 0 To ArrParams.Length - 1
                objCmd.Parameters.AddWithValue("@p" & IntLoop, If(ArrParams(IntLoop) Is Nothing, DBNull.Value, ArrParams(IntLoop)))
            Next
            Return objCmd
        End Function

        Public Function FnExecuteNonQuery(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As Integer
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, ArrParams)
                Return objCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function FnExecuteScalar(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As Object
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, ArrParams)
                Dim objVal As Object = objCmd.ExecuteScalar()
                ' No row and a NULL value both come back as Nothing, so callers test only for
                ' Nothing.
                Return If(objVal Is Nothing OrElse IsDBNull(objVal), Nothing, objVal)
            End Using
        End Function

        Public Function FnGetDataSet(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As DataSet
            Dim dsRes As New DataSet
            ' The adapter fills through the connection that is already open; the first result set
            ' becomes Tables(0).
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, ArrParams), objAdp As New SqliteDataAdapter(objCmd)
                objAdp.Fill(dsRes)
            End Using
            Return dsRes
        End Function

        Public Function FnGetDataTable(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As DataTable
            ' An array passed to a ParamArray is used as it is, so the parameters keep their
            ' positions.
            Return FnGetDataSet(StrSql, ArrParams).Tables(0)
        End Function

    End Class

End Namespace
