' Maps label alignment and shortcut text onto WinForms values, finds menu items by tag, and checks
' whether a grid row holds any input. It also builds and reads shared lookup dictionaries.
' XMLCodeDictnry and XMLListDictnry are filled from the XML_converter table by
' AddXMLConverterCodeToDictnry and then queried by readXMLCodeDictnry and readXMLListDictnry.
' msfgformsDictnry maps grid labels to row numbers; AddmsfgformsToDictnry must build it before
' readmsfgformsDictnry or single-row adds can use it. VC_DeleteNARowsFromMIS_1314 may copy the MIS
' database file as a backup before deleting its 2013-2014 rows.
Imports AxwingridCAERPV1
Imports wingridCAERPV1
Imports ADODB
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.Win32
Imports System.IO
Imports System.ServiceModel
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3
    ''' <summary>
    ''' All nine ContentAlignment values are covered: the top, middle and bottom variants of each
    ''' column map to the same horizontal alignment, so the vertical part is dropped.
    ''' </summary>
    Public Function label_to_textbox_alignment_convertion(ByVal lbl1 As Label) As HorizontalAlignment
        On Error GoTo ErrHandler

        Select Case lbl1.TextAlign

            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                label_to_textbox_alignment_convertion = HorizontalAlignment.Center
                Exit Function
            Case ContentAlignment.MiddleLeft, ContentAlignment.TopLeft, ContentAlignment.BottomLeft
                label_to_textbox_alignment_convertion = HorizontalAlignment.Left
                Exit Function
            Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
                '   Text is aligned toward the right.
                label_to_textbox_alignment_convertion = HorizontalAlignment.Right
                Exit Function
        End Select

        Exit Function
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "label_to_textbox_alignment_convertion", False, True)
    End Function
    ''' <summary>
    ''' Matching is exact and case-sensitive on the string. Unlisted text leaves the return at the
    ''' default Keys value, Keys.None. Ctrl combinations are built by OR-ing the Control modifier
    ''' flag with the letter key.
    ''' </summary>
    Private Function retShortcutkey(ByVal Shortcutkeystring As String) As Keys
        Try
            Select Case Shortcutkeystring
                Case "F5"
                    retShortcutkey = System.Windows.Forms.Keys.F5
                Case "Ctrl+N"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N
                Case "Ctrl+F"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F
                Case "Ctrl+O"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O

                Case "Ctrl+S"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S
                Case "Ctrl+P"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P
                Case "Ctrl+W"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W
                Case "Ctrl+P"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P
                Case "Ctrl+E"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E
                Case "F9"
                    retShortcutkey = System.Windows.Forms.Keys.F9
                Case "F8"
                    retShortcutkey = System.Windows.Forms.Keys.F8
                Case "Ctrl+R"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R

                Case "Ctrl+X"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X
                Case "Ctrl+C"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C
                Case "Ctrl+V"
                    retShortcutkey = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V

                Case "F7"
                    retShortcutkey = System.Windows.Forms.Keys.F7
                Case "F6"
                    retShortcutkey = System.Windows.Forms.Keys.F6
                Case "F3"
                    retShortcutkey = System.Windows.Forms.Keys.F3
                Case "F1"
                    retShortcutkey = System.Windows.Forms.Keys.F1
            End Select
        Catch ex As Exception
            msglog(Err.Description & space(TokenStatistics) & "retShortcutkey", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Only the direct DropDownItems of mnu are searched, not nested submenus. The first item whose
    ''' Tag equals strtag is returned; with no match the result stays Nothing. mnu is late-bound, so
    ''' it must expose DropDownItems.
    ''' </summary>
    Public Function return_mnuobject(ByVal strtag As String, ByVal mnu As System.Object) As Object
        Try
            Dim iCount As Integer
            Dim TmpObj As Object = Nothing
            Dim MnuCnt As Int32

            MnuCnt = mnu.DropDownItems.Count - 1
            For iCount = 0 To MnuCnt
                If mnu.DropDownItems(iCount).Tag = strtag Then
                    return_mnuobject = mnu.DropDownItems(iCount)
                    Exit For
                End If
            Next
        Catch ex As Exception
            msglog(Err.Description & space(TokenStatistics) & "return_mnuobject", False, True)
        End Try
    End Function
    ''' <summary>
    ''' The cell at column TokenRestrictedSids of row rw holds a comma-separated list of column
    ''' numbers. Each listed column except column 1 is checked, and True comes back at the first
    ''' non-blank one. If all are blank, the default False is returned.
    ''' </summary>
    Public Function isRowhasinput_readall(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer) As Boolean

        On Error GoTo ErrHandler
        Dim rstr As String
        Dim colno As Integer
        rstr = Trim(msfg1.TextMatrix(rw, TokenRestrictedSids))
        ' The trailing comma lets the loop treat the last entry like the others. For example, "2,
        ' 5" becomes "2, 5,", which yields columns 2 and then 5, after which the remainder is
        ' empty and the loop ends.
        rstr = rstr & ","
        Do Until InStr(1, rstr, ",") <= 0
            ' Val of a blank entry gives 0, so an empty list still checks column 0 once.
            colno = Val(Trim(Mid(rstr, 1, InStr(1, rstr, ",") - 1)))
            If colno <> 1 Then
                If Trim(msfg1.TextMatrix(rw, colno)) <> "" Then
                    Return True
                End If
            End If

            rstr = Mid(rstr, InStr(1, rstr, ",") + 1)
        Loop

        Exit Function
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "isRowhasinput_readall", False, True)

    End Function
    Public Sub AddXMLConverterCodeToDictnry()
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim tmpstr As String
        Dim rs As New Recordset
        Dim ubnd As Integer
        Dim tmp() As String
        ' The dictionaries are only rebuilt when ay_First_part is 2023 or later, or from 2022 when
        ' GST_Software is nonzero. Otherwise they keep whatever they held before. If they were
        ' never created, the read functions hit their error handlers and return False.
        If (ay_First_part >= 2023) OrElse (GST_Software <> 0 And ay_First_part >= 2022) Then
            XMLCodeDictnry = New Dictionary(Of String, String)
            XMLListDictnry = New Dictionary(Of String, String)
            ' Each row can add to both maps. XMLCodeDictnry maps "DESCRIPTION|LIST_ITEMS[|month]"
            ' to code, and XMLListDictnry maps "DESCRIPTION|CODE[|month]" to List_items.
            rs.Open("Select [code],[Description],[List_items],[Month] from XML_converter", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
            While rs.EOF = False
                If IsDBNull(rs.Fields("code").Value) = False Then
                    If IsDBNull(rs.Fields("Month").Value) = False AndAlso Trim(rs.Fields("month").Value) <> "" Then
                        ' The first and last characters of Month are dropped and the rest is split
                        ' on commas. For example, a five-character value with "4,5" inside gives
                        ' two keys, one ending "|4" and one ending "|5".
                        tmp = Split(Mid(rs.Fields("month").Value, 2, Len(rs.Fields("month").Value) - 2), ",")

                        ' When nothing lies between the outer characters, ubnd is -1, so the loop
                        ' adds no key for this row. The month-less ElseIf key is not added either.
                        If Mid(rs.Fields("month").Value, 2, Len(rs.Fields("month").Value) - 2) = "" Then
                            ubnd = -1
                        Else
                            ubnd = UBound(tmp)
                        End If
                        For i = LBound(tmp) To ubnd
                            ' Keys are uppercased and trimmed but the stored code is not, so
                            ' callers must normalise their lookup text the same way. When keys
                            ' collide, the first row read wins.
                            If XMLCodeDictnry.ContainsKey(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("List_items").Value.ToString) & "|" & tmp(i))) = False Then
                                XMLCodeDictnry.Add(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("List_items").Value.ToString) & "|" & tmp(i)), rs.Fields("code").Value.ToString)
                            End If
                        Next
                    ElseIf XMLCodeDictnry.ContainsKey(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("List_items").Value.ToString))) = False Then
                        XMLCodeDictnry.Add(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("List_items").Value.ToString)), rs.Fields("code").Value.ToString)

                    End If
                End If


                ' The list map requires List_Items to be non-null but not code. A null code
                ' becomes an empty segment, because DBNull.ToString returns an empty string.
                If IsDBNull(rs.Fields("List_Items").Value) = False Then
                    If IsDBNull(rs.Fields("Month").Value) = False AndAlso Trim(rs.Fields("month").Value) <> "" Then
                        tmp = Split(Mid(rs.Fields("month").Value, 2, Len(rs.Fields("month").Value) - 2), ",")
                        If IsDBNull(rs.Fields("month").Value) = False AndAlso Mid(rs.Fields("month").Value, 2, Len(rs.Fields("month").Value) - 2) = "" Then
                            ubnd = -1
                        Else
                            ubnd = UBound(tmp)
                        End If
                        For i = LBound(tmp) To ubnd
                            If XMLListDictnry.ContainsKey(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("code").Value.ToString) & "|" & tmp(i))) = False Then
                                XMLListDictnry.Add(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("code").Value.ToString) & "|" & tmp(i)), rs.Fields("List_items").Value.ToString)
                            End If
                        Next
                    ElseIf XMLListDictnry.ContainsKey(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("code").Value.ToString))) = False Then
                        XMLListDictnry.Add(UCase(Trim(rs.Fields("Description").Value.ToString) & "|" & Trim(rs.Fields("code").Value.ToString)), rs.Fields("List_items").Value.ToString)
                    End If
                End If

                rs.MoveNext()
            End While
            rs.Close()
            rs = Nothing
            tmp = Nothing
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "AddXMLConverterCodeToDictnry", False, True)
        ' On any error the partly filled dictionaries are kept, and the open recordset is handed
        ' to close_recordsetcommon.
        Call close_recordsetcommon(rs, 0, 0, True)
    End Sub

    ''' <summary>
    ''' With rw left at -1, the map is recreated from column 1 of every grid row, including row 0,
    ''' as label to row index. With rw given, only lbl is added, and only if the map already exists
    ''' and lacks that label. Duplicate labels are logged and the first row is kept. Values are
    ''' Int16, so a row index above 32767 fails into the error handler.
    ''' </summary>
    Public Sub AddmsfgformsToDictnry(ByVal MSFGforms As AxwingridCAERPV1.Axwingrid, Optional ByVal lbl As String = "", Optional ByVal rw As Integer = -1)

        On Error GoTo ErrHandler
        Dim i As Integer
        If ay_First_part >= 2023 Then
            If rw = -1 Then
                msfgformsDictnry = New Dictionary(Of String, Int16)
                For i = 0 To MSFGforms.Rows - 1
                    If msfgformsDictnry.ContainsKey(UCase(Trim(MSFGforms.TextMatrix(i, 1)))) = False Then
                        msfgformsDictnry.Add(UCase(Trim(MSFGforms.TextMatrix(i, 1))), i)
                    Else
                        msglog("Label: " & MSFGforms.TextMatrix(i, 1) & " Duplicate found." & "AddmsfgformsToDictnry1", False, True)
                    End If
                Next i
            Else
                If msfgformsDictnry.ContainsKey(UCase(Trim(lbl))) = False Then
                    msfgformsDictnry.Add(UCase(Trim(lbl)), rw)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "AddmsfgformsToDictnry", False, True)

    End Sub
    ''' <summary>
    ''' Rownum starts at -1, and the function returns False when ay_First_part is before 2023. The
    ''' label is trimmed and uppercased to match the keys built by AddmsfgformsToDictnry. A miss is
    ''' logged together with calledproc, so the caller can be identified.
    ''' </summary>
    Public Function readmsfgformsDictnry(ByVal Rlableval As String, ByRef Rownum As Integer, ByVal calledproc As String) As Boolean

        On Error GoTo ErrHandler
        Rownum = -1
        If ay_First_part >= 2023 Then
            If msfgformsDictnry.TryGetValue(UCase(Trim(Rlableval)), Rownum) = True Then
                Return True
            Else
                msglog(Rlableval & " not found in dictionary " & Space(TokenStatistics) & calledproc & Space(TokenStatistics) & "readmsfgformsDictnry" & Space(TokenStatistics), False, True)
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "readmsfgformsDictnry", False, True)
    End Function
    Public Sub clearmsfgformsToDictnry()

        On Error GoTo ErrHandler
        ' Clear keeps the same instance, so later single-row adds through AddmsfgformsToDictnry
        ' still work without a full rebuild.
        If msfgformsDictnry IsNot Nothing Then
            msfgformsDictnry.Clear()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "clearmsfgformsToDictnry", False, True)

    End Sub
    ''' <summary>
    ''' rvalue must already be in the "DESCRIPTION|LIST_ITEMS" or "DESCRIPTION|LIST_ITEMS|month"
    ''' form used by AddXMLConverterCodeToDictnry; only trimming and uppercasing are applied here. A
    ''' miss returns False without logging.
    ''' </summary>
    Public Function readXMLCodeDictnry(ByVal rvalue As String, ByRef code As String, ByVal calledproc As String, Optional ByRef skiplog As Boolean = False) As Boolean
        On Error GoTo ErrHandler

        If XMLCodeDictnry.TryGetValue(UCase(Trim(rvalue)), code) = True Then
            Return True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "readXMLCodeDictnry", False, True)
    End Function
    ''' <summary>
    ''' Same lookup as readXMLCodeDictnry, but the key carries code in the middle segment and the
    ''' result is the List_items text.
    ''' </summary>
    Public Function readXMLListDictnry(ByVal rvalue As String, ByRef List_Items As String, ByVal calledproc As String) As Boolean
        On Error GoTo ErrHandler

        If XMLListDictnry.TryGetValue(UCase(Trim(rvalue)), List_Items) = True Then
            Return True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & space(TokenStatistics) & "readXMLListDictnry", False, True)
    End Function
    Public Sub VC_DeleteNARowsFromMIS_1314(ByVal ibatch As String, ByVal MISPath As String, ByVal TempConMIS As ADODB.Connection)
        On Error GoTo ErrHandler

        Dim Rse1 As New ADODB.Recordset
        Dim TempFSO As New Scripting.FileSystemObject
        Dim FolPath, FolPathef1 As String
        Dim RowCount As Integer
        Dim Tempbool, Tempbool1 As Boolean
        ' Val of a non-numeric ibatch is 0, so only batches 1 to 1333 pass this check.
        If Val(ibatch) > 0 And Val(ibatch) < 1334 Then


            'Removal of rows from MIS' table where ASSTYEAR inputed as ('2013-2014')
            'Code for removing 2013-14 data entered in MIS Table
            Rse1.Open("select * from MIS34 where Asstyear= '2013-2014'", TempConMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

            ' The first query only detects whether any 2013-2014 rows exist, so that no backup or
            ' delete happens when there is nothing to remove.
            If Rse1.EOF = False Then
                Tempbool1 = True
            End If

            Rse1.Close()
            Rse1 = Nothing

            If Tempbool1 = True Then
                ' The file backup is skipped when bit 1 of DatabaseType is set; for example,
                ' DatabaseType 3 gives 3 And 1 = 1. The delete below still runs in that case.
                If (DatabaseType And 1) = 1 Then
                Else
                    FolPath = GetBackUpFolderPath()
                    If TempFSO.FileExists(MISPath) Then
                        FolPathef1 = TempFSO.GetParentFolderName(MISPath)

                        Dim tempbool2 As Boolean
                        If Trim(FolPath) <> "" Then
                            If TempFSO.FolderExists(FolPath & "\buck1\user_info") Then
                                'backup existing MIS if exist
                                If CopyFileNew(MISPath, (FolPath & "\buck1\user_info\CommonMIS_1314Removed_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb"), True, "VC_DeleteNARowsFromMIS_1314", 0) Then
                                    tempbool2 = True
                                End If
                            End If
                        End If
                        If tempbool2 = False Then
                            'backup existing MIS to the path of its own if exist because the FolPath does not exist
                            CopyFileNew(MISPath, (FolPathef1 & "\CommonMIS_1314Removed_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb"), True, "VC_DeleteNARowsFromMIS_1314", 0)
                        End If
                    End If
                End If
                ' The delete runs whenever matching rows exist, whether or not a backup copy
                ' succeeded or the MIS file was found.
                TempConMIS.Execute("delete from MIS34 where Asstyear= '2013-2014'")
            End If
        End If

        TempFSO = Nothing
        Rse1 = Nothing
        Exit Sub
ErrHandler:
        TempFSO = Nothing
        msglog(Err.Description & space(TokenStatistics) & "VC_DeleteNARowsFromMIS_1314", False, True)
        ' The error path releases TempFSO and passes Rse1 to close_recordsetcommon. By this point
        ' Rse1 may already have been closed and set to Nothing.
        Call close_recordsetcommon(Rse1, 0, 0, True)
    End Sub
End Module
