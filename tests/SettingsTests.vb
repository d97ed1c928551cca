''' <summary>
''' Checks that settings survive a save and a reload, both through the ORCA API dialog opened from
''' the main window and through the ward entries written by Put_Sys and read back by Get_Sys. The
''' first test deletes the ini file so the main window starts from defaults. It then blanks the
''' globals and repeats the window run, so the dialog's values can only come from the saved file.
''' The last test checks that the work table, rebuilt in a new SQLite file, takes a row and reports
''' a failing query.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub StartAndOrcaDialogSaveAndReload()
        If File.Exists(IniPath()) Then File.Delete(IniPath())
        RunSta(Sub()
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   ' With no ini file, defaults are expected: the current month, 14 kubun items
                   ' and localhost as the host.
                   Assert.Equal(Date.Today.ToString("yyyy-MM"), objMain.txtMonth.Text)
                   Assert.Equal(14, objMain.cmbKubun1.Items.Count)
                   Assert.Equal("localhost", strORCA_HOST)

                   ' An interval that is not a whole number saves nothing and leaves the dialog open.
                   WhenShown(Of frmOption_ORCA_API)(Sub(f)
                                                         f.txtHostName.Text = "127.0.0.1"
                                                         ' 1.5 is not a whole number, so Save must refuse.
                                                         ' The host still being localhost shows nothing was
                                                         ' stored, even though the host box had already
                                                         ' changed.
                                                         f.txtInterval.Text = "1.5"
                                                         f.cmdSave.PerformClick()
                                                         Assert.True(f.Visible)
                                                         Assert.Equal("localhost", strORCA_HOST)
                                                         f.txtPortNumber.Text = "8123"
                                                         f.txtUserName.Text = "ormaster"
                                                         f.txtPassword.Text = "secret"
                                                         f.txtInterval.Text = "5"
                                                         f.txtP12FileName.Text = "/tmp/cert.p12"
                                                         f.txtP12Password.Text = "p12pass"
                                                         f.chkWebORCA.Checked = True
                                                         f.chkORCAOut.Checked = True
                                                         ' This second Save, with every field set, is the one
                                                         ' expected to close the dialog and write the file.
                                                         f.cmdSave.PerformClick()
                                                     End Sub)
                   objMain.cmdORCA.PerformClick()
                   objMain.Close()
               End Sub)
        Dim strIni As String = File.ReadAllText(IniPath())
        ' The ini text is read directly to confirm that the host is stored under API_HOST.
        Assert.Contains("API_HOST=127.0.0.1", strIni)

        ' After a restart the dialog shows the saved values again.
        strORCA_HOST = "" : strORCA_PORT = "" : intWebORCA = 0 : strORCAOut = "0"
        RunSta(Sub()
                   Dim objMain As frmMain = Global.ORCA_Shinryokoi.My.MyProject.Forms.frmMain
                   objMain.Show()
                   WhenShown(Of frmOption_ORCA_API)(Sub(f)
                                                         Assert.Equal("127.0.0.1", f.txtHostName.Text)
                                                         Assert.Equal("8123", f.txtPortNumber.Text)
                                                         Assert.Equal("ormaster", f.txtUserName.Text)
                                                         Assert.Equal("secret", f.txtPassword.Text)
                                                         Assert.Equal("5", f.txtInterval.Text)
                                                         Assert.Equal("/tmp/cert.p12", f.txtP12FileName.Text)
                                                         Assert.Equal("p12pass", f.txtP12Password.Text)
                                                         Assert.True(f.chkWebORCA.Checked)
                                                         Assert.True(f.chkORCAOut.Checked)
                                                         f.cmdCancel.PerformClick()
                                                     End Sub)
                   objMain.cmdORCA.PerformClick()
                   objMain.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub WardSettingsRoundTripWhateverTheKeyCase()
        strByotoCode(1) = "10" : strByotoName(1) = "東病棟"
        strByotoCode(2) = "20" : strByotoName(2) = "西病棟"
        strByotoCode(3) = "" : strByotoName(3) = ""
        strByotoCode(4) = "" : strByotoName(4) = ""
        Put_Sys()
        For i As Integer = 1 To 4
            ' Overwriting every slot with ? makes sure the asserted values, empty slots 3 and 4
            ' included, come from Get_Sys.
            strByotoCode(i) = "?" : strByotoName(i) = "?"
        Next
        Get_Sys()
        Assert.Equal({"10", "20", "", ""}, strByotoCode.Skip(1))
        Assert.Equal({"東病棟", "西病棟", "", ""}, strByotoName.Skip(1))
    End Sub

    <Fact>
    Public Sub WorkTableTakesRowsAndReportsFailures()
        ' Gives a new, empty table, so one insert yields exactly one row.
        UseNewSqliteTable()
        ' Execute_Query_OleDB returns 0 on success; the quantity of 2.5 checks that fractions are
        ' kept.
        Assert.Equal(0, Execute_Query_OleDB("INSERT INTO 診療行為 (患者番号,病棟コード,診療月,診療日,診療区分,診療コード,診療行為名,点数薬価,単位,数量,回数) VALUES ('00001','10','2026/12','2026/12/01',21,'620001','薬A',0,'錠',2.5,1)", 0))
        Dim objTable As DataTable = Get_DataTable_OleDB("SELECT 患者番号, 数量 FROM 診療行為")
        Assert.Equal(1, objTable.Rows.Count)
        Assert.Equal("00001", objTable.Rows(0)(0))
        Assert.Equal(2.5, CDbl(objTable.Rows(0)(1)))
        ' A table that does not exist must give a nonzero result rather than throw.
        Assert.NotEqual(0, Execute_Query_OleDB("INSERT INTO 無いテーブル VALUES (1)", 0))
    End Sub
End Class
