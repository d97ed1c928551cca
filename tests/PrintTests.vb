Imports ClosedXML.Excel

Public Class PrintTests

    <Fact>
    Public Sub PrintButtonFillsTheTemplatePageByPage()
        ' The fixed temp path is deleted first, so the workbook opened later can only be the one
        ' this click wrote.
        Dim strBook As String = Path.Combine(Path.GetTempPath(), "診療行為別集計.xlsx")
        If File.Exists(strBook) Then File.Delete(strBook)
        Dim strCsv As String() = Nothing
        Dim strViewer As String = ""
        RunSta(Sub()
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   ' Forty totals, as a run would show them: one more page after 38 rows.
                   Dim objTable As New DataTable
                   For Each strName As String In {"診療区分", "診療コード", "診療行為名", "単位", "数量合計", "回数合計"}
                       objTable.Columns.Add(strName)
                   Next
                   For i As Integer = 1 To 40
                       objTable.Rows.Add("21", "6200" & i.ToString("000"), "薬" & i, "錠", (i * 2).ToString, i.ToString)
                   Next
                   objMain.dgvShinryo.DataSource = objTable
                   objMain.txtMonth.Text = "2026-11"
                   ' These period globals are expected to appear as 1日～30日 in B3 of each sheet.
                   intKikanStart = 1 : intKikanEnd = 30
                   ' The watcher is registered before the click, so the preview is read and closed
                   ' while cmdPrint waits; its first viewer child is expected to show the last
                   ' item.
                   WhenShown(Of frmIchiranPrint)(Sub(f)
                                                     strViewer = f.ViewerControl1.Controls(0).Text
                                                     f.Close()
                                                 End Sub)
                   objMain.cmdPrint.PerformClick()
                   ' The rows as the grid's own clipboard CSV gives them on this runtime.
                   objMain.dgvShinryo.SelectAll()
                   ' Splitting on NewLine leaves the header line at index 0, so strCsv(intLine) is
                   ' data line intLine. None of the values holds a comma, so splitting on commas
                   ' is exact.
                   strCsv = objMain.dgvShinryo.GetClipboardContent().GetText(TextDataFormat.CommaSeparatedValue).Split({Environment.NewLine}, StringSplitOptions.None)
                   objMain.Close()
               End Sub)

        Using objBook As New XLWorkbook(strBook)
            Assert.Equal(2, objBook.Worksheets.Count)
            For intPage As Integer = 1 To 2
                Dim objSheet As IXLWorksheet = objBook.Worksheet(intPage)
                Assert.Equal("診療行為別集計", objSheet.Cell("A1").GetString())
                Assert.Equal("診療区分", objSheet.Cell("A5").GetString())
                ' J2 carries the page number, 1 or 2.
                Assert.Equal(intPage.ToString, objSheet.Cell("J2").GetString())
                Assert.Equal({"2026-11", "1日～30日", "全区分"}, {objSheet.Cell("B2").GetString(), objSheet.Cell("B3").GetString(), objSheet.Cell("E2").GetString()})
            Next
            For intLine As Integer = 1 To 40
                Dim objSheet As IXLWorksheet = objBook.Worksheet(If(intLine <= 38, 1, 2))
                Dim intRow As Integer = 5 + If(intLine <= 38, intLine, intLine - 38)
                Dim strFields As String() = strCsv(intLine).Split(","c)
                For intCol As Integer = 0 To 5
                    Assert.Equal(strFields(intCol), objSheet.Cell(intRow, intCol + 1).GetString())
                Next
            Next
            ' Page 2 holds only rows 6 and 7, so row 8 must be empty, which shows that no page 1
            ' rows were carried over.
            Assert.Equal("", objBook.Worksheet(2).Cell(8, 2).GetString())
        End Using
        Assert.Contains("薬40", strViewer)
    End Sub

    <Fact>
    Public Sub PageBreakKeepsTheRowThatStartsTheNextPage()
        Dim strBook As String = Path.Combine(Path.GetTempPath(), "改ページ.xlsx")
        RunSta(Sub()
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   Dim objTable As New DataTable
                   objTable.Columns.Add("診療コード")
                   objTable.Columns.Add("診療行為名")
                   For i As Integer = 1 To 5
                       objTable.Rows.Add("C" & i, "薬" & i)
                   Next
                   objMain.dgvShinryo.DataSource = objTable
                   ' A page holds the header and three rows.
                   Assert.Equal(0, DGV2EXCEL(New AdvanceSoftware.VBReport8.CellReport, objMain.dgvShinryo, Get_AppPath2() & "\診療行為別集計.xlsx",
                                             "診療行為別集計", 4, New AdvanceSoftware.VBReport8.ViewerControl, "改ページ"))
                   objMain.Close()
               End Sub)
        Using objBook As New XLWorkbook(strBook)
            Assert.Equal(2, objBook.Worksheets.Count)
            ' Sheet 2 must repeat the header, and every code C1 to C5 must appear on some sheet,
            ' so the row that starts a new page is not lost at the break.
            Assert.Contains("診療コード", objBook.Worksheet(2).Row(1).CellsUsed().Select(Function(c) c.GetString()))
            Dim strCells As List(Of String) = objBook.Worksheets.SelectMany(Function(s) s.CellsUsed()).Select(Function(c) c.GetString()).ToList()
            For i As Integer = 1 To 5
                Assert.Contains("C" & i, strCells)
            Next
        End Using
    End Sub
End Class
