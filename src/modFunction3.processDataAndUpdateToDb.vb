' Takes the rows held in a data grid, reshapes each one according to settings read from a second
' grid, and hands them to splitValuesAndInsertToEfilingTable for saving into a named MIS table.
' Row 1 of msfgSouce supplies pipe-separated column lists and colon-separated arguments. In
' msfGrid, the header row is the first row that contains any listed column name. Existing table
' rows for the PAN formed from usr_name are opened once into a client-side recordset and copied
' into a status grid. That same recordset is then reused for every data row. If the table is
' missing, the error handler creates it and retries once.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction3


	''' <summary>
	''' Row 1 of msfgSouce holds the settings, and msfGrid holds the data rows, which are edited in
	''' place. When msfgprocessingstatus1 is passed, it receives the table's existing rows.
	''' </summary>
	Public Sub processDataAndUpdateToDb(ByRef msfgSouce As AxwingridCAERPV1.Axwingrid, ByRef msfGrid As AxwingridCAERPV1.Axwingrid, ByVal sTableName As String, ByVal DigitalSignature_save As String, ByVal AssesseePAN As String, ByVal UFNKey As String, ByVal assesse_name As String, ByVal usr_name As String, Optional ByRef msfgprocessingstatus1 As AxwingridCAERPV1.Axwingrid = Nothing)
		' Statements carry line labels so that Erl in the handler can report which one failed.
		On Error GoTo Processing_Err
        Dim ack_No As String
        Dim AckCol As Integer
        Dim ackCellnoText, argcolVal, argcolText As String
        Dim arr_fontCol() As String
        Dim fontIdx As Integer
        Dim strCol, strManValue As String
        Dim arrFiledCol() As String
        Dim arrSignDate() As String
        Dim arr1() As String
        Dim dateIdx As Integer
        Dim dataStr As String
        Dim sign_col, formNoCol As Integer
        Dim DigitalCol, fromCellText As String
        Dim arrSignCol() As String
        Dim cnttoCellText, i, ackcolNo, argcolNum, fromCellCol, remAttribCol, toCellCol, j, i1 As Integer
        Dim strReplacFactor, sqlI, removeAttribText As String
        Dim rsACKProcessing1 As ADODB.Recordset
        Dim cmdPAN As ADODB.Command
        Dim signdate_idx As Integer
        Dim isReCheckMode As Boolean
        Dim colNum As Integer
        Dim DigitalColValname, toCellText As String
        Dim arr() As String
        Dim cntfromCellText As Integer
        Dim Employer_Name_save As String

        ' The five settings columns are looked up with getcolnum on row 0 of the settings grid,
        ' and their values are read from row 1.
        fromCellCol = getcolnum("fromCol", msfgSouce, 0, "", False)
        toCellCol = getcolnum("toCol", msfgSouce, 0, "", False)
        argcolNum = getcolnum("argument", msfgSouce, 0, "", False)
        remAttribCol = getcolnum("removeAttribute", msfgSouce, 0, "", False)
        ackcolNo = getcolnum("ACKcol", msfgSouce, 0, "", False)

        fromCellText = msfgSouce.TextMatrix(1, fromCellCol)
        toCellText = msfgSouce.TextMatrix(1, toCellCol)
        argcolText = msfgSouce.TextMatrix(1, argcolNum)
        removeAttribText = msfgSouce.TextMatrix(1, remAttribCol)
        ackCellnoText = msfgSouce.TextMatrix(1, ackcolNo)

        strReplacFactor = ""
        ' Both settings are pipe-separated lists read pairwise by position: entry j of fromCol
        ' names a data column or token, and entry j of toCol gives the value paired with it. An
        ' empty setting gives a count of -1, so the loops below don't run.
        arr = Split(toCellText, "|")
        If toCellText = "" Then cntfromCellText = -1 Else cntfromCellText = UBound(arr)
        arrSignCol = Split(fromCellText, "|")
        If fromCellText = "" Then cnttoCellText = -1 Else cnttoCellText = UBound(arrSignCol)

        AckCol = -1

        signdate_idx = -1

        ' Rows are scanned top-down for the first one holding any fromCol name. That row becomes
        ' signdate_idx, and every later column lookup searches it.
        For i = 0 To msfGrid.Rows - 1
            For j = 0 To cnttoCellText
                If getcolnum(arrSignCol(j), msfGrid, i, "", False) > 0 Then
                    signdate_idx = i
                    argcolVal = getArgColVal("digitalSign", argcolText)
                    If argcolVal <> "" Then
                        ' With Option Strict Off, header cell (0,1) is converted to a number. A
                        ' value of 10 gives 13 columns, and the DigitalSignature header goes in
                        ' column 12.
                        msfGrid.Cols = 2 + msfGrid.TextMatrix(0, 1) + 1
                        msfGrid.TextMatrix(i, (msfGrid.Cols - 1)) = "DigitalSignature"
                        sign_col = msfGrid.Cols - 1
                    End If
                    Exit For
                End If
            Next
            If signdate_idx > -1 Then
                ' The ACKcol setting names the acknowledgement column within the header row, and
                ' each row's cell in that column is passed to the insert routine.
                AckCol = getcolnum(ackCellnoText, msfGrid, signdate_idx, "", False)
                rsACKProcessing1 = New ADODB.Recordset
                ' The table name is bracketed, with any closing bracket doubled, while the PAN
                ' goes in as a parameter.
                sqlI = "select * from [" & Replace(sTableName, "]", "]]") & "] where [PAN]=?"
                cmdPAN = New ADODB.Command
                cmdPAN.ActiveConnection = ConCommonMIS
                cmdPAN.CommandText = sqlI
                ' usr_name is split 5-4-1 and uppercased, so "abcde1234f" becomes "ABCDE 1234 F".
                cmdPAN.Parameters.Append(cmdPAN.CreateParameter("PAN", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, UCase(Mid(usr_name, 1, 5) & " " & Mid(usr_name, 6, 4) & " " & Mid(usr_name, 10, 1))))
                rsACKProcessing1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The recordset is opened once here and reused for every data row below.
                rsACKProcessing1.Open(cmdPAN, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Exit For
            End If
        Next

        ' Without the caller's status grid, the rows are gathered in a hidden one of their own.
1:      If msfgprocessingstatus1 Is Nothing Then msfgprocessingstatus1 = New winhidegrid With {.Rows = 0, .Cols = rsACKProcessing1.Fields.Count}
        ' The first added row carries the field names; field 0 is skipped both here and in the
        ' data copy.
        msfgprocessingstatus1.AddItem("")
        For i = 1 To rsACKProcessing1.Fields.Count - 1
2:          msfgprocessingstatus1.TextMatrix(msfgprocessingstatus1.Rows - 1, i) = rsACKProcessing1.Fields(i).Name
        Next

12:     If rsACKProcessing1.EOF = False Then
            rsACKProcessing1.MoveFirst()

            While rsACKProcessing1.EOF = False
                msfgprocessingstatus1.AddItem("")
                For i = 1 To rsACKProcessing1.Fields.Count - 1
                    ' A null field leaves its cell empty instead of being assigned.
                    If (IsDBNull(rsACKProcessing1.Fields(i).Value) = False) Then
3:                      msfgprocessingstatus1.TextMatrix(msfgprocessingstatus1.Rows - 1, i) = rsACKProcessing1.Fields(i).Value
                    End If
                Next
                rsACKProcessing1.MoveNext()
            End While
        End If

4:      For i = msfGrid.Rows - 1 To signdate_idx + 1 Step -1
            ' Data rows are walked from the bottom up to the row just under the header, and both
            ' accumulators restart for each row.
            Employer_Name_save = ""
            dataStr = ""

            argcolVal = getArgColVal("digitalSign", argcolText)
            If argcolVal <> "" Then
                ' The digitalSign argument has the form source:target and is split at the first
                ' colon. If the source cell contains "&digiCheck=Y" in any case, the target cell
                ' is set to YES.
                DigitalCol = Mid(argcolVal, 1, InStr(1, argcolVal, ":") - 1)
                DigitalColValname = Mid(argcolVal, InStr(1, argcolVal, ":") + 1)
                If InStr(1, msfGrid.TextMatrix(i, getcolnum(DigitalCol, msfGrid, signdate_idx, "", False)), "&digiCheck=Y", vbTextCompare) > 0 Then
                    msfGrid.TextMatrix(i, getcolnum(DigitalColValname, msfGrid, signdate_idx, "", False)) = "YES"
                End If
            End If

            ' The DATE argument lists colon-separated column names whose cells are normalized in
            ' place through datevalidity.
            argcolVal = getArgColVal("DATE", argcolText)
            If argcolVal <> "" Then
                arr1 = Split(argcolVal, ":")
                If argcolVal = "" Then dateIdx = -1 Else dateIdx = UBound(arr1)

                For i1 = 0 To dateIdx
                    msfGrid.TextMatrix(i, getcolnum(arr1(i1), msfGrid, signdate_idx, "", False)) = datevalidity(Trim(msfGrid.TextMatrix(i, getcolnum(arr1(i1), msfGrid, signdate_idx, "", False))), 0, 0)
                Next
            End If

            ' The FONT argument names colon-separated columns whose cells have FONT markup
            ' stripped, while the A argument names a single column for A markup.
            argcolVal = getArgColVal("FONT", removeAttribText)
            If argcolVal <> "" Then
                arr_fontCol = Split(argcolVal, ":")
                If argcolVal = "" Then fontIdx = -1 Else fontIdx = UBound(arr_fontCol)

                For i1 = 0 To fontIdx
                    msfGrid.TextMatrix(i, getcolnum(arr_fontCol(i1), msfGrid, signdate_idx, "", False)) = removeHTMLAttributes(msfGrid.TextMatrix(i, getcolnum(arr_fontCol(i1), msfGrid, signdate_idx, "", False)), "FONT")
                Next
            End If

            argcolVal = getArgColVal("A", removeAttribText)
            If argcolVal <> "" Then
                msfGrid.TextMatrix(i, getcolnum(argcolVal, msfGrid, signdate_idx, "", False)) = removeHTMLAttributes(msfGrid.TextMatrix(i, getcolnum(argcolVal, msfGrid, signdate_idx, "", False)), "A")
            End If

5:          For i1 = 0 To cnttoCellText
                ' Each fromCol entry adds one "|"-prefixed piece, so the string starts with a
                ' separator. Tokens match by prefix, and @NAME is tested before @NA; otherwise
                ' @NAME entries would take the NA branch.
                If InStr(1, arrSignCol(i1), "@NAME", vbTextCompare) = 1 Then
                    Employer_Name_save = Employer_Name_save & "|" & assesse_name
                ElseIf InStr(1, arrSignCol(i1), "%PAN", vbTextCompare) = 1 Then
                    Employer_Name_save = Employer_Name_save & "|" & UCase(Mid(usr_name, 1, 5) & " " & Mid(usr_name, 6, 4) & " " & Mid(usr_name, 10, 1))
                ElseIf InStr(1, arrSignCol(i1), "@DATE", vbTextCompare) = 1 Then
                    Employer_Name_save = Employer_Name_save & "|" & VB6.Format(Today, "dd-mmm-yyyy")
                ElseIf InStr(1, arrSignCol(i1), "@NA", vbTextCompare) = 1 Then
                    Employer_Name_save = Employer_Name_save & "|NA"
                ElseIf UCase(Trim(arrSignCol(i1))) = "FILED BY" Then
                    colNum = getcolnum(arrSignCol(i1), msfGrid, signdate_idx, "", False)
                    If colNum > 0 Then
                        If UCase(Trim(msfGrid.TextMatrix(i, colNum))) <> UCase(Trim(usr_name)) Then
                            Employer_Name_save = Employer_Name_save & "|" & Trim(msfGrid.TextMatrix(i, colNum))
                        Else
                            Employer_Name_save = Employer_Name_save & "|"
                        End If
                    Else
                        Employer_Name_save = Employer_Name_save & "|"
                    End If
                ElseIf InStr(1, arrSignCol(i1), "@DIGITALSIGNATURE", vbTextCompare) = 1 Then
                    ' For a 15-character ack number, the ninth character (the first of the last
                    ' seven) decides the result: 1 gives Yes, 0 gives No, and anything else gives
                    ' blank.
                    ack_No = Trim(msfGrid.TextMatrix(i, getcolnum("Ack. No.", msfGrid, signdate_idx, "", False)))
                    If Len(Trim(ack_No)) = 15 Then
                        If Mid(Right(ack_No, 7), 1, 1) = "1" Then
                            Employer_Name_save = Employer_Name_save & "|Yes"
                        ElseIf Mid(Right(ack_No, 7), 1, 1) = "0" Then
                            Employer_Name_save = Employer_Name_save & "|No"
                        Else
                            Employer_Name_save = Employer_Name_save & "|"
                        End If
                    Else
                        Employer_Name_save = Employer_Name_save & "|"
                    End If
                ElseIf InStr(1, arrSignCol(i1), "ITR/FORM", vbTextCompare) = 1 Then
                    ' If getcolnum returns -1 for the entry, the column named Form is used
                    ' instead.
                    formNoCol = CShort(Trim(getcolnum(arrSignCol(i1), msfGrid, signdate_idx, "", False)))
                    If Trim(formNoCol) = "-1" Then
                        Employer_Name_save = Employer_Name_save & "|" & Trim(msfGrid.TextMatrix(i, getcolnum("Form", msfGrid, signdate_idx, "", False)))
                    Else
                        Employer_Name_save = Employer_Name_save & "|" & Trim(msfGrid.TextMatrix(i, formNoCol))
                    End If
                Else
                    ' Any other entry is taken as a column name in the header row, and the current
                    ' row's trimmed cell is used.
                    Employer_Name_save = Employer_Name_save & "|" & Trim(msfGrid.TextMatrix(i, getcolnum(arrSignCol(i1), msfGrid, signdate_idx, "", False)))
                End If

6:              If InStr(1, arr(i1), "?") > 0 Then
                    ' A toCol entry of the form col=value?then:else is conditional. For example,
                    ' "Status=Y?Done:Pending" appends Done when the Status cell equals Y (trimmed,
                    ' case-insensitive) and Pending otherwise.
                    argcolVal = Mid(arr(i1), 1, InStr(1, arr(i1), "?") - 1)
                    strCol = Mid(argcolVal, 1, InStr(1, argcolVal, "=") - 1)
                    strManValue = Mid(argcolVal, InStr(1, argcolVal, "=") + 1)
                    If UCase(Trim(msfGrid.TextMatrix(i, getcolnum(strCol, msfGrid, signdate_idx, "", False)))) = UCase(Trim(strManValue)) Then
                        dataStr = dataStr & "|" & Mid(arr(i1), InStr(1, arr(i1), "?") + 1, InStr(1, arr(i1), ":") - InStr(1, arr(i1), "?") - 1)
                    Else
                        dataStr = dataStr & "|" & Mid(arr(i1), InStr(1, arr(i1), ":") + 1)
                    End If
                Else
                    ' Entries without a ? are appended unchanged.
                    dataStr = dataStr & "|" & arr(i1)
                End If
            Next

            'Check condition if record exists else insert into database
8:          splitValuesAndInsertToEfilingTable(dataStr, Employer_Name_save, rsACKProcessing1, msfGrid.TextMatrix(i, AckCol), strReplacFactor, sTableName, msfgprocessingstatus1)

            ' Row 1 is reached last because the loop runs downward. Only there, a 15-character ack
            ' number whose filing date matches today's date is copied to frmmain.msfg1 and saved
            ' through save_uploaddetailsinfile. The date is compared as dd-mmm-yyyy text.
            If i = 1 Then
9:              ack_No = Trim(msfGrid.TextMatrix(i, getcolnum("Ack. No.", msfGrid, signdate_idx, "", False)))
                If Len(Trim(ack_No)) = 15 Then
                    If datevalidity(Trim(msfGrid.TextMatrix(i, getcolnum("Filing Date", msfGrid, signdate_idx, "", False))), 0, 0) = VB6.Format(Today, "dd-mmm-yyyy") Then
                        frmmain.msfg1.TextMatrix(1, 26) = Trim(ack_No)
                        save_uploaddetailsinfile(Trim(ack_No), "", False)
                        DigitalSignature_save = ""
                    End If
                End If
            End If
        Next
        DigitalSignature_save = ""

11:     rsACKProcessing1.Close()
        ' This is reached only on a normal finish; the error path closes the recordset through
        ' close_recordsetcommon instead.
        rsACKProcessing1 = Nothing

        Erase arrFiledCol
        Erase arr_fontCol
        Erase arr
        Erase arr1
        Erase arrSignDate
        Erase arrSignCol
        Exit Sub
Processing_Err:
        ' This error number, paired with a missing-table message, makes the handler create the
        ' table and reopen the connection. The invalid object name text counts only when bit 1 of
        ' DatabaseType is set. isReCheckMode allows this once, so a second failure is logged
        ' instead of looping.
        If Err.Number = -2147217865 And isReCheckMode = False Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or (InStr(1, UCase(Err.Description), "INVALID OBJECT NAME") > 0 And (DatabaseType And 1) = 1) Then

                createFilesForEfilingProcessingStatusCheck(Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString, "efiling", sTableName, AssYear)
                ConCommonMIS.Close()
                ConCommonMIS.Open()
                ' The table creation is recorded in the update log only when bit 1 of DatabaseType
                ' is clear.
                If (DatabaseType And 1) <> 1 Then
                    SaveMisUpdationINUpdationLog(sTableName, "", "CreateEfilingTable", "", False, False)
                End If
                isReCheckMode = True
                ' Resume re-runs the statement that raised the error, now against the newly
                ' created table.
                Resume
            End If
        End If
        ' Any other error is logged with Erl, the last line label passed, and the recordset is
        ' closed before the sub exits.
        Call msglog(Err.Description & " " & Erl() & Space(10) & "FrmEret_processDataAndUpdateToDb", False, True)
        Call close_recordsetcommon(rsACKProcessing1, 0, 0, True)
        Exit Sub
	End Sub

End Module
