' Prints the form's data: it validates and recalculates the grid, copies the assessee's header
' details from row 0 of frmmain.msfg1 into the assesseeinfo table, and writes this form's grid
' into the report tables through the MDIItax report grids. It then either shows frmReport modally
' or starts welrezo_report.exe, depending on a flag held in column 27 of this form's grid. In
' billing mode it diverts to bill generation before any of this happens. The order matters: the
' assesseeinfo row is saved and rar closed before rar is reopened on the report table.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Resources

Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only at the end of picprint_Click: when no response is needed and this is False, the
    ''' report tables are filled but no external report is started.
    ''' </summary>
    Public is_print_ok_back As Boolean

    Public Sub picprint_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles picprint.Click
        On Error GoTo ErrHand

        Dim ra As ADODB.Recordset
        Dim rar As ADODB.Recordset
        Dim gridaddress As String
        Dim strgrid2adodo As String
        Dim a_strtemp As String = ""

        Dim bol_response_needed As Boolean

        ' Billing mode returns right after the empty-row check, so no report table is touched.
        If IsBilling = 1 Then
            checkForEmptyRows(msfg1, False)
            frmmain.mnusubviews_Click_event("GENERATE BILL")
            Exit Sub
        End If

        If InstalledSetupOption = 2 Then
            If Not ChkFeatureAvailable(Me, "CRYSTREP", True, False) Then Exit Sub
        End If

        'This newly added for validation of input.
        If Not sinputvalidations() Then Exit Sub

        ' Blank rows are removed and formulas rerun before any value is copied, so the printed
        ' figures match the current grid.
        removeblankrow(msfg1, False, False, 0, False)

        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)

        ' For unregistered non-GST use, a positive saving limit from the DLL selects the
        ' count-based demo check; otherwise the demo label refresh decides whether printing may go
        ' on.
        If UnRegister Then
            If GST_Software <> 1 Then
                If CommonObj.get_DemoExtentSavingLimit_fromDll() > 0 Then
                    If demoExtentCheck("PRINT", False) = False Then Exit Sub
                Else
                    If demoremaindate = 15 Then demoremaindate = demoremaindate + 1
                    If Not frmmain.refreshdemolbl(0, "") Then Exit Sub
                End If
            End If
        End If

        rar = New ADODB.Recordset
        ra = New ADODB.Recordset

        rar.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ra.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rar.Open("assesseeinfo", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)

        ' Clearing the table leaves assesseeinfo holding just the single row added below.
        conRpt.Execute("delete from assesseeinfo")

        rar.AddNew()

        rar.Fields("Name").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 1))
        rar.Fields("fname").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 2))

        ' Normalises the address in column 5. With more than one character left after removing
        ' line breaks, doubled breaks are collapsed twice (four trailing breaks become one), and a
        ' trailing break is kept if there was one; otherwise every break is stripped.
        If Len(Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf, "")) > 1 Then
            ' Mid from Len-1 yields the last two characters, which are compared with vbCrLf.
            If Mid(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), Len(Trim(frmmain.msfg1.get_TextMatrix(0, 5))) - 1) = vbCrLf Then
                frmmain.msfg1.set_TextMatrix(0, 5, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf & vbCrLf, vbCrLf))
                frmmain.msfg1.set_TextMatrix(0, 5, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf & vbCrLf, vbCrLf))
                If Mid(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), Len(Trim(frmmain.msfg1.get_TextMatrix(0, 5))) - 1) <> vbCrLf Then frmmain.msfg1.set_TextMatrix(0, 5, frmmain.msfg1.get_TextMatrix(0, 5) & vbCrLf)
            Else
                frmmain.msfg1.set_TextMatrix(0, 5, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf & vbCrLf, vbCrLf))
                frmmain.msfg1.set_TextMatrix(0, 5, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf & vbCrLf, vbCrLf))
            End If
        Else
            frmmain.msfg1.set_TextMatrix(0, 5, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf, ""))
        End If

        ' For assessment years 2024 to 2049, the text in row 3, column 28 is joined into the
        ' address.
        If ay_First_part >= 2024 And ay_First_part < 2050 Then
            If Trim(frmmain.msfg1.get_TextMatrix(3, 28)) <> "" Then
                a_strtemp = Trim(frmmain.msfg1.get_TextMatrix(3, 28))
            End If
        End If

        ' Builds the locality part: post "Central" with pin "110001" gives "Central - 110001"; a
        ' pin alone gives "PIN: 110001"; a post alone is used as it is.
        If Trim(frmmain.msfg1.get_TextMatrix(0, 21)) <> "" Then
            If Trim(frmmain.msfg1.get_TextMatrix(0, 7)) <> "" Then
                gridaddress = Trim(frmmain.msfg1.get_TextMatrix(0, 7)) & " - " & Trim(frmmain.msfg1.get_TextMatrix(0, 21))
            Else
                gridaddress = "PIN: " & Trim(frmmain.msfg1.get_TextMatrix(0, 21))
            End If
        Else
            gridaddress = Trim(frmmain.msfg1.get_TextMatrix(0, 7))
        End If

        ' True when the address is not blank and does not end in a line break; the parts are then
        ' joined with commas. Otherwise they are joined directly, because a trailing break already
        ' separates them.
        If Not InStrRev(Trim(frmmain.msfg1.get_TextMatrix(0, 5)), vbCrLf, -1) = Len(Trim(frmmain.msfg1.get_TextMatrix(0, 5))) - 1 And Not Trim(frmmain.msfg1.get_TextMatrix(0, 5)) = "" Then
            If gridaddress <> "" Then
                If ay_First_part >= 2024 And ay_First_part < 2050 Then
                    rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5)) & "," & a_strtemp & ", " & gridaddress
                Else
                    rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5)) & ", " & gridaddress
                End If
            Else
                If ay_First_part >= 2024 And ay_First_part < 2050 Then
                    rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5)) & "," & a_strtemp
                Else
                    rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5))
                End If
            End If
        Else
            If ay_First_part >= 2024 And ay_First_part < 2050 Then
                ' The ", " separator is added only when both the row 3 text and the locality are
                ' non-empty.
                rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5)) & a_strtemp & IIf(a_strtemp <> "" And gridaddress <> "", ", ", "") & gridaddress
            Else
                rar.Fields("address").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 5)) & gridaddress
            End If
        End If
        rar.Fields("Post").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 7))
        rar.Fields("pincode").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 21))
        rar.Fields("DOB").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 4))
        rar.Fields("gender").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 16))

        'Check for the trust
        If UCase(Trim(frmmain.msfg1.get_TextMatrix(0, 14))) = "TRUST" Then
            rar.Fields("Status").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 14))
        Else
            rar.Fields("Status").Value = frmmain.lblchangestatus.Text
        End If

        ' For fbtflag values from 1 to 10, the year is computed instead of read: ay_First_part
        ' 2023 gives "2024-2025".
        If frmmain.fbtflag > 10 Or frmmain.fbtflag = 0 Then
            rar.Fields("Asstyear").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 3))
        Else
            rar.Fields("Asstyear").Value = ay_First_part + 1 & "-" & ay_First_part + 2
        End If

        rar.Fields("prevyear").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 22))

        rar.Fields("filingreturn").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 13))
        rar.Fields("PAN").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 9))

        'ward is not relevant for AY>=2019-20
        If ay_First_part < 2019 Then rar.Fields("ward").Value = Trim(frmmain.msfg1.get_TextMatrix(0, 10))

        rar.Update()
        rar.Close()

        ' Both report grids are reset to a single row (13 columns for MSFG_report) before
        ' subwindowtodatabase fills them.
        MDIItax.MSFG_report.Clear()
        MDIItax.Msfg_reportmorcols.Clear()

        MDIItax.Msfg_reportmorcols.Rows = 1
        MDIItax.MSFG_report.Rows = 1
        MDIItax.MSFG_report.Cols = 13

        sub_excel_print = False

        ' Ensures the key from column 17 ends up containing "+": "ABC" becomes "ABC+", while
        ' "AB+C" is left as it is.
        If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 17), "+") > 0 Then
            strgrid2adodo = frmmain.msfg1.get_TextMatrix(rowselmain, 17)
        Else
            strgrid2adodo = frmmain.msfg1.get_TextMatrix(rowselmain, 17) & "+"
        End If
        subwindowtodatabase(msfg1, lblCaption.Text, 1, 0, 0, 0, MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols, strgrid2adodo, 0, -1)

        report_grid_to_db(MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols, 0)

        ' In digital-sign mode the report tables are written but nothing is displayed; printflag
        ' is reset so that the next print runs normally.
        If printflag = 3 Then 'digital sign
            MsgWelrezo("2570", "", "", "")
            printflag = 0
            Exit Sub
        End If

        ' rar is reused after its earlier Close, this time on the report table.
        rar.Open("report", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)
        ra.Open("reportmorecolumns", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)

        bol_response_needed = False

        'if call by tab option and respaonse id true then dont check for dynamic print option.

        If InStr(1, msfg1.get_TextMatrix(0, 27), "$%") > 0 Then
            If UCase(Trim(Mid(msfg1.get_TextMatrix(0, 27), 1, InStr(1, msfg1.get_TextMatrix(0, 27), "$%") - 1))) = "TRUE" Then
                bol_response_needed = True
            End If
        Else
            If UCase(Trim(msfg1.get_TextMatrix(0, 27))) = "TRUE" Then
                bol_response_needed = True
            End If
        End If

        If backtomainwindow(0) = False Then Exit Sub

        ' sub_excel_print and isview are set around the modal frmReport call, and sub_excel_print
        ' is cleared once the dialog returns.
        If bol_response_needed Then
            sub_excel_print = True
            isview = True
            frmReport.ShowDialog()
            If Not IsFormLoaded("frmReport", "") Then Disposeforms(frmReport)
            sub_excel_print = False
        Else
            If is_print_ok_back Then
                ' Each external run starts only if its table has rows: REPORT2 for
                ' reportmorecolumns and REPORTS for report. rar is requeried before its check.
                If Not (ra.EOF And ra.BOF) Then CheckAndShell(curdir1 & "\welrezo_report.exe", "#Rpt_Type$REPORT2|", False, AppWinStyle.NormalFocus, -1, "")
                rar.Requery()
                If Not (rar.EOF And rar.BOF) Then CheckAndShell(curdir1 & "\welrezo_report.exe", "#Rpt_Type$REPORTS|", False, AppWinStyle.NormalFocus, -1, "")
            End If

        End If

        close_recordsetcommon(rar, 0, 0, True)
        close_recordsetcommon(ra, 0, 0, True)

        Exit Sub
ErrHand:
        ' The error path logs the message with the method name and closes both recordsets, just as
        ' the normal exit does.
        msglog(Err.Description & Space(10) & "picprint_Click", False, True)
        close_recordsetcommon(rar, 0, 0, True)
        close_recordsetcommon(ra, 0, 0, True)

    End Sub
End Class
