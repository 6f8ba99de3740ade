' Looks up a converted code for a description and list item in the XML_converter table, and finds
' where the filled rows of a grid end. XMLGetConvertedCode first cuts the search text at a colon
' or a double space. It then tries keyed dictionary entries from most to least specific, and on a
' miss it queries the database, either through the shared oRsGlob recordset with an ADO Filter or
' through a fresh SQL query. A row whose List_items is '*' serves as a fallback when the original
' search text was not blank. XMLMSFGXMLRows scans a grid upward for a LASTROW marker.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module ModXML
    ''' <summary>
    ''' sType and search are ByRef, so the caller sees them trimmed and shortened. The result is ""
    ''' when nothing matches.
    ''' </summary>
    Public Function XMLGetConvertedCode(ByRef sType As String, ByRef search As String) As String
        On Error GoTo LbLError
        Dim rsConv As ADODB.Recordset
        Dim sSql As String
        Dim strDictKey As String
        Dim filter_val As String
        Dim specialFolderFullName As String
        Dim compname As String
        Dim frmYearCode As String
        Dim return_val As String
        Dim Compare As Boolean
        Dim logAttXML As Boolean
        Dim [imports] As Boolean
        XMLGetConvertedCode = ""
        rsConv = New ADODB.Recordset
        strDictKey = ""
        specialFolderFullName = ""
        ' The call may fill specialFolderFullName, which the dictionary keys below use. A
        ' non-blank filter_val is appended to the SQL as an extra condition and also selects the
        ' three-part keys.
        filter_val = modFunction3.returnmonth_qry_forxmlconverter(specialFolderFullName)
        ' compname keeps the search text before any cleaning. The '*' wildcard fallbacks are tried
        ' only when it is non-blank.
        compname = Trim(search)
        ' Takes characters 3-4 and everything from character 8, so "2023-2024" gives "2324".
        frmYearCode = Mid(frmmain.txtname(2).Text, 3, 2) & Mid(frmmain.txtname(2).Text, 8)
        return_val = ""
        ' [imports] is False only when ay_First_part is below 2023 and either GST_Software is 0 or
        ' ay_First_part is below 2022. For example, 2022 with GST_Software 1 turns the dictionary
        ' lookup on.
        If (ay_First_part < 2023) AndAlso (GST_Software = 0 OrElse ay_First_part < 2022) Then
            [imports] = False
        Else
            [imports] = True
        End If
        If [imports] Then
            ''Remove the part of code after ':' and also trailing spaces.
            If InStr(1, search, ":") > 0 Then
                ' The colon itself is kept, so "AB: x" becomes "AB:".
                search = Mid(search, 1, InStr(1, search, ":"))
            End If
            ' Cuts at the first double space, so "AB  note" becomes "AB".
            If InStr(1, search, "  ") > 0 Then
                search = Trim(Mid(search, 1, InStr(1, search, "  ")))
            End If
            sType = Trim(sType)
            search = Trim(search)
            '' 18/01/2019- To allow blank to XML 
            If search = "" Then
                Compare = True
            End If
            '' 03/12/18 for Pdf converter
            If Trim(filter_val) = "" Then
                ' The same key is kept in strDictKey for the trace message written after a
                ' database hit.
                strDictKey = sType & "|" & search
                If (modFunction3.readXMLCodeDictnry(sType & "|" & search, return_val, "XMLGetConvertedCode", Compare)) = True Then
                    Return return_val
                End If
                If compname <> "" Then
                    If (modFunction3.readXMLCodeDictnry(sType & "|*", return_val, "XMLGetConvertedCode", Compare)) = True Then
                        Return return_val
                    End If
                End If
            Else
                ' Lookup order runs from most specific to least: with folder, without folder,
                ' wildcard with folder, then plain wildcard.
                strDictKey = sType & "|" & search & "|" & specialFolderFullName
                If (modFunction3.readXMLCodeDictnry(sType & "|" & search & "|" & specialFolderFullName, return_val, "XMLGetConvertedCode", Compare)) = True Then
                    Return return_val
                ElseIf (modFunction3.readXMLCodeDictnry(sType & "|" & search, return_val, "XMLGetConvertedCode", Compare)) = True Then
                    Return return_val
                ElseIf compname <> "" Then
                    If (modFunction3.readXMLCodeDictnry(sType & "|*|" & specialFolderFullName, return_val, "XMLGetConvertedCode", Compare)) = True Then
                        Return return_val
                    ElseIf (modFunction3.readXMLCodeDictnry(sType & "|*", return_val, "XMLGetConvertedCode", Compare)) = True Then
                        Return return_val
                    End If
                End If
            End If
            ' A blank search that missed the dictionary stops here. As a result, the database
            ' paths below see a blank search only when [imports] is False.
            If search = "" Then
                Return ""
            End If
        End If
        ' And binds tighter than Or. So flgExcelImport = 4 is enough on its own, while the "92E"
        ' test needs flgExcelImport > 0 and GST_Software = 0 together.
        If useoRsGlob = 1 And (GST_Software = 1 Or flgExcelImport = 4 Or flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E") Then
            Dim flg1 As Byte
            If Trim(search) = "" Then
                flg1 = 1
            Else
                If InStr(1, search, ":") > 0 Then
                    search = Mid(search, 1, InStr(1, search, ":"))
                End If
                If InStr(1, search, "  ") > 0 Then
                    search = Trim(Mid(search, 1, InStr(1, search, "  ")))
                End If
            End If
            ' oRsGlob is opened once and reused across calls, and later calls only change its
            ' Filter. Its rows therefore reflect filter_val as it was at the first open.
            If oRsGlob.State = 0 Then
                oRsGlob.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                sSql = "Select * from XML_converter"
                If Trim(filter_val) <> "" Then
                    sSql = sSql & " where" & filter_val
                End If
                oRsGlob.Open(sSql, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
            End If
            sType = Trim(sType)
            ' Quotes are doubled only inside the Filter string, since the value is embedded there.
            search = Trim(search)
            If flg1 = 0 Then
                ' Only the current row after filtering is read, and a null code leaves the result
                ' blank.
                oRsGlob.Filter = "Description='" & Replace(sType, "'", "''") & "' and List_items = '" & Replace(search, "'", "''") & "'"
                If Not (oRsGlob.EOF) Then
                    If Not IsDBNull(oRsGlob.Fields("code").Value) Then
                        XMLGetConvertedCode = oRsGlob.Fields("code").Value
                    End If
                End If
            Else
                ' With a blank search, the first row for this description whose List_items is null
                ' or blank supplies the code. A null code on that row ends the lookup with ""
                ' instead of moving on to later rows.
                oRsGlob.Filter = "Description='" & Replace(sType, "'", "''") & "'"
                If Not (oRsGlob.EOF) Then
                    oRsGlob.MoveFirst()
                End If
                Do While Not (oRsGlob.EOF)
                    If IsDBNull(oRsGlob.Fields("List_items").Value) Then
                        If Not IsDBNull(oRsGlob.Fields("code").Value) Then
                            Return oRsGlob.Fields("code").Value
                        End If
                        Exit Function
                    End If
                    If Trim(oRsGlob.Fields("List_items").Value) = "" Then
                        If Not IsDBNull(oRsGlob.Fields("code").Value) Then
                            Return oRsGlob.Fields("code").Value
                        End If
                        Exit Function
                    End If
                    oRsGlob.MoveNext()
                Loop
                If (compname <> "") Then
                    If Not oRsGlob.EOF Then oRsGlob.MoveFirst()
                    Do While Not oRsGlob.EOF
                        If (IsDBNull(oRsGlob.Fields("Description").Value) = False) AndAlso _
                      (StrComp(Trim(oRsGlob.Fields("Description").Value), sType, CompareMethod.Text) = 0) Then
                            If (IsDBNull(oRsGlob.Fields("List_items").Value) = False) AndAlso _
                          (StrComp(Trim(oRsGlob.Fields("List_items").Value), "*") = 0) Then
                                If Not IsDBNull(oRsGlob.Fields("code").Value) Then
                                    Return oRsGlob.Fields("code").Value
                                End If
                                Exit Function
                            End If
                        End If
                        oRsGlob.MoveNext()
                    Loop
                End If
            End If
        Else
            If Trim(search) = "" Then
                ' A blank search matches rows whose List_items is empty or null. Otherwise the
                ' match is case-insensitive on trimmed text, with quotes doubled for the SQL
                ' literal.
                return_val = " and (trim(List_items) = '' or List_items is null)"
            Else
                ''Remove the part of code after ':' and also trailing spaces.
                If InStr(1, search, ":") > 0 Then
                    search = Mid(search, 1, InStr(1, search, ":"))
                End If
                If InStr(1, search, "  ") > 0 Then
                    search = Trim(Mid(search, 1, InStr(1, search, "  ")))
                End If
                return_val = " and ucase(trim(List_items)) = '" & UCase(Trim(Replace(search, "'", "''"))) & "'"
            End If
            If Trim(filter_val) <> "" Then
                return_val = return_val & " and" & filter_val
            End If
            rsConv.Open("Select [code] from XML_converter where ucase(trim(Description))='" & UCase(Trim(Replace(sType, "'", "''"))) & "'" & return_val, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
            If Not rsConv.EOF Then
                If Not IsDBNull(rsConv.Fields("code").Value) Then XMLGetConvertedCode = rsConv.Fields("code").Value
            Else
                ' When nothing matches, the row for the same description with List_items '*' is
                ' tried, still limited by filter_val.
                If (compname <> "") Then
                    rsConv.Close()
                    sSql = "Select [code] from XML_converter where ucase(trim(Description))='" & UCase(Trim(Replace(sType, "'", "''"))) & "' and trim(List_items) = '*'"
                    If Trim(filter_val) <> "" Then
                        sSql = sSql & " and" & filter_val
                    End If
                    rsConv.Open(sSql, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, -1)
                    If Not rsConv.EOF Then
                        If Not IsDBNull(rsConv.Fields("code").Value) Then XMLGetConvertedCode = rsConv.Fields("code").Value
                    End If
                End If
            End If
            rsConv.Close()
            rsConv = Nothing
        End If
        Dim convertedcode As String = XMLGetConvertedCode
        ' The trace is logged only for a non-blank database result from ay_First_part 2023 on. At
        ' that point [imports] is always True, so strDictKey holds the key that missed.
        If Trim(convertedcode) <> "" AndAlso ay_First_part >= 2023 Then
            Dim tracestr As String = strDictKey & " not found in dictionary " & Space(10) & "XMLGetConvertedCode"
            Compare = False
            logAttXML = True
            msglog(tracestr, Compare, logAttXML)
        End If
        Exit Function
LbLError:
        Dim str As String
        str = Err.Description & Space(10) & "XMLGetConvertedCode"
        logAttXML = False
        Compare = True
        msglog(str, logAttXML, Compare)
        ' A runtime error is logged and rsConv is closed. The function then returns whatever value
        ' was set before the error, which is "" if none was.
        close_recordsetcommon(rsConv, 0, 0, True)
    End Function
    ''' <summary>
    ''' Returns the index just above the bottom-most row whose column 1 contains LASTROW in any
    ''' letter case. For example, a marker on row 5 gives 4, and a marker on row 0 gives -1. With no
    ''' marker, or after an error, the result is 0.
    ''' </summary>
    Function XMLMSFGXMLRows(ByRef msfgxml As Object, Optional ByVal Specialxmlflag As Byte = 0) As Integer
        ''' Purpose     : finds count of datafilled in msfgxml grid reverse
        On Error GoTo LbLError
        Dim i As Integer
        For i = msfgxml.rows - 1 To 0 Step -1
            If InStr(1, UCase(msfgxml.TextMatrix(i, 1)), "LASTROW") > 0 Then XMLMSFGXMLRows = i - 1 : Exit Function
        Next i
        Exit Function
LbLError:
        msglog(Err.Description & Space(10) & "XMLMSFGXMLRows", False, True)
    End Function
End Module
