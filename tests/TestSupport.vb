Imports System.IO
Imports Microsoft.Data.Sqlite

' The program keeps its state in module globals, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSupport
    ''' <summary>
    ''' Starts the program's data as a first start does: a new folder, a new encrypted database.
    ''' </summary>
    Public Function StartWithNewDatabase() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "adsaa-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        OpenApplicationData(strFolder)
        Return strFolder
    End Function

    Public Function QueryScalar(ByVal strSQL As String) As Object
        Return New SqliteCommand(strSQL, sqlDBConnection).ExecuteScalar()
    End Function
End Module
