' Launches GST portal tasks through a Chrome automation routine, LoginToIT_Chrom, by building one
' command-line string and passing it a task id. Each value is added in the tag form
' "$NAME%value$NAME%": the name, the value, then the same name again. Every entry point first runs
' ChromeVersionValid and stops if it sets its flag, then starts from GST_GetBasicDetailsForCmdLine
' and appends form-specific blocks, such as GSTR3B_Questions. Two helpers fix up state kept in
' grids and folders. Errors are logged through msglog with the procedure name and are not raised
' to the caller.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Net.NetworkInformation
Imports System.Math
Imports MSXML2
Imports System.ServiceModel

Partial Module modFunction4

    Sub GST_Enable_API_Access(Optional ByRef AvoidSendMsg As Boolean = False)
        On Error GoTo err_handler
        Dim msg As Boolean
        ' msg starts False, and the routine quits when the check leaves it True, so nothing is
        ' launched.
        ChromeVersionValid(1, False, msg, False, "", False, False, False)
        If msg Then Exit Sub

        Dim CmdLine1 As String
        Dim AvoidMonthPeriod As Boolean = True
        Dim avoid_finyear As Boolean = False
        Dim ProcName As String = ""
        ' Passes True for AvoidMonthPeriod and False for avoid_finyear, unlike the upload
        ' routines, which pass False for both.
        CmdLine1 = GST_GetBasicDetailsForCmdLine(AvoidMonthPeriod, avoid_finyear)
        If AvoidSendMsg Then
            ' For example, this appends "$GST_AVOIDSENDMSG%YES$GST_AVOIDSENDMSG%". It is the same
            ' tag form used for every field added in this module.
            CmdLine1 = CmdLine1 & "$GST_AVOIDSENDMSG%" & "YES" & "$GST_AVOIDSENDMSG%"
        End If

        LoginToIT_Chrom("GST_ENABLE_API_WEB", CmdLine1, True, False, "", False, "", False)

        Exit Sub
err_handler:

        ProcName = Err.Description & Space(10) & "GST_Enable_API_Access"
        msglog(ProcName, False, True)
    End Sub

    Public Sub VC_AddinfoShiftto_Top10Row(ByRef VersionCon_FileSave As Byte, ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo error_handler
        Dim j As Integer
        Dim ladder As String
        Dim rowval As Integer

        Dim columntomove As Integer
        Dim j_G_from As Integer = 20
        ' If the grid has 20 rows or fewer, j_G_To is below 20 and the loop never runs.
        Dim j_G_To As Integer = msfg1.Rows - 1
        Dim found_index As Integer

        For rowval = j_G_from To j_G_To
            ladder = msfg1.TextMatrix(rowval, 17)
            ' Cells without "+" are skipped. For " gst +5", the part before "+" trims and
            ' uppercases to "GST", and the rest gives j = 5. A non-numeric suffix makes CShort
            ' raise an error, which jumps to the handler and ends the scan.
            If InStr(1, ladder, "+") > 0 Then
                If UCase(Trim(Mid(ladder, 1, InStr(1, ladder, "+") - 1))) = "GST" Then

                    j = CShort(Mid(ladder, InStr(1, ladder, "+") + 1))

                    ' The row found by searchforindex is the source row, and its add-info values
                    ' are moved up to row 2 of grid MSFGsw(j).
                    found_index = searchforindex(frmmain.MSFGsw(j), "", 0, 0, False, 1, "")
                    If found_index <> -1 Then
                        ' The column number comes from the GST_AddInfoColNo constant, resolved
                        ' once for GSTR1 and again for GSTR3B. Each column is copied to row 2,
                        ' then cleared at the source row.
                        columntomove = CShort(getArgColVal("GSTR1", GetGlobalConstantValue("GST_AddInfoColNo", "")))
                        frmmain.MSFGsw(j).TextMatrix(2, columntomove) = frmmain.MSFGsw(j).TextMatrix(found_index, columntomove)
                        frmmain.MSFGsw(j).TextMatrix(found_index, columntomove) = ""
                        columntomove = CShort(getArgColVal("GSTR3B", GetGlobalConstantValue("GST_AddInfoColNo", "")))
                        frmmain.MSFGsw(j).TextMatrix(2, columntomove) = frmmain.MSFGsw(j).TextMatrix(found_index, columntomove)
                        frmmain.MSFGsw(j).TextMatrix(found_index, columntomove) = ""
                        ' Set only when a move happens and otherwise left unchanged, so the
                        ' caller's starting value shows whether anything moved.
                        VersionCon_FileSave = 1
                    End If

                End If

            End If
        Next


Exit Sub
' An error stops the scan, but moves already made stay in place, and VersionCon_FileSave may
' already be 1.
error_handler:
        Dim ProcName As String = Err.Description & Space(10) & "VC_AddinfoShiftto_Top10Row"
        msglog(ProcName, False, True)

    End Sub


    ''' <summary>
    ''' Decides whether return folders are named by txtname(12) or by the GSTIN in txtname(11) with
    ''' spaces removed, and records the result in cell (7,24). The downloaded, uploaded and imported
    ''' folders under GSTdata_folder_path\E-returns\&lt;txtname(2)&gt; are checked in that order. If
    ''' both names exist, the result is LEGAL. If only the txtname(12) folder exists, it is renamed
    ''' to the GSTIN name and the result is GSTIN. If it is missing, the result is GSTIN. Each check
    ''' overwrites the cell, so the imported folder decides the final value.
    ''' </summary>
    Public Sub SetGSTINOrLegalWiseFolderIdentification(ByVal msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo err_handler
        Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject

        ' A cell already holding GSTIN skips every check, so no folder is renamed again.
        If Trim(msfg1.TextMatrix(7, 24)) = "" Or UCase(Trim(msfg1.TextMatrix(7, 24))) = "LEGAL" Then
            If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & frmmain.txtname(12).Text) = True Then
                If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & Replace(frmmain.txtname(11).Text, " ", "")) = True Then
                    msfg1.TextMatrix(7, 24) = "LEGAL"
                Else
                    ' Rename moves the whole folder. If it fails, the handler blanks the cell.
                    Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & frmmain.txtname(12).Text, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & Replace(frmmain.txtname(11).Text, " ", ""))
                    msfg1.TextMatrix(7, 24) = "GSTIN"
                End If
            Else
                msfg1.TextMatrix(7, 24) = "GSTIN"
            End If

            If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & frmmain.txtname(12).Text) = True Then
                If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & Replace(frmmain.txtname(11).Text, " ", "")) = True Then
                    msfg1.TextMatrix(7, 24) = "LEGAL"
                Else
                    Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & frmmain.txtname(12).Text, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & Replace(frmmain.txtname(11).Text, " ", ""))
                    msfg1.TextMatrix(7, 24) = "GSTIN"
                End If
            Else
                msfg1.TextMatrix(7, 24) = "GSTIN"
            End If

            If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & frmmain.txtname(12).Text) = True Then
                If fso.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & Replace(frmmain.txtname(11).Text, " ", "")) = True Then
                    msfg1.TextMatrix(7, 24) = "LEGAL"
                Else
                    Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & frmmain.txtname(12).Text, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & Replace(frmmain.txtname(11).Text, " ", ""))
                    msfg1.TextMatrix(7, 24) = "GSTIN"
                End If
            Else
                msfg1.TextMatrix(7, 24) = "GSTIN"
            End If


        End If

        fso = Nothing
        Exit Sub
err_handler:

        ' Blanking the cell means the next call passes the blank-or-LEGAL test and runs all three
        ' checks again.
        msfg1.TextMatrix(7, 24) = ""
        fso = Nothing
        Dim ProcName As String = Err.Description & Space(10) & "SetGSTINOrLegalWiseFolderIdentification"
        msglog(ProcName, False, True)
    End Sub

    ''' <summary>
    ''' Builds seven tagged answers, GC_GSTR3B_Q1 to Q7. Each comes from evaluating the formula held
    ''' in global constant GSTR3B_QUESTION_A to G against a grid. The grid is frmfbt's when that
    ''' form is active and loaded, otherwise frmmain's.
    ''' </summary>
    Private Function GSTR3B_Questions() As String
        On Error GoTo err_handler
        ' If an evaluation fails, the handler only logs, so the answers built up to that point are
        ' returned.
        GSTR3B_Questions = ""
        Dim msfg1 As AxwingridCAERPV1.Axwingrid = frmmain.msfg1
        If UCase(CurActiveForm) = "FRMFBT" Then
            If IsFormLoaded("frmfbt", "") Then
                msfg1 = frmfbt.msfg1
            End If
        End If
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q1" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_A", "")) & "$" & "GC_GSTR3B_Q1" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q2" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_B", "")) & "$" & "GC_GSTR3B_Q2" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q3" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_C", "")) & "$" & "GC_GSTR3B_Q3" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q4" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_D", "")) & "$" & "GC_GSTR3B_Q4" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q5" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_E", "")) & "$" & "GC_GSTR3B_Q5" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q6" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_F", "")) & "$" & "GC_GSTR3B_Q6" & "%"
        GSTR3B_Questions = GSTR3B_Questions & "$" & "GC_GSTR3B_Q7" & "%" & get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_QUESTION_G", "")) & "$" & "GC_GSTR3B_Q7" & "%"
        Exit Function
err_handler:
        Dim ProcName As String = Err.Description & Space(10) & "GSTR3B_Questions"
        msglog(ProcName, False, True)
    End Function

    Sub GST_OnlineMenuloginBasedonId(id As String, Optional ByVal extraCMDline As String = "", Optional ByRef AvoidMonthPeriod As Boolean = False, Optional ByRef avoid_finyear As Boolean = False)
        On Error GoTo err_handler

        Dim msg As Boolean
        ChromeVersionValid(1, False, msg, False, "", False, False, False)
        If msg Then Exit Sub

        Dim CmdLine1 As String
        CmdLine1 = GST_GetBasicDetailsForCmdLine(AvoidMonthPeriod, avoid_finyear)
        CmdLine1 = CmdLine1 & extraCMDline
        ' These ids are compared after trimming and uppercasing, so "gstr3b_file" also gets the
        ' question answers.
        If UCase(Trim(id)) = "GSTR3B_PDFDWNLD" Or UCase(Trim(id)) = "GSTR3B_FILE" Or UCase(Trim(id)) = "GSTR3B_OFFSET" Or UCase(Trim(id)) = "GSTR3B_CREATECHALLAN" Then
            CmdLine1 = CmdLine1 & GSTR3B_Questions()
        End If

        ' The pipes bound each id, so only whole ids match, case-insensitively. "GSTR4_FILE"
        ' matches, but "GSTR4" alone does not.
        If InStr(1, "|GSTR4_EDITINVOICE|GSTR4_SUMMARY|GSTR4_FILE|GSTR4_VIEW_PAY_AMT|GSTR4_CREATECHALLAN|", "|" & Trim(id) & "|", CompareMethod.Text) > 0 Then
            CmdLine1 = CmdLine1 + gstr4_Questions()
        End If

        If UCase(Trim(id)) = "GSTR3B_FILE" Or UCase(Trim(id)) = "GSTR3B_OFFSET" Then
            ' Filing and offset also carry the data folder and the year from txtname(2). The
            ' nil-return offset check is always evaluated on frmmain.msfg1, even when the
            ' questions used frmfbt's grid.
            CmdLine1 = CmdLine1 & "$" & "GSTDP" & "%" & GSTdata_folder_path & "$" & "GSTDP" & "%" & "$" & "Fyear" & "%" & frmmain.txtname(2).Text & "$" & "Fyear" & "%"
            CmdLine1 = CmdLine1 & "$" & "GSTR3B_NILLreturnOffset_Check" & "%" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GSTR3B_NILLreturnOffset_Check", "")) & "$" & "GSTR3B_NILLreturnOffset_Check" & "%"
        End If

        ' The id itself is passed as the task name.
        LoginToIT_Chrom(id, CmdLine1, True, False, "", False, "", False)

        Exit Sub
err_handler:

        Dim ProcName As String = Err.Description & Space(10) & "GST_OnlineMenuloginBasedonId"
        msglog(ProcName, False, True)
    End Sub

    Sub GST_EreturnUploadWeb(jsonfilepath As String, DatFileName As String, FormName As String)

        On Error GoTo err_handler

        Dim msg As Boolean
        ChromeVersionValid(1, False, msg, False, "", False, False, False)
        If msg Then Exit Sub

        Dim CmdLine1 As String
        CmdLine1 = GST_GetBasicDetailsForCmdLine(False, False)
        If UCase(Trim(FormName)) = "GSTR4" Then
            CmdLine1 = CmdLine1 & "$PRE_YEAR_GT%" & Trim(frmmain.txtname(15).Text) & "$PRE_YEAR_GT%$CUR_YEAR_GT%" & Trim(frmmain.txtname(16).Text) & "$CUR_YEAR_GT%"
        ElseIf UCase(Trim(FormName)) = "GSTR3B" Then
            CmdLine1 = CmdLine1 & GSTR3B_Questions()

        End If

        ' Reset on every call and set True only for GSTR9, GSTR9A or GSTR9C uploads when frmfbt is
        ' not loaded.
        gstrannualsave = False
        If UCase(Trim(FormName)) = "GSTR9A" Or UCase(Trim(FormName)) = "GSTR9" Or UCase(Trim(FormName)) = "GSTR9C" Then
            If IsFormLoaded("frmfbt", "") = True Then
                Call display_chrome_automation_frame(False, "")
                frmfbt.lbl_gstgetImport.Text = "Data upload process is in progress. Please wait......"
            Else
                gstrannualsave = True
            End If
        End If

        If UCase(Trim(FormName)) = "GSTR7" Then
            If IsFormLoaded("frmfbt", "") Then
                Call display_chrome_automation_frame(False, "")
                frmfbt.lbl_gstgetImport.Text = "Data upload process is in progress. Please wait......"
            End If
        End If

        Dim constS As String

        ' For example, "GSTR4" with ay_First_part 2019 gives "GSTR4_ANNUAL_SAVE", while "GSTR3B"
        ' gives "GSTR3B_SAVE".
        If UCase(Trim(FormName)) = "GSTR4" And ay_First_part >= 2019 Then
            constS = FormName + "_ANNUAL_SAVE"
        Else
            constS = FormName + "_SAVE"
        End If

        LoginToIT_Chrom(constS, CmdLine1 & "$" & "GST_JSONPATH" &
            "%" & jsonfilepath & "$" & "GST_JSONPATH" & "%$" & "GST_DATFILE" & "%" &
            DatFileName & "$" & "GST_DATFILE" & "%$" & "GSTFORMNAME" & "%" & FormName &
            "$" & "GSTFORMNAME" & "%$" & "GSTDP" & "%" & GSTdata_folder_path & "$" &
            "GSTDP" & "%$" & "Fyear" & "%" & frmmain.txtname(2).Text & "$" & "Fyear" & "%", True, False, "", False, "", False)

        ' Runs after the launch call returns. The count check uses the spaceless GSTIN and the
        ' month from the GetGSTCurMonth formula.
        Dim GSTIN_NO As String = Replace(frmmain.txtname(11).Text, " ", "")
        Call ValidateGSTFileCount(GSTIN_NO, get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")), False, True, False, -1, -1, -1, -1)
        Setdemotempcounttolbl(False, False, "", Nothing)

Exit Sub
err_handler:
        Dim ProcName As String = Err.Description & Space(10) & "GST_EreturnUploadWeb"
        msglog(ProcName, False, True)
    End Sub

    Sub GSTR3B_online(GSTMonth As String, GST3Btype As String)
        On Error GoTo err_handler

        Dim msg As Boolean
        ChromeVersionValid(1, False, msg, False, "", False, False, False)
        If msg Then Exit Sub

        Dim cmdlinestr1 As String = ""
        Dim CmdLine1 As String

        ' The offset type opens the FORMGSTR3B form through frmfbt.formGenCommon instead of
        ' launching a task, after recording the type in FORMGSTR3B_Ereturn. The Chrome check above
        ' still has to pass first.
        If UCase(GST3Btype) = "GSTR3B_OFFSET" Then
            FORMGSTR3B_Ereturn = UCase(GST3Btype)
            frmfbt.formGenCommon(0, "FORMGSTR3B", -1, 0, True)
            Exit Sub
        End If

        CmdLine1 = GST_GetBasicDetailsForCmdLine(False, False)

        LoginToIT_Chrom(GST3Btype, CmdLine1 & cmdlinestr1, True, False, "", False, "", False)

Exit Sub
err_handler:
        Dim ProcName As String = Err.Description & Space(10) & "GSTR3B_online"
        msglog(ProcName, False, True)

    End Sub

    ''' <summary>
    ''' Clears the clipboard with retries. Each failure waits via Sleep(100), then Resume runs Clear
    ''' again. With the default of 5, up to six attempts are made, and MaxTrycnt 0 allows just one.
    ''' After the last failure, the caller name and try count are logged and the function returns
    ''' False.
    ''' </summary>
    Public Function ClearClipboard(ByVal Proc_name As String, Optional ByVal MaxTrycnt As Integer = 5) As Boolean
        Dim tried As Integer
        On Error GoTo err_handler
        My.Computer.Clipboard.Clear()
        ClearClipboard = True
        Exit Function
err_handler:
        If Not tried >= MaxTrycnt Then
            tried = tried + 1
            Sleep(100)
            Resume
        End If

        Dim ProcName As String = Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", TriedCounts:" & tried & Space(10) & "ClearClipboard"
        msglog(ProcName, False, True)
    End Function

End Module
