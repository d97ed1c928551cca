' When the form loads, it fills the report component from the shared grid and print-data arrays
' using the Excel template in the application folder. It then shows the resulting sheet in the
' viewer.
Option Strict Off

Public Class frmIchiranPrint

    Private Sub frmIchiranPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ret As Integer = 0
        Dim aryColTitle(20) As String '各列タイトル（Excel項目名）
        Dim strTemplate_PathName As String
        strTemplate_PathName = Get_AppPath2() + "\診療行為別集計.xlsx"
        Me.Icon = frmMain.Icon
        Try
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.ViewerControl1.Clear()
            'EXCEL出力
            ret = DGV2EXCEL_with_Title(CellReport1, objDataGridView, strTemplate_PathName, "診療行為別集計",
                                       5, 38, strExcelPrintData, intExcelPrintdataCount, "J2",
                                       aryColTitle, 0, "診療行為別集計")

            ViewerControl1.Document = CellReport1.GetDocument("診療行為別集計")

        Catch ex As Exception
            ' Any failure while building or showing the sheet is reported in a warning box, and
            ' the form still opens with the cursor reset below.
            MessageBox.Show(ex.Message, "エラー発生:印刷プレビュー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub
End Class
