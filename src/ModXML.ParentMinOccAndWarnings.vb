' Edits an Axwingrid whose rows hold one XML line each in column 7, and handles saving and the
' error/warning display around it. DuplicateGridRows copies a block of rows. ParentMinOccDelete
' walks an element's rows and recurses into nested groups, dropping leaves and whole groups whose
' values are empty or zero and whose flag columns 4 and 19 allow removal. When GST_Software or
' json is 1, rows are appended and repositioned or marked "$DEL$" in column 0 instead of being
' inserted or removed in place. cDialogSave builds a sanitised save path, and the last two
' routines lay out the error/warning buttons and the warnings view.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module ModXML
    '----------------------------------------------------------------------------
    'Procedure       : DuplicateGridRows
    'Description     : Duplicate Grid Rows
    '
    'Called From     : cmdadd_Click
    'Calls to        :
    '
    'Input Params    : msfgxml (msfGrid), StartRow, endrow, copyAt (Integer)
    ' -- StartRow - indicates the starting row to be copied
    ' -- End Row - indicates the last row to be copied
    ' -- copyAt - indicates the row to which new row to be added
    'Output Params   : None
    '----------------------------------------------------------------------------
    Private Function DuplicateGridRows(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef StartRow As Integer, ByRef EndRow As Integer, ByRef CopyAt As Integer, Optional ByVal json As Byte = 0, Optional ByRef error_desc As String = "") As Integer
        On Error GoTo errHandler
        Dim Counter As Integer
        Dim count As Integer
        Dim i As Integer
        Dim j As Integer
        Dim GridText As String
        Dim ColCounter As Integer
        Dim TotColsCount As Integer
        Dim TotRowsCount As Integer
        Dim bSchemaElement As Boolean
        Dim Rows As Integer

        ' A target past the end is clamped to the last row, e.g. CopyAt 15 on a 10-row grid
        ' becomes 9.
        If CopyAt > msfgxml.Rows - 1 Then CopyAt = msfgxml.Rows - 1

        TotColsCount = msfgxml.Cols
        ' In this mode copies are appended below the last row and then moved up to CopyAt, rather
        ' than inserted one by one with AddItem.
        If (GST_Software = 1) Or (json = 1) Then
            Rows = EndRow - StartRow + 1
            TotRowsCount = msfgxml.Rows
            ' The grid grows once by the block size, e.g. StartRow 5 and EndRow 7 give Rows 3, so
            ' a 20-row grid becomes 23 and the copies land in rows 20 to 22.
            msfgxml.Rows = TotRowsCount + Rows

            For i = StartRow To EndRow
                For j = 0 To TotColsCount - 1
                    GridText = msfgxml.get_TextMatrix(i, j)
                    ' Empty cells are written as "-", except in the last column, the
                    ' third-from-last column and column 24, which are copied exactly as they are.
                    If Not (j = TotColsCount - 1 Or j = TotColsCount - 3) And Not (j = 24) Then
                        msfgxml.set_TextMatrix(TotRowsCount, j, VB.IIf(GridText = "", "-", GridText))
                    Else
                        msfgxml.set_TextMatrix(TotRowsCount, j, GridText)
                    End If
                Next
                TotRowsCount = TotRowsCount + 1
            Next i

            'nos starts here
            TotRowsCount = TotRowsCount - 1
            ' Each pass moves the row currently at the bottom index to CopyAt, with the copy of
            ' EndRow moved first, so the appended block is relocated to start at CopyAt.
            For i = TotRowsCount To (TotRowsCount - Rows + 1) Step -1
                Call msfgxml.set_RowPosition(TotRowsCount, CopyAt)
            Next i

            'increment copyat
            CopyAt = CopyAt + Rows
            ' CopyAt is ByRef, so the caller gets the row just after the block; the return value
            ' is the number of rows copied.
            DuplicateGridRows = Rows
            Exit Function
        End If

        ' Each source row in StartRow to EndRow gets a blank row inserted at CopyAt, which is
        ' filled column by column; CopyAt then advances so the next copy goes below it.
        For i = 0 To msfgxml.Rows - 1
            If i >= StartRow And i <= EndRow Then
                Call msfgxml.AddItem("", CopyAt)
                bSchemaElement = False
                j = 0
                For ColCounter = 0 To TotColsCount - 1
                    ' The same "-" rule for empty cells applies here, but column 24 is not exempt
                    ' in this path.
                    If Not (ColCounter = TotColsCount - 1 Or ColCounter = TotColsCount - 3) Then
                        Call msfgxml.set_TextMatrix(CopyAt, ColCounter, VB.IIf(msfgxml.get_TextMatrix(i, ColCounter) = "", "-", msfgxml.get_TextMatrix(i, ColCounter)))
                    Else
                        Call msfgxml.set_TextMatrix(CopyAt, ColCounter, msfgxml.get_TextMatrix(i, ColCounter))
                    End If
                Next ColCounter
                count = count + 1

                CopyAt = CopyAt + 1
            End If
        Next i

        DuplicateGridRows = count
        Exit Function
errHandler:
        ' On any error the description goes to error_desc and the log, and the function returns 0.
        error_desc = Err.Description + Space(10) + "DuplicateGridRows"
        modFunction.msglog(Err.Description + Space(10) + "DuplicateGridRows", False, True)
    End Function

    '----------------------------------------------------------------------------
    'Procedure       : ParentMinOccDelete
    'Description     : Parent MinOcc Delete
    '
    'Called From     : cmdadd_Click, DelXMLRows
    'Calls to        : None
    '
    'Input Params    : msfgxml (msfGrid), Ele (String), StartRow (Integer), Rows (Integer)
    'Output Params   : Def_del (Boolean), z (Integer)
    '----------------------------------------------------------------------------
    Public Function ParentMinOccDelete(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByVal Ele As String, ByRef StartRow As Integer, ByRef rows As Integer, Optional ByRef z As Integer = 0, Optional ByRef DefDel As Boolean = False, Optional ByRef Specialxmlflag As Byte = 0, Optional ByVal json As Byte = 0) As Boolean
        On Error GoTo errHandler
        Dim i As Integer
        Dim flag As Boolean
        Dim scount As Integer
        Dim element As String
        Dim ActualElement As String
        Dim TemStr As String
        Dim tmp_i As Integer
        Dim irow As Integer
        Dim SaveI As Integer
        Dim shDummy As Boolean
        Dim DefaultZero As Boolean
        Dim DefaultVal As String
        Dim GridText As String
        Dim rc As Boolean
        Dim fName As String
        Dim SILine As String
        Dim SO As Object

        ' The result starts True and becomes False once a row that must stay is found, which tells
        ' the caller to keep the enclosing parent.
        ParentMinOccDelete = True
        i = StartRow
        DefaultVal = "?"
        Do While i < rows
            If i >= StartRow Then
parentdel1:
                ' The scan ends at the first row holding the closing tag of Ele, which is the end
                ' of the group in a recursive call.
                If VB.InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), UCase("</" & Ele & ">")) > 0 Then Exit Do
                SILine = Trim(msfgxml.get_TextMatrix(i, 7))
                ' The tag name is the text between the first character and the first ">", e.g.
                ' "<Amt>0</Amt>" gives "Amt" and "</Grp>" gives "/Grp".
                element = Trim(Mid(SILine, 2, VB.InStr(1, SILine, ">") - 2))

                ' With these flags an opening tag may carry attributes: ActualElement keeps the
                ' full tag text for the opening match, while element is cut at the first space for
                ' the closing match, e.g. "Item id=1" gives element "Item".
                If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                    'If the element starts with "/" then it is a ending element
                    If Mid(element, 1, 1) = "/" Then       'sub element end
                        element = Mid(element, 2)
                        ActualElement = element
                    Else                                       ' sub element start
                        ActualElement = element
                        If InStr(1, element, Chr(32)) > 0 Then element = Mid(element, 1, InStr(1, element, Chr(32)) - 1)
                    End If
                Else
                    If Mid(element, 1, 1) = "/" Then
                        'If the element starts with "/" then it is a ending element
                        element = Mid(element, 2)
                    End If
                    ActualElement = element
                End If

                ' Opening and closing tags on the same row mean a leaf with a value.
                If InStr(1, UCase(SILine), UCase("<" & ActualElement & ">")) > 0 And InStr(1, UCase(SILine), UCase("</" & element & ">")) > 0 Then
                    ' The value lies between the first ">" and the first "</"; for "<Amt>0</Amt>",
                    ' ">" is at 5 and "</" at 7, so Mid(SILine, 6, 1) = "0".
                    TemStr = Mid(SILine, InStr(1, SILine, ">") + 1, InStr(1, SILine, "</") - 2 - InStr(1, SILine, ">") + 1)
                    ' A value counts as default when it is blank, "0", only zeros around one dot
                    ' (e.g. "0.00" becomes "."), or equal to column 8.
                    If Trim(TemStr) = "" Or Trim(TemStr) = "0" Or VB.Replace(Trim(TemStr), "0", "", 1) = "." Or TemStr = msfgxml.get_TextMatrix(i, 8) Then
                        DefaultZero = True
                    Else
                        DefaultZero = False
                    End If

                    If DefaultZero = True Then
                        GridText = msfgxml.get_TextMatrix(i, 27)
                        ' A row may be removed only if column 4 lacks "/RM/" (case-insensitive)
                        ' and either column 19 is "0" or column 4 contains "0".
                        If InStr(1, msfgxml.get_TextMatrix(i, 4), "/RM/", vbTextCompare) = 0 And (msfgxml.get_TextMatrix(i, 19) = "0" Or InStr(1, msfgxml.get_TextMatrix(i, 4), "0", vbBinaryCompare) > 0) Then
                            If (GST_Software = 1) Or (json = 1) Then
                                msfgxml.set_TextMatrix(i, 0, "$DEL$")
                            Else
                                ' After a removal both rows and i are decremented, so the i + 1 at
                                ' the loop end revisits the row that moved into this index.
                                Call msfgxml.RemoveItem(i)
                                rows = rows - 1
                                i = i - 1
                            End If
                        Else
                            flag = False
                            ' A default value that cannot be removed raises DefDel, which lets the
                            ' caller drop the whole enclosing group instead.
                            DefDel = True
                        End If
                    Else
                        ' A real value keeps the parent unless column 4 contains "X".
                        If InStr(1, UCase(msfgxml.get_TextMatrix(i, 4)), "X") <= 0 Then
                            flag = False
                            ParentMinOccDelete = False
                        End If

                    End If
                ElseIf InStr(1, UCase(SILine), UCase("<" & ActualElement & ">")) > 0 And InStr(1, UCase(SILine), UCase("</" & element & ">")) <= 0 Then
parentdel2:
                    ' An opening tag with no closing tag on the same row starts a nested group.
                    ' Its children are checked recursively from the next row; rows and z are
                    ' shared by reference, and irow comes back as the row where the child scan
                    ' stopped.
                    irow = i + 1

                    DefDel = False

                    If ParentMinOccDelete(msfgxml, element, irow, rows, z, DefDel, Specialxmlflag, json) Then
                        If DefDel Then
                            ' The parent row must pass the same column 4/19 test before its whole
                            ' block is removed.
                            If InStr(1, msfgxml.get_TextMatrix(i, 4), "/RM/", vbTextCompare) = 0 And (msfgxml.get_TextMatrix(i, 19) = "0" Or InStr(1, msfgxml.get_TextMatrix(i, 4), "0", vbBinaryCompare) > 0) Then
                                SaveI = i
                                shDummy = False

                                ' Here rows are removed from the group's opening row up to and
                                ' including its closing row, and i is stepped back so scanning
                                ' resumes at the row that follows.
                                If (GST_Software = 0) And Not (json = 1) Then
parentdel3:
                                    If Not shDummy Then

                                        Do While InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), "</" & UCase(element) & ">") <= 0
                                            If (GST_Software = 1) Or (json = 1) Then
                                                msfgxml.set_TextMatrix(i, 0, "$DEL$")
                                                i = i + 1
                                            Else
                                                msfgxml.RemoveItem(i)
                                                rows = rows - 1
                                            End If
                                        Loop

                                        If InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), "</" & UCase(element) & ">") > 0 Then
                                            If (GST_Software = 1) Or (json = 1) Then
                                                msfgxml.set_TextMatrix(i, 0, "$DEL$")
                                                i = i + 1
                                            Else
                                                msfgxml.RemoveItem(i)
                                                rows = rows - 1
                                            End If
                                        End If

                                        i = i - 1
                                    End If
                                Else
                                    shDummy = False
                                    ' scount tracks nesting of same-named groups so an inner
                                    ' closing tag does not end the block. For "<G>", "<G>",
                                    ' "</G>", "</G>": scount is 1, then 2; at row 2 it is still 2,
                                    ' so the loop enters and drops it to 1; row 3 then exits and
                                    ' is marked below.
                                    scount = 0
                                    scount = 0
parentdel4:
                                    If Not shDummy Then

                                        Do While InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), "</" & UCase(element) & ">") <= 0 Or scount > 1


                                            If UCase(Trim(msfgxml.get_TextMatrix(i, 7))) = "<" & UCase(element) & ">" Then
                                                scount = scount + 1
                                            End If

                                            If InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), "</" & UCase(element) & ">") > 0 Then
                                                scount = scount - 1
                                            End If

                                            If (GST_Software = 1) Or (json = 1) Then
                                                msfgxml.set_TextMatrix(i, 0, "$DEL$")
                                                i = i + 1
                                            Else
                                                msfgxml.RemoveItem(i)
                                                rows = rows - 1
                                            End If
parentdel5:
                                        Loop


                                        If InStr(1, UCase(Trim(msfgxml.get_TextMatrix(i, 7))), "</" & UCase(element) & ">") > 0 Then
                                            If (GST_Software = 1) Or (json = 1) Then
                                                msfgxml.set_TextMatrix(i, 0, "$DEL$")
                                                i = i + 1
                                            Else
                                                msfgxml.RemoveItem(i)
                                                rows = rows - 1
                                            End If
                                        End If

                                        ' i now points past the closing row; stepping back makes
                                        ' the loop-end increment land just after the block.
                                        i = i - 1
                                    End If
                                End If
                            Else
                                flag = False
                                ' The parent cannot be removed, so the result is False and
                                ' scanning resumes at the child's stop row. The row count is
                                ' re-read because the child calls may have changed the grid.
                                ParentMinOccDelete = False
                                i = irow
                                rows = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                            End If

                        Else
                            flag = False
                            ' Children passed but none raised DefDel, so the group is kept and
                            ' skipped as a whole.
                            i = irow
                        End If
                    Else
                        flag = False
                        ' A child returned False, so the parent is kept; this call reports False
                        ' only if DefDel had also been raised.
                        If DefDel Then ParentMinOccDelete = False
                        i = irow
                    End If
                End If
            End If
            i = i + 1

            ' Every 50 rows the progress bar at index 2 advances by 100, resetting to 0 first when
            ' it is at maximum. z holds the last 50-row bucket across recursive calls, e.g. i =
            ' 100 with z = 1 advances the bar and sets z to 2.
            If Int(i / 50) > z Then
                If frmReport.pbar_frm1.Item(2).Value < frmReport.pbar_frm1.Item(2).Maximum Then
                    'Do Nothing
                Else
                    frmReport.pbar_frm1.Item(2).Value = 0
                End If
                frmReport.pbar_frm1.Item(2).Value = frmReport.pbar_frm1.Item(2).Value + 100
                z = Int(i / 50)
            End If
            '-----------progress bar---------
            If i >= rows Then Exit Do
        Loop

        If flag = True Then ParentMinOccDelete = True

        ' StartRow is returned ByRef as the row where the scan stopped, which a recursive caller
        ' receives as irow.
        StartRow = i

        Exit Function
errHandler:
        modFunction.msglog(Err.Description + Space(10) + "GroupMinOccDelete", False, True)
        ' Errors are logged and treated as a pass, so the caller sees True.
        ParentMinOccDelete = True
    End Function

    '----------------------------------------------------------------------------
    'Procedure       : cDialogSave
    'Description     : Common Dialog for Box - also Fills the requirement of FP Common Dialog Box
    '
    'Called From     : sbWriteuptoGI001E, sbWriteuptoFormIT35, sbWriteuptoFORMVAT47, sbWriteuptoFORMCST, sbWriteuptoFORMBST, sbWriteuptoFORMITR, Profiles
    'Calls to        : None
    '
    'Input Params    : Filename (String), FileType (String), Extn (String), defFile (String)
    'Output Params   : filePath (String)
    '----------------------------------------------------------------------------
    Sub cDialogSave(ByVal strFilter As String, ByRef File_Path As String, ByVal Extn As String, ByRef DefFile As String)
        On Error GoTo Errorhandler
        Dim SingleFileName As String
        Dim i As Integer
        Dim temp As String
        Dim TmpStr As String
        Dim ret As DialogResult
        Dim objfso As Scripting.FileSystemObject
        Dim NotDirty As Boolean 'If Filename does not contain any limiters then NotDirty = true

        Dim ParentFolderName As String
        Dim PrefFileName As String
        PrefFileName = ""
        objfso = New Scripting.FileSystemObject
        NotDirty = False
        SingleFileName = ""
        frmmain.CommonDialog1Save.Filter = strFilter
        ' The dialog opens in File_Path with the DefFile text removed, preselecting only the
        ' file-name part of DefFile.
        frmmain.CommonDialog1Save.InitialDirectory = Replace(File_Path, DefFile, "")
        frmmain.CommonDialog1Save.FileName = objfso.GetFileName(DefFile)
        frmmain.CommonDialog1Save.OverwritePrompt = False
        Dim sDefaultFileSave As String

        ' When AUTOMATIC_SAVE is "NO" the user picks the file; otherwise the name comes from
        ' DefFile and the folder from the incoming File_Path, with no dialog.
        sDefaultFileSave = GetCurSetting(frmmain.MsfgInter.Item(0), "AUTOMATIC_SAVE", 0, False, "", False)

        If UCase(Trim(sDefaultFileSave)) = "NO" Then
            ret = frmmain.CommonDialog1Save.ShowDialog(frmmain)
            ' An empty File_Path is how a cancel is reported to the caller.
            If ret = Windows.Forms.DialogResult.Cancel Then
                File_Path = ""
                Exit Sub
            End If
            SingleFileName = objfso.GetFileName(frmmain.CommonDialog1Save.FileName)
            File_Path = ""
            ' The last four characters are dropped as the extension, and only characters matching
            ' the pattern class (letters, digits, underscore and comma) are kept, e.g. "My
            ' Return-1.xml" becomes "MyReturn1".
            For i = 1 To Len(SingleFileName) - 4
                If Mid(SingleFileName, i, 1) Like "[A-Z,a-z,0-9,_]" Then
                    PrefFileName = PrefFileName & Mid(SingleFileName, i, 1)
                End If
            Next
            ParentFolderName = objfso.GetParentFolderName(frmmain.CommonDialog1Save.FileName)
        Else
            For i = 1 To Len(DefFile) - 4
                If Mid(DefFile, i, 1) Like "[A-Z,a-z,0-9,_]" Then
                    PrefFileName = PrefFileName & Mid(DefFile, i, 1)
                End If
            Next
            ParentFolderName = objfso.GetParentFolderName(File_Path)
            File_Path = ""
        End If


        'Filepath Changed to Original Path
        If (GST_Software = 1) Then
            Call ModFilter.checkAndChange_Curdir()
        End If

        ' Name plus extension is capped at 64 characters by cutting the name, e.g. a ".xml"
        ' extension leaves at most 60 name characters.
        If Len(PrefFileName & Extn) > 64 Then
            'Scenario Name Length changed to 64
            PrefFileName = Mid(PrefFileName, 1, 64 - Len(Extn))
        End If
        File_Path = objfso.BuildPath(ParentFolderName, PrefFileName & Extn)

        If File_Path = "" Then Exit Sub
        ' Extn is appended only if the path does not already end with it, compared without regard
        ' to case.
        If UCase(Mid(File_Path, Len(File_Path) - Len(Extn) + 1)) <> UCase(Extn) Then File_Path = File_Path & Extn Else File_Path = File_Path


        objfso = Nothing
        Exit Sub
Errorhandler:
        ' A cancelled dialog that raised an error still returns an empty path; any other error is
        ' logged.
        If ret = Windows.Forms.DialogResult.Cancel Then
            File_Path = ""
            Exit Sub
        End If
        modFunction.msglog(Err.Description + Space(10) + "AddExtensionIfNot", False, True)
    End Sub

    'Procedure       : showErrorWarnings
    'Description     : Generate Button Click displays error / warinings if any in the msfgWarning grid on the left pane
    '
    'Called From     : cmdproc_click
    'Calls to        : CheckUnCheckAll(msfgWarning,1), printWarnings(msfgWarning,False)
    '
    'Output Params   : None

    Private Sub showErrorWarnings(Optional ByRef error_desc As String = "")
        Dim CurLnkNum As String
        CurLnkNum = ""
        Dim btnSpace As Integer
        On Error GoTo errhandler
        ' btnSpace is the form width in twips divided by 15, used as the gap between the two
        ' buttons.
        btnSpace = VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(1).FindForm.Width) / 15
        frmmain.lblErrWarningButton(0).Visible = True
        ' A lone button 0 is centred; otherwise the pair plus the gap is centred, and button 1 is
        ' placed 300 twips right of button 0's right edge.
        If frmmain.lblErrWarningButton(1).Visible = False Then
            frmmain.lblErrWarningButton(0).Left = CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).FindForm.Width) - VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).Width)) / 2))
        Else
            frmmain.lblErrWarningButton(0).Left = CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).FindForm.Width) - (VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).Width) + VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(1).Width) + btnSpace)) / 2))
            frmmain.lblErrWarningButton(1).Left = CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).Left)) + VB6.PixelsToTwipsX(frmmain.lblErrWarningButton(0).Width) + 300))
        End If
        'In Cascade Sheet display Error List Grid instead of Warnings List Grid
        'Suppose Cascade mode is there, even then if there are warnings only, then display Warnings list grid
        If showWarnings(frmmain.msfgWarning, True, "", False) = False Then
            ' When showWarnings returns False, button 0's click handler runs as if clicked, and
            ' the ErrLnk counter is read from the user-info grid.
            Call frmmain.lblErrWarningButton_Click(frmmain.lblErrWarningButton.Item(0), New System.EventArgs())
            Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "ErrLnk", CurLnkNum, "", Nothing)
            'Error Grid is displayed even while opening forms
            If Val(CurLnkNum) < 3 Then
                'On opening, if no. of error = 0 then don't increase errlink in save file(MDIItx.msfg_userinfo)
                If UCase(Trim(CurActiveForm)) <> "FRMFORMS" And UCase(Trim(CurActiveForm)) <> "FRMFBT" Then
                    ' The counter is raised and saved only while it is below 3 and the active form
                    ' is neither FRMFORMS nor FRMFBT, so message 662 appears at most three times
                    ' (counter values 0, 1, 2).
                    CurLnkNum = Val(CurLnkNum) + 1
                    Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "ErrLnk", CurLnkNum, "", Nothing, False, False, False)
                    Dim bForceRedraw As Boolean, msg As String
                    ' Redraw is switched on while the message shows so the grid paints, then
                    ' restored to its earlier state.
                    bForceRedraw = frmmain.msfgxml.Redraw
                    frmmain.msfgxml.Redraw = True
                    MsgWelrezo("662", "", "", "") 'NO error
                    frmmain.msfgxml.Redraw = bForceRedraw
                End If
            End If
        End If
        frmmain.cmdProc.Text = "Generate e-Return"
        Exit Sub
errhandler:
        error_desc = Err.Description + Space(10) + "showErrorWarnings"
        modFunction.msglog(Err.Description + Space(10) + "showErrorWarnings", False, True)
    End Sub
    Private Function showWarningsOnly() As Boolean
        Dim bForceRedraw As Boolean
        On Error GoTo errhandler
        Dim SPROW As Boolean
        ' Only when showWarnings returns True is the view changed: the cursor and button caption
        ' are reset, height 0 is set for row index -1, and row 0 gets the primary screen height in
        ' twips.
        If showWarnings(frmmain.msfgWarning, False, "", False) = True Then
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
            frmmain.cmdProc.Text = "Generate e-Return"
            bForceRedraw = frmmain.msfgxml.Redraw
            frmmain.msfgxml.Redraw = False
            frmmain.msfgxml.set_RowHeight(-1, 0)
            frmmain.msfgxml.set_RowHeight(0, VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height))
            frmmain.msfgxml.Redraw = bForceRedraw
            ' The function returns True only in this case; a False result from showWarnings leaves
            ' the default False.
            showWarningsOnly = True
        End If
        Exit Function
errhandler:
        modFunction.msglog(Err.Description + Space(10) + "showWarningsOnly", False, True)
        showWarningsOnly = False
    End Function

End Module
