'↓↓↓20150223
Imports AdvanceSoftware

Module basExcelPrint_VBReport7
    '─────────────────────────────────────
    'クラス名:　basExcelPrint_VBReport7
    '機能　　:　VBReport8の汎用関数を提供する
    '─────────────────────────────────────

    Public strExcelPrintData(50) As String      'エクセル印刷用引渡データ備考欄9個まで
    Public intExcelPrintdataCount As Integer = 0 'エクセル印刷用引渡データカウント
    Public objDataGridView As DataGridView      '印刷プレビュークラスへ引き渡しオブジェクト
    Public strViewCaption As String = ""         '印刷プレビュー引き渡し見出し
    Public strPrinterName2 As String = ""        'プリンター名称
    Public intPrintGridRow As Integer = -1      '指定印刷列 ( -1 ALL )

    Public strExcelBookName As String = ""       'ブック名
    Public strExcelSheetName As String = ""      'シート名
    Public strExcelDocumentName As String = ""   'ドキユメント名
    Public strExcelPrintPageAdd As String = ""   'エクセル印刷時のページ加算数
    ''' <summary>
    ''' Copies the whole grid as CSV text, then writes it into the template sheet cell by cell from
    ''' row 0, repeating the header row at the top of every page, and hands the finished document to
    ''' the preview control. Returns 0 on success, or -1 after the error message is shown.
    ''' </summary>
    Public Function DGV2EXCEL(ByVal objVB8Rep As VBReport8.CellReport, ByVal objDGV As DataGridView _
                          , ByVal strWFile As String, ByVal strWSName As String _
                          , ByVal intWLineCount As Integer, ByVal ojbPreview As VBReport8.ViewerControl _
                          , ByVal strWDoc As String) As Integer
        ' Stays 0 only when every step completes; the Catch sets -1.
        Dim intWLastRT As Integer = 0
        Dim intWRowCount As Integer = 0
        Dim intWColCount As Integer = 0
        Dim intWLineP As Integer = 0

        Dim strLine As String = ""

        Dim strWOneLine As String()

        Dim strWCSVHead() As String
        Dim strWCSV() As String
        Dim strWT As String = Environment.NewLine

        Dim strWCol As Integer



        Try

            ' The wait cursor is reset both in the Catch and after the Try, so it is restored on
            ' either path.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            '**************************************************
            '全体を配列にセット
            intWRowCount = objDGV.Rows.Count
            ' Every column loop below runs to this count, so each parsed CSV line must have at
            ' least this many fields or the indexing throws and the Catch reports it.
            intWColCount = objDGV.ColumnCount

            'クリップボードへコピー
            objDGV.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            ' Hiding the row headers keeps them out of the copied text, so field N of each line
            ' matches grid column N; they are shown again right after the copy.
            objDGV.RowHeadersVisible = False
            ' GetClipboardContent covers only selected cells, so everything is selected first; the
            ' selection is left that way afterwards.
            objDGV.SelectAll()
            ' The DataObject is built in memory; the system clipboard itself is not written.
            Dim objDO As DataObject = objDGV.GetClipboardContent
            Dim strWPaste As String = objDO.GetText(TextDataFormat.CommaSeparatedValue)
            objDGV.RowHeadersVisible = True
            ' Lines are split on Environment.NewLine; element 0 is the header row because of
            ' EnableAlwaysIncludeHeaderText.
            strWOneLine = strWPaste.Split(New String() {strWT}, StringSplitOptions.None)
            ' The header is parsed once here so it can be rewritten at the top of each new page.
            strWCSVHead = Split_CSVLine(strWOneLine(0))

            '***************************************************


            ojbPreview.Clear()
            Dim objRP As VBReport8.CellReport = objVB8Rep

            objRP.FileName = strWFile
            ' The same document name is later passed to GetDocument to fetch the result for the
            ' viewer.
            objRP.Report.Start(strWDoc)
            objRP.Report.File()
            ' Each page is started from the template sheet named strWSName.
            objRP.Page.Start(strWSName, "1")


            ' The header line also passes through this loop; as the first line it gets intWLineP =
            ' 1 and lands in row 0.
            For Each strLine In strWOneLine
                strWCSV = Split_CSVLine(strLine)

                ' intWLineP counts lines on the current page with the header included, so
                ' intWLineCount is the page height in rows, header row counted.
                intWLineP = intWLineP + 1

                '改ページ：見出しを書き、この行は２行目へ
                If intWLineP > intWLineCount Then
                    ' Example with intWLineCount = 3: the header and two data lines fill rows 0 to
                    ' 2; the fourth line makes intWLineP 4, so the page is closed, a new one
                    ' opened with the header in row 0, and that line goes to row 1.
                    objRP.Page.End()
                    objRP.Page.Start(strWSName, "1")
                    For strWCol = 1 To intWColCount
                        objRP.Pos(strWCol - 1, 0).Value = strWCSVHead(strWCol - 1)
                    Next
                    ' Set to 2, not 1, so the Else branch writes this line under the header
                    ' instead of the header branch overwriting row 0.
                    intWLineP = 2
                End If
                ' Only the very first line reaches 1; after a page break the counter restarts at
                ' 2.
                If intWLineP = 1 Then
                    For strWCol = 1 To intWColCount
                        objRP.Pos(strWCol - 1, 0).Value = strWCSVHead(strWCol - 1)
                    Next
                Else
                    For strWCol = 1 To intWColCount
                        ' Field c of the line goes to sheet column c-1, row intWLineP-1 of the
                        ' current page.
                        objRP.Pos(strWCol - 1, intWLineP - 1).Value = strWCSV(strWCol - 1)
                    Next
                End If

            Next

            ' Page and report are closed in the reverse order they were opened, before the
            ' document is fetched.
            objRP.Page.End()
            objRP.Report.End()

            ojbPreview.Document = objRP.GetDocument(strWDoc)

            ' Clears only the local variable; the caller's CellReport object is not affected.
            objRP = Nothing

            intWLastRT = 0

        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' Errors are shown to the user rather than rethrown, so callers only see -1.
            MessageBox.Show(ex.Message, "エラー発生::EXCEL 出力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intWLastRT = -1
        End Try

        Cursor.Current = Cursors.Default

        Return intWLastRT

    End Function


    ''' <summary>
    ''' Like DGV2EXCEL, but fills a template region from row intWLineStart, skips the CSV header
    ''' line, writes fixed cells and a page number on each page, numbers rows within each page,
    ''' formats columns 11 to 13 with thousands separators and sums them into a total row at the
    ''' end. No viewer is set here; the result stays in the CellReport.
    ''' </summary>
    Public Function DGV2EXCEL_with_Header(ByVal objVB8Rep As VBReport8.CellReport _
                      , ByVal objDGV As DataGridView _
                      , ByVal strWFile As String, ByVal strWSName As String _
                      , ByVal intWLineStart As Integer _
                      , ByVal intWLineCount As Integer _
                      , ByVal strWWPrintData() As String _
                      , ByVal intWWPrintCount As Integer _
                      , ByVal strWWpageCell As String _
                      , ByVal strWWGTPrintData() As String _
                      , ByVal intWWGTPrintCount As Integer _
                      , ByVal strWDoc As String) As Integer

        Dim intWLastRT As Integer = 0
        Dim intWRowCount As Integer = 0
        Dim intWColCount As Integer = 0
        Dim intWLineP As Integer = 0
        Dim intWpageP As Integer = 0

        Dim strLine As String = ""

        Dim strWOneLine As String()

        Dim strWCSV() As String
        Dim strWToken() As String = {","}
        Dim strWT As String = Environment.NewLine

        Dim strWCol As Integer

        Dim strWCSVP() As String
        Dim intWsp As Integer

        ' A one-shot flag that makes the loop skip the first, header, line.
        Dim intRP As Integer = 1
        Dim intGokei1 As Integer = 0
        Dim intGokei2 As Integer = 0
        Dim intGokei3 As Integer = 0

        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intWRowCount = objDGV.Rows.Count
            ' One fewer than ColumnCount, so the grid's last column is not written.
            intWColCount = objDGV.ColumnCount - 1

            'クリッブボードへコピー
            objDGV.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False
            objDGV.SelectAll()
            Dim objDO As DataObject = objDGV.GetClipboardContent
            Dim strWPaste As String = objDO.GetText(TextDataFormat.CommaSeparatedValue)
            objDGV.RowHeadersVisible = True
            strWOneLine = strWPaste.Split(New String() {strWT}, StringSplitOptions.None)
            strWCSV = strWOneLine(0).Split(strWToken, StringSplitOptions.None)

            Dim objRP As VBReport8.CellReport = objVB8Rep

            objRP.FileName = strWFile

            objRP.Report.Start(strWDoc)
            objRP.Report.File()

            objRP.Page.Start(strWSName, "1")

            ' Page numbers start at 1 and go up by one at each page break.
            intWpageP = intWpageP + 1
            ' 1 marks a fresh page whose fixed cells still need writing.
            intWsp = 1

            For Each strLine In strWOneLine
                If intRP = 1 Then
                    intRP = 0
                    ' Jumps to the Con label at the end of the loop body, acting as Continue For.
                    GoTo Con
                End If

                strWCSV = Split_CSVLine(strLine)

                ' Here intWLineP counts data lines on the page only, from 1.
                intWLineP = intWLineP + 1

                If intWLineP > intWLineCount Then
                    objRP.Page.End()
                    objRP.Page.Start(strWSName, "1")
                    intWLineP = 1
                    intWpageP = intWpageP + 1
                    intWsp = 1
                End If

                If intWsp = 1 Then
                    ' strWWPrintData is read from index 1 to intWWPrintCount, index 0 unused; each
                    ' entry is a cell address and a value separated by a comma, so a value that
                    ' itself contains a comma is cut at that comma.
                    For intWWsp As Integer = 1 To intWWPrintCount
                        strWCSVP = strWWPrintData(intWWsp).Split(","c)
                        objRP.Cell(strWCSVP(0)).Value = strWCSVP(1)
                    Next
                    intWsp = 0
                    ' The page cell gets the current page number, e.g. 2 on the second page.
                    objRP.Cell(strWWpageCell).Value = intWpageP

                End If

                ' strWCol is 1-based; field c of the data goes to sheet column c-1.
                For strWCol = 1 To intWColCount
                    Select Case strWCol
                        Case 11, 12, 13
                            ' Columns 11, 12 and 13 are written with "#,0" formatting, e.g.
                            ' 1234567 becomes 1,234,567, and also added to their running totals.
                            objRP.Pos(strWCol - 1, intWLineP - 1 + intWLineStart).Value = Decimal.Parse(strWCSV(strWCol - 1)).ToString("#,0")
                            If strWCol = 11 Then
                                intGokei1 = intGokei1 + Integer.Parse(strWCSV(strWCol - 1))
                            ElseIf strWCol = 12 Then
                                intGokei2 = intGokei2 + Integer.Parse(strWCSV(strWCol - 1))
                            ElseIf strWCol = 13 Then
                                intGokei3 = intGokei3 + Integer.Parse(strWCSV(strWCol - 1))
                            End If
                        Case 1
                            ' Column 1 is replaced by the row's number within its page, restarting
                            ' at 1 after each page break.
                            objRP.Pos(strWCol - 1, intWLineP - 1 + intWLineStart).Value = intWLineP.ToString
                        Case Else
                            objRP.Pos(strWCol - 1, intWLineP - 1 + intWLineStart).Value = strWCSV(strWCol - 1)
                    End Select

                Next
Con:
            Next

            ' The optional extra row from strWWGTPrintData, read from index 1, goes on the row
            ' right after the last data line, one value per sheet column from column 0.
            If intWWGTPrintCount > 0 Then
                intWLineP = intWLineP + 1
                For intWWsp As Integer = 1 To intWWGTPrintCount
                    objRP.Pos(intWWsp - 1, intWLineP - 1 + intWLineStart).Value = strWWGTPrintData(intWWsp)
                Next

            End If
            ' The total row follows on the last page, with the label in sheet column 9 and the
            ' three sums in sheet columns 10 to 12, aligned with the data columns 11 to 13 they
            ' add up.
            intWLineP = intWLineP + 1
            objRP.Pos(9, intWLineP - 1 + intWLineStart).Value = "合計"
            objRP.Pos(10, intWLineP - 1 + intWLineStart).Value = intGokei1.ToString("#,0")
            objRP.Pos(11, intWLineP - 1 + intWLineStart).Value = intGokei2.ToString("#,0")
            objRP.Pos(12, intWLineP - 1 + intWLineStart).Value = intGokei3.ToString("#,0")


            objRP.Page.End()

            objRP.Report.End()

            objRP = Nothing


            intWLastRT = 0

        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:出力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intWLastRT = -1
        End Try

        Cursor.Current = Cursors.Default

        Return intWLastRT

    End Function
    ''' <summary>
    ''' Same page layout as DGV2EXCEL_with_Header (header line skipped, fixed cells and page number
    ''' written on each new page, rows placed from intWLineStart) but every field is copied as-is,
    ''' with no row numbering, formatting or totals.
    ''' </summary>
    Public Function DGV2EXCEL_with_Title(ByVal objVB8Rep As VBReport8.CellReport _
                        , ByVal objDGV As DataGridView _
                        , ByVal strWFile As String, ByVal strWSName As String _
                        , ByVal intWLineStart As Integer _
                        , ByVal intWLineCount As Integer _
                        , ByVal strWWPrintData() As String _
                        , ByVal intWWPrintCount As Integer _
                        , ByVal strWWpageCell As String _
                        , ByVal strWWGTPrintData() As String _
                        , ByVal intWWGTPrintCount As Integer _
                        , ByVal strWDoc As String) As Integer

        Dim intWLastRT As Integer = 0
        Dim intWRowCount As Integer = 0
        Dim intWColCount As Integer = 0
        Dim intWLineP As Integer = 0
        Dim intWpageP As Integer = 0

        Dim strLine As String = ""

        Dim strWOneLine As String()

        Dim strWCSV() As String
        Dim strWToken() As String = {","}
        Dim strWT As String = Environment.NewLine

        Dim strWCol As Integer

        Dim strWCSVP() As String
        Dim intWsp As Integer

        Dim intRP As Integer = 1

        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intWRowCount = objDGV.Rows.Count
            ' Unlike DGV2EXCEL_with_Header, all ColumnCount columns are written.
            intWColCount = objDGV.ColumnCount

            objDGV.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False
            objDGV.SelectAll()
            Dim objDO As DataObject = objDGV.GetClipboardContent

            Dim strWPaste As String = objDO.GetText(TextDataFormat.CommaSeparatedValue)
            objDGV.RowHeadersVisible = True
            strWOneLine = strWPaste.Split(New String() {strWT}, StringSplitOptions.None)
            strWCSV = strWOneLine(0).Split(strWToken, StringSplitOptions.None)

            Dim objRP As VBReport8.CellReport = objVB8Rep

            objRP.FileName = strWFile

            objRP.Report.Start(strWDoc)
            objRP.Report.File()

            objRP.Page.Start(strWSName, "1")

            intWpageP = intWpageP + 1
            intWsp = 1

            For Each strLine In strWOneLine
                If intRP = 1 Then
                    intRP = 0
                    GoTo Con
                End If

                strWCSV = Split_CSVLine(strLine)
                intWLineP = intWLineP + 1

                If intWLineP > intWLineCount Then
                    objRP.Page.End()
                    objRP.Page.Start(strWSName, "1")
                    intWLineP = 1
                    intWpageP = intWpageP + 1
                    intWsp = 1
                End If

                If intWsp = 1 Then
                    For intWWsp As Integer = 1 To intWWPrintCount
                        strWCSVP = strWWPrintData(intWWsp).Split(","c)
                        objRP.Cell(strWCSVP(0)).Value = strWCSVP(1)
                    Next
                    intWsp = 0
                    objRP.Cell(strWWpageCell).Value = intWpageP

                End If

                For strWCol = 1 To intWColCount

                    objRP.Pos(strWCol - 1, intWLineP - 1 + intWLineStart).Value = strWCSV(strWCol - 1)

                Next
Con:
            Next
            ' No total row is added; the last page closes right after the final data line.
            objRP.Page.End()
            objRP.Report.End()

            objRP = Nothing


            intWLastRT = 0

        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:出力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intWLastRT = -1
        End Try

        Cursor.Current = Cursors.Default

        Return intWLastRT

    End Function

    '//CSVの１行を項目に分ける（""で囲まれた項目の , と "" はそのまま値に戻す）
    Private Function Split_CSVLine(ByVal strWLine As String) As String()
        ' TextFieldParser handles quoted fields, so the line a,"b,c","d""e" gives three fields a,
        ' b,c and d"e, where a plain split on commas would give four.
        Using objParser As New FileIO.TextFieldParser(New IO.StringReader(strWLine))
            objParser.SetDelimiters(",")
            objParser.HasFieldsEnclosedInQuotes = True
            ' Spaces around fields are kept, so values match the grid text exactly.
            objParser.TrimWhiteSpace = False
            ' An empty line makes ReadFields return Nothing; the If operator turns that into one
            ' empty field so callers always get an array.
            Return If(objParser.ReadFields(), New String() {""})
        End Using
    End Function

End Module
'↑↑↑20150223
