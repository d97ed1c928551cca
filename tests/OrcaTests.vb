''' <summary>
''' Exercises the program's ORCA API calls and its ward dialog against a local OrcaStandIn server.
''' Each test starts that server in a Using block, so the process is stopped and the ORCA settings
''' point at its port for that test only. Window tests run inside RunSta and answer each modal
''' dialog through WhenShown callbacks, which are registered before the button that opens the dialog
''' is clicked. Results are checked in two ways: through the module-level arrays and counters that
''' the parsers fill, and through today's CSV log, which TodaysLog reads to see the URLs and status
''' codes requested. The settings and arrays are shared globals, so the tests rely on the serial run
''' set in UiHelper.
''' </summary>
Public Class OrcaTests

    Private Shared Function TodaysLog() As String
        ' Builds the path log\yyyy\MM\dd.csv under the application folder from today's date.
        Dim strFile As String = Path.Combine(Get_AppPath2(), "log", Date.Today.ToString("yyyy"), Date.Today.ToString("MM"), Date.Today.ToString("dd") & ".csv")
        ' Returns an empty string when nothing has been logged today, so Assert.Contains fails
        ' cleanly instead of throwing; the file is read with the system default encoding.
        Return If(File.Exists(strFile), File.ReadAllText(strFile, Text.Encoding.Default), "")
    End Function

    ' Opens 病棟指定 from one run of the main window once for each answer, and hands the ward
    ' dialog to it.
    Private Shared Sub OpenWardDialog(ByVal ParamArray answers As Action(Of frmOption)())
        RunSta(Sub()
                   ' The default frmMain instance is taken once, so all answers share one run of
                   ' the main window; this is what lets the second answer check that reopening
                   ' does not duplicate wards.
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   For Each answer As Action(Of frmOption) In answers
                       ' The answer must be registered before the click, because PerformClick does
                       ' not return until the answer closes the dialog.
                       WhenShown(Of frmOption)(answer)
                       objMain.cmdByoto.PerformClick()
                   Next
                   ' After Close, the next call gets a fresh default instance, which the tests
                   ' treat as a restart.
                   objMain.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub WardButtonListsWardsAndSavesTheChoice()
        Using New OrcaStandIn()
            ' Blanks all four ward slots and saves them, so the dialog starts with no ward chosen;
            ' slot 0 is never used.
            For i As Integer = 1 To 4
                strByotoCode(i) = "" : strByotoName(i) = ""
            Next
            Put_Sys()
            ' Opened a second time in the same run, the dialog still lists each ward once.
            OpenWardDialog(Sub(f)
                               ' Each item is the ward number, a hyphen and the ward's short name,
                               ' so number 03 with short name 療養 gives 03-療養.
                               Assert.Equal({"01-東", "02-西", "03-療養"}, f.cmbByoto1.Items.Cast(Of String)())
                               f.cmdCancel.PerformClick()
                           End Sub,
                           Sub(f)
                               Assert.Equal({"01-東", "02-西", "03-療養"}, f.cmbByoto4.Items.Cast(Of String)())
                               f.cmbByoto1.Text = "01-東"
                               f.cmbByoto2.Text = "03-療養"
                               f.cmdSave.PerformClick()
                           End Sub)
            ' After a restart the dialog shows the same two wards; a ward typed without its name is
            ' refused with a message, and the saved wards stay.
            strByotoCode(1) = ""
            OpenWardDialog(Sub(f)
                               Assert.Equal("01-東", f.cmbByoto1.Text)
                               Assert.Equal("03-療養", f.cmbByoto2.Text)
                               Assert.Equal("", f.cmbByoto3.Text)
                               Dim strCaption As String = ""
                               ' A second watcher looks for any other visible form. It is
                               ' registered before Save, so the message's caption can be read and
                               ' the message closed while Save waits.
                               WhenShown(Of Form)(Sub(m)
                                                      strCaption = m.Text
                                                      m.Close()
                                                  End Sub)
                               f.cmbByoto1.Text = "01"
                               f.cmdSave.PerformClick()
                               Assert.Equal("病棟指定", strCaption)
                               ' The dialog still being visible shows that the refused save did
                               ' not close it.
                               Assert.True(f.Visible)
                               f.cmdCancel.PerformClick()
                           End Sub)
            ' Only the codes saved earlier remain, so the refused save wrote nothing; Skip(1)
            ' drops slot 0.
            Assert.Equal({"01", "03", "", ""}, strByotoCode.Skip(1))

            ' A wrong password lists nothing, and the log says why.
            strORCA_PASSWD = "wrong"
            ' Saving the wrong password makes the next ward request fail; the test expects status
            ' 401 in today's log.
            Put_Sys_ORCAAPI()
            OpenWardDialog(Sub(f)
                               Assert.Equal(0, f.cmbByoto1.Items.Count)
                               f.cmdCancel.PerformClick()
                           End Sub)
            Assert.Contains("401", TodaysLog())
        End Using
    End Sub

    <Fact>
    Public Sub WebOrcaSettingPutsApiBeforeEveryPath()
        Using New OrcaStandIn()
            ' Runs the same three requests with intWebORCA at 0 and then 1. Mode 1 is expected to
            ' put /api/ between the port and every path, and mode 0 only a slash.
            For Each intMode As Integer In {0, 1}
                intWebORCA = intMode
                Dim strPrefix As String = "http://127.0.0.1:" & strORCA_PORT & If(intMode = 1, "/api/", "/")
                Assert.StartsWith("00", ORCA_API_Get_Byoto_Select(strORCA_HOST, "2026-11-01"))
                Assert.StartsWith("OK", ORCA_API_Get_Nyuin_Patient_Select3(strORCA_HOST, strNyuuin_Get_Base3))
                Assert.StartsWith("OK", ORCA_API_Get_Shinryo_Data_Select(strORCA_HOST, "00001", "2026-11", "01", "0001", "03", "入院"))
                ' The log keeps growing across both modes, so the mode 1 checks rely on the /api/
                ' prefix in the URL, not on the log being cleared.
                Dim strLog As String = TodaysLog()
                Assert.Contains(strPrefix & "api01rv2/hsconfwardv2", strLog)
                Assert.Contains(strPrefix & "orca36/hsfindv3", strLog)
                Assert.Contains(strPrefix & "api01rv2/medicalgetv2?class=03", strLog)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RoomRequestsLetTheNextRequestsThrough()
        Using New OrcaStandIn()
            For i As Integer = 1 To 3
                ' Each of three requests in a row must return code 00, so one room request must
                ' not block the next.
                Assert.StartsWith("00", ORCA_API_Get_Room_Select(strORCA_HOST, "2026-11-01", "01"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CloudDoctorRequestWithoutItsCertificateSaysError()
        ' No server is started here. The certificate path is a fresh random file name that cannot
        ' exist, so ERROR is expected before any answer from the network.
        strORCA_HOST = "127.0.0.1"
        strP12FileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".p12")
        Assert.Equal("ERROR", ORCA_API_Get_Hospital_Doctor_Cloud())
    End Sub

    <Fact>
    Public Sub ParsersReadTheStandInsAnswers()
        Using New OrcaStandIn()
            ' Wards: number, name and short name of each Ward_Configuration_child.
            ORCA_API_Get_Byoto_Select(strORCA_HOST, "2026-11-01")
            ' The sample.xml given to OrcaStandIn holds three wards, and slot 3 is the last one
            ' filled.
            Assert.Equal(3, intByoto_Count)
            Assert.Equal({"03", "療養病棟", "療養"}, {strByoto_Number(3), strByoto_Name(3), strByoto_Name_Mini(3)})
            ' Input that holds only an empty record is expected to give a count of 0.
            Assert.Equal(0, Set_ByotoData("10<Ward_Configuration_child type=""record""></Ward_Configuration_child>"))

            ' Inpatients of the month: the one admitted after it is left out.
            Dim strRequest As String = strNyuuin_Get_Base3.Replace("WAKO_START_DATE", "2026-11-01").Replace("WAKO_END_DATE", "2026-11-30")
            Assert.StartsWith("OK", ORCA_API_Get_Nyuin_Patient_Select3(strORCA_HOST, strRequest))
            Assert.Equal(5, intNyuin_PTCount)
            Assert.Equal({"00001", "00002", "00003", "00004", "00005"}, strNyuin_Ptnum.Skip(1).Take(5))
            Assert.Equal({"00002", "佐藤 花子", "01", "2026-11-20", "01", "0001"},
                         {strNyuin_Ptnum(2), strNyuin_PtName(2), strNyuin_PtByoto(2), strNyuin_PtEnd(2), strNyuin_PtKaCode(2), strNyuin_PtHokenCombi(2)})
            ' With the end moved to an earlier month, only 2 patients are expected, so admissions
            ' after the end date are dropped.
            ORCA_API_Get_Nyuin_Patient_Select3(strORCA_HOST, strRequest.Replace("2026-11-30", "2026-09-30"))
            Assert.Equal(2, intNyuin_PTCount)

            ' Treatments: per-day entries, a calendar, and the inclusion flags.
            Dim strResult As String = ORCA_API_Get_Shinryo_Data_Select(strORCA_HOST, "00002", "2026-11", "01", "0001", "03", "入院")
            ' The returned text is passed to Set_ORCA_Shinryo_Data, which fills the strShinryoData
            ' arrays checked below.
            Set_ORCA_Shinryo_Data(strResult)
            Assert.Equal(4, intShinryoData_Count)
            Assert.Equal({"90", "0", "0000111111111111111100000000000"}, {strShinryoData_syuNum(1), strShinryoData_Zai(1), strShinryoData_Calendar(1)})
            Assert.Equal({"33", "620007385", "瓶", "2"}, {strShinryoData_syuNum(2), strShinryoData_Code(2), strShinryoData_Unit_Name(2), strShinryoData_Zai(2)})
            ' The day arrays are indexed by entry and then occurrence: entry 2 is expected on day
            ' 5 with DayGT 2, then on day 6 with DayGT 1.
            Assert.Equal({"5", "2", "6", "1"}, {strShinryoData_Day(2, 1), strShinryoData_DayGT(2, 1), strShinryoData_Day(2, 2), strShinryoData_DayGT(2, 2)})
            ' Entry 3 has an empty Hokatu but a Hokatu_Zai of 1, so the two flags are read
            ' separately.
            Assert.Equal({"", "1"}, {strShinryoData_Hokatu(3), strShinryoData_Hokatu_Zai(3)})

            ' A patient that the server does not hold gives NG with its message.
            Assert.StartsWith("NG", ORCA_API_Get_Shinryo_Data_Select(strORCA_HOST, "99999", "2026-11", "01", "0001", "03", "入院"))
        End Using
    End Sub
End Class
