' Stand-in for the outside report library AdvanceSoftware.VBReport8, which can't be had here.
' CellReport fills a copy of an Excel template sheet per page and saves the workbook through
' ClosedXML; ViewerControl is a plain stand-in for its renderer that lists the pages' cell text.
Imports System.ComponentModel
Imports System.IO
Imports ClosedXML.Excel

Namespace AdvanceSoftware.VBReport8

    Public Enum ReportFrame
        [Default]
    End Enum

    ' A finished workbook, as GetDocument hands it to the viewer.
    Public Class Document
        Public ReadOnly Property FileName As String

        Public Sub New(ByVal strFileName As String)
            FileName = strFileName
        End Sub
    End Class

    Public Class CellReport
        Inherits Component

        Public Property FileName As String
        Public Property TemporaryPath As String
        Public ReadOnly Property Report As ReportControl
        Public ReadOnly Property Page As PageControl

        Friend objBook As XLWorkbook
        Friend objTemplate As IXLWorksheet
        Friend objSheet As IXLWorksheet
        Friend strDocName As String
        Private ReadOnly objDocuments As New Dictionary(Of String, Document)

        Public Sub New()
            Report = New ReportControl(Me)
            Page = New PageControl(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        ' A cell of the current page by 0-based column and row.
        Public Function Pos(ByVal intCol As Integer, ByVal intRow As Integer) As CellValue
            Return New CellValue(objSheet.Cell(intRow + 1, intCol + 1))
        End Function

        ' A cell of the current page by its address, such as "J2".
        Public Function Cell(ByVal strAddress As String) As CellValue
            Return New CellValue(objSheet.Cell(strAddress))
        End Function

        Public Function GetDocument(ByVal strName As String) As Document
            Return objDocuments(strName)
        End Function

        Friend Sub SaveDocument()
            Dim strFolder As String = If(String.IsNullOrEmpty(TemporaryPath), Path.GetTempPath(), TemporaryPath)
            Dim strFile As String = Path.Combine(strFolder, strDocName & ".xlsx")
            objTemplate.Delete()
            objBook.SaveAs(strFile)
            objBook.Dispose()
            objBook = Nothing
            objDocuments(strDocName) = New Document(strFile)
        End Sub
    End Class

    Public Class ReportControl
        Private ReadOnly objReport As CellReport

        Friend Sub New(ByVal objOwner As CellReport)
            objReport = objOwner
        End Sub

        Public Sub Start(ByVal strDocName As String)
            objReport.strDocName = strDocName
        End Sub

        ' Opens the template named by FileName for the document.
        Public Sub File()
            objReport.objBook = New XLWorkbook(objReport.FileName)
        End Sub

        Public Sub [End]()
            objReport.SaveDocument()
        End Sub
    End Class

    Public Class PageControl
        Private ReadOnly objReport As CellReport

        Friend Sub New(ByVal objOwner As CellReport)
            objReport = objOwner
        End Sub

        ' Begins a page as a copy of the template sheet.
        Public Sub Start(ByVal strSheetName As String, ByVal strPageRange As String)
            objReport.objTemplate = objReport.objBook.Worksheet(strSheetName)
            objReport.objSheet = objReport.objTemplate.CopyTo(strSheetName & "_" & objReport.objBook.Worksheets.Count.ToString())
        End Sub

        Public Sub [End]()
            objReport.objSheet = Nothing
        End Sub
    End Class

    Public Class CellValue
        Private ReadOnly objCell As IXLCell

        Friend Sub New(ByVal objWCell As IXLCell)
            objCell = objWCell
        End Sub

        Public WriteOnly Property Value As Object
            Set(value As Object)
                ' Text stays text, as it was handed in.
                If TypeOf value Is String Then
                    objCell.SetValue(CStr(value))
                Else
                    objCell.Value = value
                End If
            End Set
        End Property
    End Class

    Public Class ViewerControl
        Inherits UserControl

        Private ReadOnly txtPages As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
        Private objDocument As Document

        Public Property ShowReportFrame As ReportFrame

        Public Sub New()
            Controls.Add(txtPages)
        End Sub

        Public Sub Clear()
            objDocument = Nothing
            txtPages.Text = ""
        End Sub

        ' Shows each page's filled cells, a line per row, the cells split by tabs.
        Public Property Document As Document
            Get
                Return objDocument
            End Get
            Set(value As Document)
                objDocument = value
                Dim strText As New System.Text.StringBuilder()
                Using objBook As New XLWorkbook(value.FileName)
                    For Each objSheet As IXLWorksheet In objBook.Worksheets
                        strText.AppendLine("[" & objSheet.Name & "]")
                        For Each objRow As IXLRow In objSheet.RowsUsed()
                            strText.AppendLine(String.Join(vbTab, objRow.Cells(1, objRow.LastCellUsed().Address.ColumnNumber).Select(Function(c) c.GetFormattedString())))
                        Next
                    Next
                End Using
                txtPages.Text = strText.ToString()
            End Set
        End Property
    End Class
End Namespace
