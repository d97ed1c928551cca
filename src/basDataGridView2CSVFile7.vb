Option Explicit On

''' <summary>
''' Loads CSV files into a DataGridView and writes a grid back to CSV. CSV2DGV3 and CSV2DGV4 also
''' record column titles in the public fields below.
''' </summary>
Module basDataGridView2CSVFile7
    ''' <summary>
    ''' Column titles stored 1-based by CSV2DGV3 and CSV2DGV4, with index 0 left empty. With indices
    ''' 0 to 200 it holds at most 200 titles. A first record with more than 200 fields makes those
    ''' loaders throw and return -1.
    ''' </summary>
    Public strHeaderTitle(200) As String
    ''' <summary>
    ''' Number of columns built by the last CSV2DGV3 or CSV2DGV4 call, reset to 0 when either
    ''' starts.
    ''' </summary>
    Public intHeaderCount As Integer = 0
    Public intCellCount As Integer
    '
    '    //////////////////////////////////////////////////////////////////////////////////////////////
    '   　インポートするCSVファイルのカラムとDGVのカラムのサイズが 1:1 の場合
    '   　１行目から全行をDGVへ展開する
    '   　DGVのカラムの幅と位置は、インポートファイルと一致している前提
    '   　 17-05-07
    ' //   CSV2DGV　☆
    '    /////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Function CSV2DGV(ByVal strWFile As String, ByVal objDGV As DataGridView) As Integer
        'Declarations ----------------
        Dim intRet As Integer = 0                                                       '戻り値
        ' CSV2DGV reads every record, including the first, into the grid's existing columns,
        ' putting field i in cell i. The grid therefore needs at least as many columns as the
        ' widest record, or the cell index throws and -1 is returned. Otherwise it returns the
        ' number of records loaded.
        Dim WorkRecordCount As Integer = 0
        Dim WorkColumnCount As Integer = 0
        Dim cnt As Integer = 0
        Dim intCol As Integer = 0

        '
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            With objDGV
                .Visible = False
                ' Old rows are removed so the counter below can address new rows from index 0.
                .Rows.Clear()
                .Visible = True
            End With
            '
            Using Firstreader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strWFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Firstreader.TextFieldType = FileIO.FieldType.Delimited
            Firstreader.SetDelimiters(",")
            '
            '   CSVを１行づつ読み込んでいく 
            '   
            WorkRecordCount = -1                                                'DGVのカレント行ID
            cnt = 0                                                             '読み込み数カウント
            With objDGV
                ' Hiding the grid during the fill avoids a repaint per row, while DoEvents inside
                ' the loop keeps the window responsive during long reads.
                .Visible = False
                ' The row counter starts at -1 so the first Rows.Add is written at index 0. Rows
                ' are addressed by this counter rather than by the index Add returns.
                While Not Firstreader.EndOfData
                    Dim currentRow As String() = Firstreader.ReadFields()
                    WorkColumnCount = currentRow.Length - 1
                    WorkRecordCount += 1
                    .Rows.Add()
                    For intCol = 0 To WorkColumnCount
                        .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                    Next
                    cnt += 1
                    Application.DoEvents()
                End While
                .Visible = True
                intRet = cnt
            End With
            End Using
            '
        Catch ex As Exception
            ' The grid is shown again on failure; rows already added stay in it.
            objDGV.Visible = True
            intRet = -1
        Finally
            CSV2DGV = intRet
        End Try
    End Function
    '
    '    //////////////////////////////////////////////////////////////////////////////////////////////
    '   　インポートするCSVファイルのカラムとDGVのカラムのサイズが 1:1 の場合
    '   　1,基本情報マスタ
    '   　obj:患者登録、資格情報登録、請求情報登録
    '   　１行目が見出し行があり。２行目からのタイトル行をDGVへ展開する
    '   　２行目より行展開　
    '   　DGVのカラムの幅と位置は、インポートファイルと一致している前提
    '   　 17-05-09
    ' //   CSV2DGV　☆
    '    /////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Function CSV2DGV2(ByVal strWFile As String, ByVal objDGV As DataGridView) As Integer
        'Declarations ----------------
        Dim intRet As Integer = 0                                                       '戻り値
        ' CSV2DGV2 drops the first record as a header. It loads only records with at least two
        ' fields whose first and second fields are non-blank after trimming: "A,B,C" loads, but
        ' "A, ,C" and "A" do not. It does not clear the grid, and rows are addressed from index 0,
        ' so the grid is expected to start empty. Returns the number loaded, or -1.
        Dim WorkRecordCount As Integer = 0
        Dim WorkColumnCount As Integer = 0
        Dim cnt As Integer = 0
        Dim intCol As Integer = 0
        Dim intHead As Integer = 0

        '
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            Using Firstreader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strWFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Firstreader.TextFieldType = FileIO.FieldType.Delimited
            Firstreader.SetDelimiters(",")
            '
            '   CSVを１行づつ読み込んでいく 
            '   
            WorkRecordCount = -1                                                'DGVのカレント行ID
            cnt = 0                                                             '読み込み数カウント
            With objDGV
                .Visible = False
                While Not Firstreader.EndOfData
                    Dim currentRow As String() = Firstreader.ReadFields()
                    If intHead <> 0 Then            'ヘッダ読込済み
                        WorkColumnCount = currentRow.Length - 1
                        If currentRow.Length > 1 AndAlso currentRow(0).Trim.Length > 0 AndAlso currentRow(1).Trim.Length > 0 Then
                            WorkRecordCount += 1
                            .Rows.Add()
                            For intCol = 0 To WorkColumnCount
                                .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                            Next
                            cnt += 1
                        End If
                    Else
                        ' The first record only flips this flag and is otherwise discarded.
                        intHead = 1
                    End If
                    Application.DoEvents()
                End While
                .Visible = True
                intRet = cnt
            End With
            End Using
            '
        Catch ex As Exception
            objDGV.Visible = True
            intRet = -1
        Finally
            CSV2DGV2 = intRet
        End Try
    End Function
    '
    '    //////////////////////////////////////////////////////////////////////////////////////////////
    '   　インポートするCSVファイルのカラムとDGVのカラムのサイズが 1:1 の場合
    '   　2,項目選択マスタ　
    '   　obj:患者登録、資格情報登録、請求情報登録
    '   　１行目が見出し行があり。２行目からのタイトル行をDGVへ展開する
    '   　２行目より行展開　
    '   　DGVのカラムの幅と位置は、インポートファイルと一致している前提
    '   　 17-05-09
    ' //   CSV2DGV3　☆
    '    /////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Function CSV2DGV3(ByVal strWFile As String, ByVal objDGV As DataGridView, ByVal blnHeader As Boolean) As Integer
        'Declarations ----------------
        Dim intRet As Integer = 0                                                       '戻り値
        ' CSV2DGV3 rebuilds the grid's columns from the first record. It then loads later records
        ' that pass the same two-field check as CSV2DGV2. Returns the number of data rows added,
        ' or -1.
        Dim WorkRecordCount As Integer = 0
        Dim WorkColumnCount As Integer = 0
        Dim cnt As Integer = 0
        Dim intCol As Integer = 0
        Dim AverageWidth As Integer = 0
        Dim intHead As Integer = 0

        '
        Try
            '
            'ヘッダータイトル格納用にNullセット
            '
            For intCol = 0 To 200
                ' Titles and count are reset first, so after a failure they reflect only the
                ' columns built before the error.
                strHeaderTitle(intCol) = ""
            Next
            intHeaderCount = 0
            '
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            'objDGVの初期化
            '
            objDGV.Rows.Clear()
            ' Columns are removed too, since they are recreated to match the file.
            objDGV.Columns.Clear()              'カラムヘッダーのクリア
            '
            Using Firstreader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strWFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Firstreader.TextFieldType = FileIO.FieldType.Delimited
            Firstreader.SetDelimiters(",")
            '
            '   CSVを１行づつ読み込んでいく 
            '   
            WorkRecordCount = -1                                                'DGVのカレント行ID
            cnt = 0                                                             '読み込み数カウント
            With objDGV
                .Visible = False
                While Not Firstreader.EndOfData
                    Dim currentRow As String() = Firstreader.ReadFields()
                    ' Field count of the current record; for the first record it fixes the number
                    ' of columns.
                    WorkColumnCount = currentRow.Length - 1
                    If intHead <> 0 Then            'ヘッダ読込済み
                        If currentRow.Length > 1 AndAlso currentRow(0).Trim.Length > 0 AndAlso currentRow(1).Trim.Length > 0 Then
                            WorkRecordCount += 1
                            .Rows.Add()
                            For intCol = 0 To WorkColumnCount
                                .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                            Next
                            cnt += 1
                        End If
                    Else
                        ' Each column gets an equal share of the grid width, rounded down. An
                        ' 800-pixel grid with 6 fields gives 133 per column.
                        AverageWidth = CType(Math.Floor((objDGV.Width) / (WorkColumnCount + 1)), Integer)
                        For intCol = 0 To WorkColumnCount
                            '' カラムの追加
                            objDGV.Columns.Add("column" + (intCol + 1).ToString, "column" + (intCol + 1).ToString)  '第一引数:列名,第二引数:ヘッダー名
                            ' カラムヘッダーの設定
                            If Not blnHeader Then           'ヘッダ無し
                                ' Without a header, the columns are titled 1, 2, 3 and so on.
                                objDGV.Columns(intCol).HeaderText = (intCol + 1).ToString
                                strHeaderTitle(intCol + 1) = (intCol + 1).ToString
                            Else                            'ヘッダ有り
                                ' With a header, the first record's fields become the titles and
                                ' that record is not loaded as data.
                                objDGV.Columns(intCol).HeaderText = currentRow(intCol)
                                strHeaderTitle(intCol + 1) = currentRow(intCol)
                            End If
                            ' カラムの幅を設定する
                            objDGV.Columns(intCol).Width = AverageWidth
                            ' データを配置する位置を設定する
                            objDGV.Columns(intCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Next
                        '
                        If Not blnHeader Then           'ヘッダ無し
                            ' Without a header, the first record is data, so it is also added as
                            ' row 0 and counted.
                            WorkRecordCount += 1
                            .Rows.Add()
                            For intCol = 0 To WorkColumnCount
                                .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                            Next
                            cnt += 1
                        End If
                        ' Later records longer than the first have no matching cell, so the error
                        ' path returns -1. Shorter ones leave trailing cells empty.
                        intHeaderCount = WorkColumnCount + 1
                        intHead = 1
                    End If
                    Application.DoEvents()
                End While
                .Visible = True
                intRet = cnt
            End With
            End Using
            '
        Catch ex As Exception
            intRet = -1
            objDGV.Visible = True
        Finally
            CSV2DGV3 = intRet
        End Try
    End Function
    '
    '    //////////////////////////////////////////////////////////////////////////////////////////////
    '   　インポートするCSVファイルのカラムとDGVのカラムのサイズが 1:1 の場合
    '   　2,項目選択マスタ　
    '   　obj:患者登録、資格情報登録、請求情報登録
    '   　１行目が見出し行があり。２行目からのタイトル行をDGVへ展開する
    '   　２行目より行展開　
    '   　DGVのカラムの幅と位置は、インポートファイルと一致している前提
    '   　 17-05-09
    ' //   CSV2DGV4　☆
    '    /////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Function CSV2DGV4(ByVal strWFile As String, ByVal objDGV As DataGridView, ByVal blnHeader As Boolean) As Integer
        'Declarations ----------------
        Dim intRet As Integer = 0                                                       '戻り値
        ' CSV2DGV4 behaves like CSV2DGV3 except for the data filter below.
        Dim WorkRecordCount As Integer = 0
        Dim WorkColumnCount As Integer = 0
        Dim cnt As Integer = 0
        Dim intCol As Integer = 0
        Dim AverageWidth As Integer = 0
        Dim intHead As Integer = 0

        '
        Try
            '
            'ヘッダータイトル格納用にNullセット
            '
            For intCol = 0 To 200
                strHeaderTitle(intCol) = ""
            Next
            intHeaderCount = 0
            '
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            'objDGVの初期化
            '
            objDGV.Rows.Clear()
            objDGV.Columns.Clear()              'カラムヘッダーのクリア
            '
            Using Firstreader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strWFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Firstreader.TextFieldType = FileIO.FieldType.Delimited
            Firstreader.SetDelimiters(",")
            '
            '   CSVを１行づつ読み込んでいく 
            '   
            WorkRecordCount = -1                                                'DGVのカレント行ID
            cnt = 0                                                             '読み込み数カウント
            With objDGV
                .Visible = False
                While Not Firstreader.EndOfData
                    Dim currentRow As String() = Firstreader.ReadFields()
                    WorkColumnCount = currentRow.Length - 1
                    If intHead <> 0 Then            'ヘッダ読込済み
                        ' Only the first field must be non-blank, so single-field records load
                        ' too. "A" loads, while " ,B" does not.
                        If currentRow(0).Trim.Length > 0 Then
                            WorkRecordCount += 1
                            .Rows.Add()
                            For intCol = 0 To WorkColumnCount
                                .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                            Next
                            cnt += 1
                        End If
                    Else
                        ' Same equal-width split as in CSV2DGV3; Floor has already made the value
                        ' whole before CInt.
                        AverageWidth = CInt(Math.Floor((objDGV.Width) / (WorkColumnCount + 1)))
                        For intCol = 0 To WorkColumnCount
                            '' カラムの追加
                            objDGV.Columns.Add("column" + (intCol + 1).ToString, "column" + (intCol + 1).ToString)  '第一引数:列名,第二引数:ヘッダー名
                            ' カラムヘッダーの設定
                            If Not blnHeader Then           'ヘッダ無し
                                objDGV.Columns(intCol).HeaderText = (intCol + 1).ToString
                                strHeaderTitle(intCol + 1) = (intCol + 1).ToString
                            Else                            'ヘッダ有り
                                objDGV.Columns(intCol).HeaderText = currentRow(intCol)
                                strHeaderTitle(intCol + 1) = currentRow(intCol)
                            End If
                            ' カラムの幅を設定する
                            objDGV.Columns(intCol).Width = AverageWidth
                            ' データを配置する位置を設定する
                            objDGV.Columns(intCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Next
                        '
                        If Not blnHeader Then           'ヘッダ無し
                            WorkRecordCount += 1
                            .Rows.Add()
                            For intCol = 0 To WorkColumnCount
                                .Rows(WorkRecordCount).Cells(intCol).Value = currentRow(intCol)
                            Next
                            cnt += 1
                        End If
                        intHeaderCount = WorkColumnCount + 1
                        intHead = 1
                    End If
                    Application.DoEvents()
                End While
                .Visible = True
                intRet = cnt
            End With
            End Using
            '
        Catch ex As Exception
            intRet = -1
            objDGV.Visible = True
        Finally
            CSV2DGV4 = intRet
        End Try
    End Function
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////
    '   
    '   DataGridViewから、CSVファイルを作成する
    ' //
    ' //
    '/////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Function DGV2CSV(ByVal objDGV As DataGridView, ByVal strWFile As String) As Integer
        'Declarations -------------
        Dim intRet As Integer = 0                                           '戻り値

        ' DGV2CSV selects every cell and lets the grid's own copy formatting produce CSV text,
        ' with the column titles as its first line. It then writes that text to strWFile. Returns
        ' 0, or -1 after showing the error.
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            Dim dgv As DataGridView = objDGV
            dgv.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            ' Row headers are hidden so they do not add a leading column to the output. They are
            ' set visible again afterwards, whatever their earlier state.
            dgv.RowHeadersVisible = False
            dgv.SelectAll()                             '全行選択 
            ' GetClipboardContent builds a DataObject from the selected cells without placing it
            ' on the system clipboard.
            Dim data As DataObject = dgv.GetClipboardContent()
            Dim result As String = data.GetText(TextDataFormat.CommaSeparatedValue)
            ' False replaces any existing file; the text is written in the system's default
            ' encoding.
            Using sw As New System.IO.StreamWriter(strWFile, False, System.Text.Encoding.Default)
                sw.Write(result)
            End Using
            intRet = 0
        Catch ex As Exception
            Windows.Forms.Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:CSV出力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            intRet = -1
        End Try
        ' Runs after both success and failure, and the cells stay selected.
        objDGV.RowHeadersVisible = True
        Windows.Forms.Cursor.Current = Cursors.Default
        DGV2CSV = intRet
    End Function
    '
    '    //////////////////////////////////////////////////////////////////////////////////////////////
    '    _Name       Grid Column Title
    '    _Parameter
    '    objWDGV:    対象DataGridView
    '    intWRowCount:   表示対象行数
    '    strWData:       表示データー
    '    blnHead:        ヘッダ行有り無し
    '    _Prog.      
    '    _Date       2017-02-09
    '    /////////////////////////////////////////////////////////////////////////////////////////////
    '
    Private Function Set_Grid_Header(ByVal objWDGV As DataGridView, ByVal intWRowCount As Integer, ByVal strWData() As String, ByVal blnHead As Boolean) As Integer
        'Declarations ----------------
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Set_Grid_Header appends intWRowCount columns, since that parameter counts columns. Each
        ' column gets an equal rounded-down share of the grid width. Titles come from strWData
        ' when blnHead is True, otherwise 1 to n. New columns are addressed from index 0, so the
        ' grid should have no columns beforehand.
        Dim intCount As Integer
        Dim AverageWidth As Integer
        With objWDGV
            ' A count of 0 makes the division infinite, or NaN for a zero width, and CInt then
            ' throws.
            AverageWidth = CInt(Math.Floor((objWDGV.Width) / (intWRowCount)))
            For intCount = 1 To intWRowCount                                    '一行目の内容に従ってColumnを作成する
                '' カラムの追加
                .Columns.Add("column" + intCount.ToString, "column" + intCount.ToString)  '第一引数:列名,第二引数:ヘッダー名
                ' カラムヘッダーの設定
                If blnHead = False Then         'ヘッダー無し
                    .Columns.Item(intCount - 1).HeaderText = intCount.ToString
                Else                            'ヘッダー有り
                    ' strWData needs at least intWRowCount entries when blnHead is True.
                    .Columns.Item(intCount - 1).HeaderText = strWData(intCount - 1)
                End If
                ' カラムの幅を設定する
                .Columns.Item(intCount - 1).Width = AverageWidth
                ' データを配置する位置を設定する
                .Columns.Item(intCount - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            Next
        End With
        ' Clears the wait cursor set on entry.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function
End Module
