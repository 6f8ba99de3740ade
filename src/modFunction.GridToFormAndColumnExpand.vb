' Creates an empty recovery file, copies grid cells into a form, and restores columns and rows
' that were shrunk to a sliver. savetoautorecoverfile recreates an empty file named AutorecoverStr
' in the folder held by CurUserAPPpath and leaves its full path in autosavefile. gridtoform copies
' fixed grid cells into the form's text boxes, check boxes and a label. It picks the cell layout
' by GST_Software and by year values, sets the shared Gridfocus flag around certain assignments
' and puts back the flag's entry value on exit. expandshrinkedcolumns restores columns through
' expandshrinksetoriginal, which reads widths from a backslash-separated list in grid cell (1,31).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module modFunction

    Public Sub savetoautorecoverfile()
        On Error GoTo LocalErr
        Dim chk As New Scripting.FileSystemObject
        Dim datfold As Scripting.Folder
        Dim newfile As Scripting.TextStream
        autosavefile = CurUserAPPpath
        ' Any earlier recovery file is force-deleted first, so the new file always starts empty.
        If chk.FileExists(autosavefile & "\" & AutorecoverStr) Then chk.DeleteFile(autosavefile & "\" & AutorecoverStr, True)
        datfold = chk.GetFolder(autosavefile)
        newfile = datfold.CreateTextFile(AutorecoverStr)
        newfile.Close()
        autosavefile = autosavefile & "\" & AutorecoverStr
        Exit Sub
LocalErr:
        msglog(Err.Description & " savetoautorecoverfile ", False, True)
    End Sub

    Public Sub gridtoform(thisform As Object, msfg1 As AxwingridCAERPV1.Axwingrid)
        'Procedure for moving data from grid to form text boxes
        On Error GoTo gridtoformerror
        Dim bGridfocus As Boolean
        ' The caller's Gridfocus value is kept so both the normal exit and the error handler can
        ' put it back.
        bGridfocus = Gridfocus

        If (GST_Software = 0) Then
            If bAvoid_Name_Address <> 2 Then
                bAvoid_Name_Address = 1
            End If
            thisform.txtname(0).Text = msfg1.TextMatrix(0, 1)
            thisform.txtname(1).Text = msfg1.TextMatrix(0, 2)
            thisform.txtname(2).Text = msfg1.TextMatrix(0, 3)
            Gridfocus = True
            thisform.txtname(3).Text = msfg1.TextMatrix(0, 4)
            Gridfocus = False
            thisform.txtname(4).Text = msfg1.TextMatrix(0, 5)

            '------- DOB validation for Senior citizen check -----
            If (Trim(thisform.txtname(3).Text) <> "") Then
                Dim DOB, day1 As String
                Dim day1byte, Month1Byte As Byte
                ' The first four characters of txtname(2) give a year, and the date built is 31
                ' March of that year; for "2023-24" it is 31 March 2023.
                DOB = DateSerial(Val(Mid(Trim(thisform.txtname(2).Text), 1, 4)), 3, 31)
                day1 = datevalidity(Trim(thisform.txtname(3).Text), day1byte, Month1Byte)
                Call select_chkSenior_basedon_DOB(thisform, DOB, day1, "", "", False)
            Else
                ' With no date in txtname(3), the senior check comes from the number stored in
                ' grid column 6 instead, unless impcon is 2.
                If (impcon <> 2) Then select_chkSenior_basedon_savedval(thisform, Val(msfg1.TextMatrix(0, 6)))
            End If

            thisform.txtname(5).Text = msfg1.TextMatrix(0, 7)

            If UCase(thisform.txtname(19).Text) <> STATE_OUTSIDE_INDIA Then thisform.txtname(8).Text = msfg1.TextMatrix(0, 21)

            ' With Option Strict Off the string "2024" is compared as a number against the year
            ' from txtname(2).
            If Val(Mid(thisform.txtname(2).Text, 1, 4)) >= "2024" Then
                Gridfocus = True
                thisform.txtname(22).Text = msfg1.TextMatrix(3, 28)
                If Val(Mid(thisform.txtname(2).Text, 1, 4)) >= "2050" Then thisform.txtname(21).Text = msfg1.TextMatrix(0, 17)

                Gridfocus = False
            End If

            Gridfocus = True
            thisform.txtname(6).Text = msfg1.TextMatrix(0, 9)
            Gridfocus = False

            ' For years from 2019 on, column 10 fills the state box (19); earlier years put it in
            ' box 7.
            If ay_First_part >= 2019 Then
                thisform.txtname(19).Text = msfg1.TextMatrix(0, 10)
            Else
                thisform.txtname(7).Text = msfg1.TextMatrix(0, 10)
            End If

            If thisform.Name = frmmain.Name Then thisform.txtname(9).Text = msfg1.TextMatrix(0, 11)

            thisform.txtfildate.Text = msfg1.TextMatrix(0, 13)

            If (bAvoid_Name_Address <> 2) Then bAvoid_Name_Address = 0

        Else
            ' ------ For GST Return *************************************
            thisform.txtname(2).Text = msfg1.TextMatrix(0, 3)
            thisform.Label1(28).Text = msfg1.TextMatrix(7, 19)
            Gridfocus = True
            thisform.txtname(11).Text = msfg1.TextMatrix(7, 22)

            ' The GSTIN is kept with a "$%$" prefix as its value before any edit.
            GSTINStrBeforeEdit = ("$%$" & thisform.txtname(11).Text)

            thisform.txtname(18).value = msfg1.TextMatrix(7, 15)
            If msfg1.TextMatrix(7, 23) <> "" And ay_First_part <= 2020 Then
                ' CShort must turn the cell text into a valid CheckState, so text such as "0" or
                ' "1" works and non-numeric text jumps to the error handler.
                thisform.ChkArray(9).CheckState = CShort(msfg1.TextMatrix(7, 23))
            Else
                thisform.ChkArray(9).CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If msfg1.TextMatrix(8, 23) <> "" Then
                Dim GF_VISI As Boolean
                GF_VISI = Gridfocus
                Gridfocus = True
                thisform.ChkArray(10).CheckState = CShort(msfg1.TextMatrix(8, 23))
                If thisform.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked And Trim(msfg1.TextMatrix(8, 22)) <> "" Then set_QRMPlist(msfg1.TextMatrix(8, 22))
                Gridfocus = GF_VISI
            Else
                thisform.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            Call frmmain.Quarter_chkboxVsblty()
            hide_unhide_customer_goods_list()
            Gridfocus = False
            ' Only year 2017 fills boxes 15 and the one indexed by WM_CLOSE.
            If Val(Mid(thisform.txtname(2).Text, 1, 4)) = "2017" Then
                thisform.txtname(15).Text = msfg1.TextMatrix(7, 26)
                thisform.txtname(WM_CLOSE).Text = msfg1.TextMatrix(7, 21)
            End If

            thisform.txtname(17).Text = msfg1.TextMatrix(7, 27)
            thisform.txtname(12).Text = msfg1.TextMatrix(0, 1)
            thisform.txtname(14).Text = msfg1.TextMatrix(0, 11)

        End If
        Gridfocus = bGridfocus
        Exit Sub
gridtoformerror:
        ' Only Gridfocus is restored on error; bAvoid_Name_Address keeps the value it had when the
        ' error occurred.
        Gridfocus = bGridfocus

        SpecialErrorMsgLog(Err.Description, "gridtoform", "residentailstatus:" & msfg1.TextMatrix(0, 15), msfg1, True, False, False, False, -1)
    End Sub
    Public Sub expandshrinkedcolumns(msfg1 As AxwingridCAERPV1.Axwingrid, row As Integer, col As Integer)
        ' procedure for expanding mask if shrinked

        Dim i, j As Integer
        On Error GoTo LocalErr

        ' Only a column that is visible but narrower than 75 triggers the restore, and columns
        ' after it that are at zero width stay hidden. For col 5 at width 40, the visible columns
        ' from 5 to the end get their widths back and lfcol becomes 3.
        If col > 1 And msfg1.ColWidth(col) < 75 And msfg1.ColWidth(col) > 0 Then
            For i = col To msfg1.Cols - 1
                If msfg1.ColWidth(i) > 0 Then Call expandshrinksetoriginal(msfg1, i)
            Next
            lfcol = col - 2
        End If
        If row > 1 And msfg1.RowHeight(row) < 75 And msfg1.RowHeight(row) > 0 Then
            For j = row To msfg1.Rows - 1
                ' Rows get the common rowheight value rather than a height of their own.
                If msfg1.RowHeight(j) > 0 Then msfg1.RowHeight(j) = rowheight
            Next
            tprow = row - 2
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & " expandshrinkedcolumns ", False, True)
    End Sub
    Public Sub expandshrinksetoriginal(msfg1 As AxwingridCAERPV1.Axwingrid, ByRef ecol As Integer)
        Dim m, Mprevious, lenmask, ptemp As Integer
        Dim temp As String

        On Error GoTo LocalErr
        'TelvaNix Box V2.0'S code
        If Trim(msfg1.TextMatrix(1, 31)) <> "-" And Trim(msfg1.TextMatrix(1, 31)) <> "" Then
            ' A leading backslash is added so every width, including the first, follows a
            ' backslash. For mask "100\200\300", temp is "\100\200\300" and lenmask is 12.
            Mprevious = 1 : temp = "\" & Trim(Trim(msfg1.TextMatrix(1, 31))) : lenmask = Len(temp) : ptemp = 1
            For m = Mprevious To lenmask
                Dim cfrom, cto, Mlength As Integer
                cfrom = InStr(m, temp, "\") + 1
                cto = InStr(cfrom, temp, "\")

                If cto = 0 Then
                    cto = lenmask + 1
                End If
                Mlength = Val(Trim(Mid(temp, cfrom, cto - cfrom)))
                If (ecol >= 30) Then
                    ' Columns from 30 up reuse the list from its start. Column 32 takes the 2nd
                    ' width and column 30 matches none.
                    If ecol - 30 = ptemp Then
                        msfg1.ColWidth(ecol) = Mlength
                        Exit For
                    End If
                Else
                    If ecol = ptemp Then
                        msfg1.ColWidth(ptemp) = Mlength
                        Exit For
                    End If
                End If
                If cto = 0 Then Exit Sub
                ' m is set just before the next backslash so the For step lands on it. In the
                ' example, segments start at m = 1, 5 and 9, giving 100, 200 and 300.
                Mprevious = cto - 1
                ptemp = ptemp + 1
                m = Mprevious
            Next
        End If

        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "expandshrinksetoriginal", False, True)
    End Sub

End Module
