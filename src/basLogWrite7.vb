Option Strict Off
Option Explicit On

Module basLogWrite7

    '--------------------------------------------------------
    '月別日別Ｌｏｇ
    '--------------------------------------------------------
    Public Function Write_LogData(ByVal strWData As String, ByVal strWData2 As String) As Integer
        Dim strWPath As String
        Dim strWDay As String
        ' Writes into the log folder under Get_AppPath2, to a file named by the two-digit day of
        ' month, e.g. 05.csv on the 5th; an empty strWData writes nothing, and 0 is always
        ' returned.
        strWPath = Get_AppPath2() & "\log"
        strWDay = DateTime.Today.Day.ToString("00")
        If strWData.Length > 0 Then
            Put_LogData_MonthInDay(strWPath, strWDay & ".csv", strWData, strWData2)
        End If
        Return 0
    End Function
End Module
