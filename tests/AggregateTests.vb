''' <summary>
''' Drives the program against fixed data: the aggregation test clicks 集計 for 2026-11 inside an
''' OrcaStandIn scope and checks the grid totals and the work-table row count, while the other tests
''' call the category check, the period check and Put_Shinryo_Data directly. State passes through
''' shared fields and the default frmMain. Ward slots are stored with Put_Sys before a run because
''' the form's Load reads settings again through Get_Sys. Put_Shinryo_Data takes the period from
''' intKikanStart and intKikanEnd and the inclusion switch from chkHokatu. Tests that write the work
''' table call UseNewSqliteTable first, and form work runs inside RunSta.
''' </summary>
Public Class AggregateTests

    ''' <summary>
    ''' Throws if the query fails, because the helper then returns Nothing.
    ''' </summary>
    Private Shared Function WorkTableRows() As Integer
        Return CInt(Get_DataTable_OleDB("SELECT COUNT(*) FROM 診療行為").Rows(0)(0))
    End Function

    ' Runs 集計 in the main window for 2026-11 with the given settings and hands the window to check.
    Private Shared Sub Aggregate(ByVal strStart As String, ByVal strEnd As String, ByVal blnHokatu As Boolean,
                                 ByVal strKubun As String, ByVal check As Action(Of frmMain))
        ' The default form is closed after each run, so the next run gets a new one whose Load
        ' reads the settings again.
        RunSta(Sub()
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   objMain.txtMonth.Text = "2026-11"
                   objMain.txtKikanStart.Text = strStart
                   objMain.txtKikanEnd.Text = strEnd
                   objMain.chkHokatu.Checked = blnHokatu
                   objMain.cmbKubun1.Text = strKubun
                   objMain.cmdSyukei.PerformClick()
                   check(objMain)
                   objMain.Close()
               End Sub)
    End Sub

    Private Shared Function Totals(ByVal objMain As frmMain) As Dictionary(Of String, String)
        ' The code from grid column 1 maps to the summed quantity and count from columns 4 and 5,
        ' e.g. 9/3 is a quantity of 9 over 3 counts.
        Return objMain.dgvShinryo.Rows.Cast(Of DataGridViewRow)().ToDictionary(
            Function(r) CStr(r.Cells(1).Value), Function(r) CDbl(r.Cells(4).Value) & "/" & CInt(r.Cells(5).Value))
    End Function

    <Fact>
    Public Sub AggregateButtonTotalsTheMonthPerTreatment()
        UseNewSqliteTable()
        Using New OrcaStandIn()
            For i As Integer = 1 To 4
                strByotoCode(i) = "" : strByotoName(i) = ""
            Next
            Put_Sys()
            Aggregate("1", "30", False, "", Sub(f)
                                                Dim objTotals = Totals(f)
                                                Assert.Equal(17, objTotals.Count)
                                                Assert.Equal("46/46", objTotals("190077410"))
                                                Assert.Equal("42/42", objTotals("190117710"))
                                                Assert.Equal("9/3", objTotals("620098801"))
                                                Assert.Equal("3/2", objTotals("620007385"))
                                                Assert.Equal("14/1", objTotals("620001912"))
                                                Assert.Equal("2/2", objTotals("160008010"))
                                                Assert.Contains("141", f.lblCount.Text)
                                            End Sub)
            ' Each 集計 empties the work table first, so the table holds only the last run.
            Assert.Equal(141, WorkTableRows())

            ' A category, a shorter period and the inclusion switch each narrow the totals.
            Aggregate("1", "30", False, "20-投薬", Sub(f) Assert.Equal({"620098801", "620004845", "620001912"}, Totals(f).Keys))
            ' The inclusion switch drops flagged items: 160008010 vanishes and the rows fall from
            ' 141 to 137.
            Aggregate("1", "30", True, "", Sub(f) Assert.False(Totals(f).ContainsKey("160008010")))
            Assert.Equal(137, WorkTableRows())
            ' Days 2 to 3 keep 2 of the 3 counts of 620098801, a quantity of 6 out of 9.
            Aggregate("2", "3", False, "", Sub(f) Assert.Equal("6/2", Totals(f)("620098801")))

            ' Only the chosen ward's inpatients.
            strByotoCode(1) = "02" : strByotoName(1) = "西"
            ' Ward 02 in slot 1 is stored so the form's Load reads it, and it limits the run to 7
            ' codes and 51 rows.
            Put_Sys()
            Aggregate("1", "30", False, "", Sub(f) Assert.Equal(7, Totals(f).Count))
            Assert.Equal(51, WorkTableRows())


            ' An empty end day shows the message and runs nothing.
            Dim strCaption As String = ""
            RunSta(Sub()
                       Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                       objMain.Show()
                       objMain.txtKikanEnd.Text = ""
                       ' Catches the warning box when it is shown, keeps its caption and closes it
                       ' so that PerformClick can return.
                       WhenShown(Of Form)(Sub(m)
                                              strCaption = m.Text
                                              m.Close()
                                          End Sub)
                       objMain.cmdSyukei.PerformClick()
                       objMain.Close()
                   End Sub)
            Assert.Equal("期間の指定", strCaption)
            ' The count is still 51 because the period check exits before the table is emptied.
            Assert.Equal(51, WorkTableRows())
        End Using
    End Sub

    <Fact>
    Public Sub CategoriesMatchWholeCodesOfTheChosenSelectors()
        Set_KubunData()
        ' With every selector empty, any code passes. With 20-投薬 chosen, 23 passes but 31 and the
        ' one-digit 2 do not.
        Assert.True(Check_Kubun("99", "", "", "", "", "", "", ""))
        ' 20-投薬 sits at position 5 of the combo list, counting the blank item as 0.
        Assert.Equal(5, Get_Kubun("20-投薬"))
        Assert.True(Check_Kubun("23", "20-投薬", "", "", "", "", "", ""))
        Assert.True(Check_Kubun("64", "", "", "", "", "", "", "60-検査"))
        Assert.False(Check_Kubun("31", "20-投薬", "", "", "", "", "", ""))
        Assert.False(Check_Kubun("2", "20-投薬", "", "", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub PeriodCheckCodes()
        Assert.Equal(1, Check_KikanDay("", ""))
        Assert.Equal(2, Check_KikanDay("1", ""))
        Assert.Equal(2, Check_KikanDay("a", "3"))
        Assert.Equal(3, Check_KikanDay("5", "3"))
        Assert.Equal(-1, Check_KikanDay("1.5", "3"))
        Assert.Equal(0, Check_KikanDay("1", "31"))
    End Sub

    ' One item with per-day entries (days 2, 9, 20), one with a calendar (days 1, 10, 31), one included.
    Private Shared Sub SetOnePatient()
        Set_ORCA_Shinryo_Data("")
        strNyuin_Ptnum(1) = "00001" : strNyuin_PtByoto(1) = "01"
        intShinryoData_Count = 3
        strShinryoData_syuNum(1) = "21" : strShinryoData_Code(1) = "A" : strShinryoData_Zai(1) = "3"
        strShinryoData_Day(1, 1) = "2" : strShinryoData_Day(1, 2) = "9" : strShinryoData_Day(1, 3) = "20"
        strShinryoData_DayGT(1, 1) = "1.5" : strShinryoData_DayGT(1, 2) = "1" : strShinryoData_DayGT(1, 3) = "1"
        strShinryoData_syuNum(2) = "90" : strShinryoData_Code(2) = "B" : strShinryoData_Zai(2) = "0"
        ' A calendar string has one character per day. This one marks days 1, 10 and 31, while
        ' item 3 marks all 31 days and is flagged as included.
        strShinryoData_Calendar(2) = "1000000001" & New String("0"c, 20) & "1"
        strShinryoData_syuNum(3) = "60" : strShinryoData_Code(3) = "C" : strShinryoData_Zai(3) = "0"
        strShinryoData_Calendar(3) = New String("1"c, 31) : strShinryoData_Hokatu(3) = "1"
    End Sub

    <Fact>
    Public Sub PutShinryoDataKeepsTheDaysOfThePeriod()
        UseNewSqliteTable()
        RunSta(Sub()
                   SetOnePatient()
                   intKikanStart = 1 : intKikanEnd = 31
                   Put_Shinryo_Data("2026-12", 1, "", "", "", "", "", "", "")
                   ' 3 per-day rows for A, 3 calendar days for B and 31 for C.
                   Assert.Equal(3 + 3 + 31, WorkTableRows())
                   Dim objRow As DataRow = Get_DataTable_OleDB("SELECT 診療日, 数量, 病棟コード FROM 診療行為 WHERE 診療コード = 'A' ORDER BY 診療日").Rows(0)
                   ' The first A row is day 2, with its per-day quantity 1.5 and the patient's
                   ' ward 01.
                   Assert.Equal({"2026/12/02", "1.5", "01"}, {CStr(objRow(0)), CStr(objRow(1)), CStr(objRow(2))})
                   Assert.Equal("2026/12/31", CStr(Get_DataTable_OleDB("SELECT MAX(診療日) FROM 診療行為 WHERE 診療コード = 'B'").Rows(0)(0)))

                   Execute_Query_OleDB("DELETE FROM 診療行為", 0)
                   intKikanStart = 9 : intKikanEnd = 10
                   Put_Shinryo_Data("2026-12", 1, "", "", "", "", "", "", "")
                   ' A on day 9, B on day 10, and C on both days.
                   Assert.Equal(1 + 1 + 2, WorkTableRows())

                   Execute_Query_OleDB("DELETE FROM 診療行為", 0)
                   ' Put_Shinryo_Data reads the switch from the default form, so checking it drops
                   ' the included item C and its 31 rows.
                   Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain.chkHokatu.Checked = True
                   intKikanStart = 1 : intKikanEnd = 31
                   Put_Shinryo_Data("2026-12", 1, "", "", "", "", "", "", "")
                   Assert.Equal(3 + 3, WorkTableRows())
                   Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain.Close()
               End Sub)
    End Sub
End Class
