''' <summary>
''' Checks that the CSV import helpers read a Shift_JIS file into a grid, return a row count or -1
''' on failure, and release the file each time. AssertNotLocked runs after every import, so a reader
''' left open would make its exclusive open throw. A last test checks that log cleanup returns -1
''' when there is no log folder.
''' </summary>
Public Class SharedModuleTests

    ' Opening the file for writing with no sharing fails while a reader still holds it.
    Private Shared Sub AssertNotLocked(ByVal strFile As String)
        Using New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

    <Fact>
    Public Sub CsvImportsReleaseTheFileAndReportFailures()
        Dim strFile As String = Path.GetTempFileName()
        Dim objSjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        RunSta(Sub()
                   Dim objGrid As New DataGridView With {.AllowUserToAddRows = False}
                   objGrid.Columns.Add("column1", "column1")
                   objGrid.Columns.Add("column2", "column2")
                   File.WriteAllText(strFile, "コード,名称" & vbCrLf & "01,東" & vbCrLf & "02,西" & vbCrLf, objSjis)
                   Assert.Equal(2, CSV2DGV2(strFile, objGrid))
                   AssertNotLocked(strFile)
                   ' CSV2DGV returns 3 for the same file where the others return 2, so it counts
                   ' the heading line too.
                   Assert.Equal(3, CSV2DGV(strFile, objGrid))
                   AssertNotLocked(strFile)
                   Assert.Equal(2, CSV2DGV3(strFile, objGrid, True))
                   AssertNotLocked(strFile)
                   Assert.Equal(2, CSV2DGV4(strFile, objGrid, True))
                   AssertNotLocked(strFile)

                   ' A row wider than the grid fails the import, which says so and shows the grid.
                   File.WriteAllText(strFile, "コード,名称" & vbCrLf & "01,東,余分" & vbCrLf, objSjis)
                   Assert.Equal(-1, CSV2DGV2(strFile, objGrid))
                   Assert.True(objGrid.Visible)
                   AssertNotLocked(strFile)
                   Assert.Equal(-1, CSV2DGV(strFile, objGrid))
                   AssertNotLocked(strFile)
               End Sub)
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub LogCleanupWithoutALogFolderSaysError()
        Dim strLog As String = Path.Combine(Get_AppPath2(), "log")
        If Directory.Exists(strLog) Then Directory.Delete(strLog, True)
        ' The log folder is removed first, so Log_Delete is expected to return -1.
        Assert.Equal(-1, Log_Delete(3))
    End Sub
End Class
