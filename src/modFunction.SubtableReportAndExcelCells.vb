' Builds an Excel instruction report from an error grid, maps tax-code grid rows to income-source
' labels, scans grids for subtable problems, and wraps single late-bound Excel calls. The report
' path opens a template from the docs folder, fills its placeholders, writes the grid in one block
' from row 5, saves under a free name and leaves Excel visible. The grid checks read module-level
' state such as GST_Software, ay_First_part and Dict_SubtableMisDetails. Every routine logs
' failures through msglog instead of throwing, and the functions then return their default value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Partial Module modFunction
    Public Sub PrepareSubtableReport(ByVal msfgerror As winhidegrid, ByVal targetfolderpath As String, ByVal tfile As String)
        Dim objxl As Object
        Dim filexlt As String
        Dim ix As Integer
        Dim objsheet As Object
        Dim objbook As Object
        Dim xlbookname As String
        Dim fso As Scripting.FileSystemObject
        Dim wbout As Object
        Dim xlrng As Object
        Dim rowcollen As Integer
        Dim mx(,) As String
        Dim rx As Integer
        Dim sx As Integer
        Dim SubFileWizard As Integer

        Try
            objsheet = Nothing
            objbook = Nothing
            fso = New Scripting.FileSystemObject
            filexlt = ""
            ' A missing template is logged and the routine exits before Excel is started.
            filexlt = curdir1 & "\docs\IT_subtable_MSG.xlt"
            If Not fso.FileExists(filexlt) Then
                Call msglog("IT_subtable_MSG Report Excel Template Not Found - FileName: " & filexlt, False, True)
                fso = Nothing
                Exit Sub
            End If
            objxl = CreateObject("Excel.Application")
            Call AddExcelWorkBook(filexlt, objxl, objbook, "Instruction_" & tfile, "", False)   '01Dec2023
            ' The report is the first workbook of this new Excel instance, so everything below
            ' writes into whatever the call above left in position 1.
            objbook = objxl.Workbooks(1)
            objsheet = objbook.Worksheets(1)

            objsheet.cells(2, 1).value = Replace(objsheet.cells(2, 1).value, "$FileName$", tfile & ".tax")
            ' Excel version 12 or later gets the .xlsx extension, and older versions get .xls; the
            ' same test picks the save name and format below.
            objsheet.cells(3, 1).value = Replace(objsheet.cells(3, 1).value, "$path$", Corpted_ITcomp_xl & IIf(objxl.version >= 12, ".xlsx", ".xls"))

            ' The array has four columns but only indexes 0 to 2 are filled, so the fourth pasted
            ' column is blank; for example, 10 grid rows give mx(9,3) and the range A5:D14.
            ReDim mx(msfgerror.Rows - 1, 3)
            sx = 0
            ' Grid columns 0, 2 and 3 are copied and column 1 is skipped; sx always equals rx.
            For rx = 0 To msfgerror.Rows - 1
                mx(sx, 0) = msfgerror.TextMatrix(rx, 0)
                mx(sx, 1) = msfgerror.TextMatrix(rx, 2)
                mx(sx, 2) = msfgerror.TextMatrix(rx, 3)
                sx = sx + 1
            Next rx

            ' A single array assignment writes the whole block in one call, sized from the array
            ' bounds.
            objsheet.Range(objsheet.Cells(5, 1), objsheet.Cells(5 + UBound(mx, 1), 1 + UBound(mx, 2))).value = VB6.CopyArray(mx)    '01Dec2023
            xlbookname = targetfolderpath & "\Instruction_" & tfile & IIf(objxl.version >= 12, ".xlsx", ".xls")
            ' An existing file leads to tries with _1, _2 and so on; the loop gives up after _25
            ' even if that name is also taken.
            While fso.FileExists(xlbookname)
                SubFileWizard = SubFileWizard + 1
                xlbookname = targetfolderpath & "\Instruction_" & tfile & "_" & CStr(SubFileWizard) & IIf(objxl.version >= 12, ".xlsx", ".xls")
                If SubFileWizard = 25 Then Exit While
            End While

            ' When all names are taken the workbook is not saved, but Excel is still shown to the
            ' user.
            If Not fso.FileExists(xlbookname) Then
                objbook.SaveAs(filename:=xlbookname, FileFormat:=IIf(objxl.version >= 12, 51, -4143), CreateBackup:=False)
            End If

            ' Excel is neither closed nor quit here, so the user takes over the open workbook.
            objxl.Visible = True
            fso = Nothing
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "ShowSubtableReport", False, True)
        End Try
    End Sub
   
    Public Function getSourceName(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer) As String
        Dim sname As String
        Dim sname2 As String
        Dim tcode As String
        Dim strSlnoOth As String
        getSourceName = ""
        Try
            sname2 = ""
            tcode = ""
            ' Column 8 holds the code; each test below is a prefix match because InStr must return
            ' 1.
            tcode = Trim(msfg.TextMatrix(rw, 8))

            If InStr(tcode, "1.01") = 1 Then
                sname = "Salary"
            ElseIf InStr(tcode, "1.03") = 1 Then
                sname = "Salary"
            ElseIf InStr(tcode, "2.01") = 1 Then
                sname = "Self occupied property"
            ElseIf InStr(tcode, "2.02") = 1 Then
                sname = "Let-out property"
            ElseIf InStr(tcode, "3.01") = 1 Then
                sname = "Business"
            ElseIf InStr(tcode, "3.02") = 1 Then
                sname = "Profession"
            ElseIf InStr(tcode, "5.01.01") = 1 Then
                sname = "LTCG"
            ElseIf InStr(tcode, "5.06.01") = 1 Then
                sname = "STCG"
            ElseIf InStr(tcode, "5.01.02") = 1 OrElse InStr(tcode, "5.06.02") = 1 OrElse InStr(tcode, "5.00") = 1 Then
                sname = "Capital Gains"
            ElseIf InStr(tcode, "6") = 1 Then
                sname = "Other Sources"
            ElseIf InStr(tcode, "3.00") = 1 OrElse InStr(tcode, "3.04") = 1 OrElse InStr(tcode, "3.07") = 1 Then
                sname = "Business / Profession"
            Else
                sname = "-"
            End If

            ' Column 19 is read as a backslash path, and the text between the first and second
            ' backslash becomes a dash suffix. For example, "X\Flat 3\Y" on a let-out row gives
            ' "Let-out property-Flat 3". With only one backslash, the untrimmed rest of the text
            ' is used.
            If Trim(sname) <> "-" Then
                If InStr(msfg.TextMatrix(rw, 19), "\") > 0 Then
                    sname2 = Mid(msfg.TextMatrix(rw, 19), InStr(msfg.TextMatrix(rw, 19), "\") + 1)
                    If InStr(sname2, "\") > 0 Then
                        sname2 = Trim(Mid(sname2, 1, InStr(sname2, "\") - 1))
                    End If
                    sname2 = "-" & sname2
                End If
            End If
            ' Unmatched codes return "-" with no suffix.
            getSourceName = sname & sname2
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "getSourceName", False, True)
        End Try
    End Function
    Public Function CheckSubTbleErrInGrid(ByRef msfgPY As AxwingridCAERPV1.Axwingrid) As Boolean
        Dim tmpx As Integer
        CheckSubTbleErrInGrid = False

        Try
            ' The search in column 2 ignores case and stops at the first hit; on an exception the
            ' result stays False unless a hit was already found.
            For tmpx = 0 To msfgPY.Rows - 1
                If InStr(1, msfgPY.TextMatrix(tmpx, 2), "Corrupted data has been detected", CompareMethod.Text) > 0 Then
                    CheckSubTbleErrInGrid = True
                    Exit For
                End If
            Next tmpx
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "CheckSubTbleErrInGrid", False, True)
        End Try
    End Function
    Public Function SubtableMatchedForPY(ByRef msfgyrch As AxwingridCAERPV1.Axwingrid, ByRef subtableErrFound As Boolean) As Boolean
        Dim tmpx As Integer
        Dim tmpval As String
        Dim tmpvalcurrent As String
        Dim tmpvalPrevious As String
        Dim PropName As String
        Dim Compname As String
        Dim BusinessName As String
        Dim PrncplBusinessName As String
        Try
            tmpvalcurrent = ""
            tmpvalPrevious = ""
            PropName = ""
            Compname = ""
            BusinessName = ""
            PrncplBusinessName = ""
            ' Outside this software and year condition nothing is scanned and the result is True.
            If GST_Software = 0 AndAlso ay_First_part = 2024 Then
                ' The scan starts at row 20 and only looks at rows whose column 0 contains "+".
                For tmpx = 20 To msfgyrch.Rows - 1  '30 Mar 2023
                    If InStr(msfgyrch.TextMatrix(tmpx, 0), "+") > 0 Then
                        tmpvalPrevious = tmpvalcurrent
                        tmpvalcurrent = msfgyrch.TextMatrix(tmpx, 0)
                        ' Only a repeat of the immediately preceding "+" row is skipped, so a name
                        ' that comes back later is checked again.
                        If UCase(Trim(tmpvalcurrent)) <> UCase(Trim(tmpvalPrevious)) Then
                            ' The key is the uppercased, trimmed text before the first "+".
                            PropName = UCase(Trim(Mid(tmpvalcurrent, 1, InStr(tmpvalcurrent, "+") - 1)))
                            If Dict_SubtableMisDetails.TryGetValue(UCase(Trim(PropName)), Compname) = True Then
                                Call SubtableMatched(PropName, msfgyrch, BusinessName, PrncplBusinessName, msfgyrch.TextMatrix(tmpx, 0), True, tmpx)
                                ' A non-blank BusinessName after the call sets the caller's flag
                                ' and ends the scan with False.
                                If Trim(BusinessName) <> "" Then
                                    subtableErrFound = True
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Next tmpx
            End If
            Return True
        Catch ex As Exception
            ' An exception counts as matched, so the caller carries on.
            SubtableMatchedForPY = True
            Call msglog(Err.Description & Space(10) & "SubtableMatchedForPY", False, True)
        End Try
    End Function
    Public Sub ExcelObjectSelect(ByVal xlobj As Object)
        Try
            xlobj.select()
        Catch ex As Exception
            ' The log line names both this wrapper and the caller found from the stack trace.
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "ExcelObjectSelect", False, True)
        End Try
    End Sub
    Public Sub SetExcelCellAlignMent(ByVal xlobj As Object, ByVal Value As Integer, ByVal Alignment As Byte)
        ' 1. Horizantal
        ' 2. Vertical
        Try
            ' Alignment codes other than 1 or 2 are ignored.
            Select Case Alignment
                Case 1
                    xlobj.HorizontalAlignment = Value
                Case 2
                    xlobj.VerticalAlignment = Value
            End Select
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "SetExcelCellAlignMent", False, True)
        End Try
    End Sub
    Public Sub SetExcelColWidth(ByVal xlobj As Object, ByVal xlcolwidth As Integer)
        Try
            xlobj.columnwidth = xlcolwidth
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "SetExcelColWidth", False, True)
        End Try
    End Sub
    Public Sub SetExcelRowheight(ByVal xlobj As Object, ByVal xlrowheight As Integer)
        Try
            xlobj.rowheight = xlrowheight
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "SetExcelRowheight", False, True)
        End Try
    End Sub
    Public Function ExcelAddComment(ByVal xlobj As Object, ByVal comment As String) As Object
        ExcelAddComment = Nothing
        Try
            ' Returns the new comment object, or Nothing if Excel refused the call.
            ExcelAddComment = xlobj.addcomment(comment)
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "ExcelAddComment", False, True)
        End Try
    End Function
    Public Sub ExcelClearComment(ByVal xlobj As Object)
        Try
            xlobj.ClearComments()
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "ExcelClearComment", False, True)
        End Try
    End Sub
    Public Function GetexcelUnion(ByVal Range1 As Object, ByVal Range2 As Object) As Object
        GetexcelUnion = Nothing
        Dim xlApp As Object
        xlApp = Nothing
        Try
            ' Union is taken from Range1's own Application, so both ranges are expected to belong
            ' to that Excel instance.
            xlApp = Range1.application
            GetexcelUnion = xlApp.union(Range1, Range2)
            Exit Function
        Catch ex As Exception
            Call msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(System.Environment.StackTrace) & Space(10) & "GetexcelUnion", False, True)
        Finally
            ' This Finally also runs after the Exit Function above, so the Application reference
            ' is always dropped.
            xlApp = Nothing
        End Try
    End Function
End Module
