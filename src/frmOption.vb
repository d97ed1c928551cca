' Lets the user pick up to four wards from combo boxes and stores them in the shared arrays
' strByotoCode and strByotoName, slots 1 to 4. On load, every box gets the same code-name list and
' shows the saved choice for its slot. On save, all slots are cleared, then filled box by box
' until the first empty box, and Put_Sys is called.
Option Explicit On

Public Class frmOption
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim wstr() As String
        Dim i As Integer = 0
        Dim ans As Integer = 0
        Try
            ' Clearing all four first means a slot stays blank unless its box is read again. For
            ' example, box 1 "A01-East", box 2 empty and box 3 "B02-West" saves only slot 1.
            For i = 1 To 4
                strByotoCode(i) = ""
                strByotoName(i) = ""
            Next
            If cmbByoto1.Text.Length > 0 Then
                ' Items have the form code-name, e.g. "A01-East" gives code "A01" and name "East".
                ' Text without "-" throws here; the Catch reads the saved wards back, says so and
                ' leaves the form open without calling Put_Sys.
                wstr = cmbByoto1.Text.Split("-")
                strByotoCode(1) = wstr(0)
                strByotoName(1) = wstr(1)
                ' Each box is read only when the box before it has text, so the filled slots are
                ' always contiguous from 1.
                If cmbByoto2.Text.Length > 0 Then
                    wstr = cmbByoto2.Text.Split("-")
                    strByotoCode(2) = wstr(0)
                    strByotoName(2) = wstr(1)
                    If cmbByoto3.Text.Length > 0 Then
                        wstr = cmbByoto3.Text.Split("-")
                        strByotoCode(3) = wstr(0)
                        strByotoName(3) = wstr(1)
                        If cmbByoto4.Text.Length > 0 Then
                            wstr = cmbByoto4.Text.Split("-")
                            strByotoCode(4) = wstr(0)
                            strByotoName(4) = wstr(1)
                        End If
                    End If
                End If
            End If

            ans = Put_Sys()
            ' This line is reached only when every filled box parsed, so a bad entry keeps the
            ' form open.
            Me.Close()
        Catch ex As Exception
            ans = Get_Sys()
            MessageBox.Show("病棟は一覧から「コード-名称」の形で選んでください。", "病棟指定", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub frmOption_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer = 0
        Try
            Me.Icon = My.Forms.frmMain.Icon
            For i = 1 To intByoto_Count
                ' Items use the same code-name form that cmdSave_Click splits. If intByoto_Count
                ' is 0, the lists stay empty.
                cmbByoto1.Items.Add(strByoto_Number(i) & "-" & strByoto_Name_Mini(i))
                cmbByoto2.Items.Add(strByoto_Number(i) & "-" & strByoto_Name_Mini(i))
                cmbByoto3.Items.Add(strByoto_Number(i) & "-" & strByoto_Name_Mini(i))
                cmbByoto4.Items.Add(strByoto_Number(i) & "-" & strByoto_Name_Mini(i))
            Next
            ' A slot with a blank code leaves its box empty.
            If strByotoCode(1).Length > 0 Then cmbByoto1.Text = strByotoCode(1) & "-" & strByotoName(1)
            If strByotoCode(2).Length > 0 Then cmbByoto2.Text = strByotoCode(2) & "-" & strByotoName(2)
            If strByotoCode(3).Length > 0 Then cmbByoto3.Text = strByotoCode(3) & "-" & strByotoName(3)
            If strByotoCode(4).Length > 0 Then cmbByoto4.Text = strByotoCode(4) & "-" & strByotoName(4)
        Catch ex As Exception

        End Try
    End Sub

End Class
