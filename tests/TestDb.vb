Imports System.IO
Imports WELNONO.DAL_WELNONO

''' <summary>
''' Points the data access at a fresh database made from the project's own schema-and-seed script.
''' </summary>
Public Module TestDb
    ''' <summary>The repository's root: the folder of start.sh above the test assembly.</summary>
    Public Function FnRepoRoot() As String
        Dim StrRoot As String = Path.GetDirectoryName(GetType(TestDb).Assembly.Location)
        Do Until File.Exists(Path.Combine(StrRoot, "start.sh"))
            StrRoot = Path.GetDirectoryName(StrRoot)
        Loop
        Return StrRoot
    End Function

    Public Sub FnUseFreshDb()
        clsWELNONO.ScriptPath = Path.Combine(FnRepoRoot(), "src", "App_Data", "WELNONO.sql")
        clsWELNONO.DbPath = Path.Combine(Path.GetTempPath(), "welnono-unit-" & Guid.NewGuid().ToString("N") & ".db")
    End Sub
End Module
