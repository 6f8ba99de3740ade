' Decides whether a grid row's delete and copy actions stay enabled, and finds an open Excel
' workbook by its full path across every running Excel instance. GetExcelWorkbookGivenPath
' normalises the target path and calls GetAllExcelInstances. That routine walks the top-level
' XLMAIN windows, turns each into an Excel Application object through GetExcelObjectFromHwnd, and
' uses checkHwnds to drop duplicates. Each workbook's full path is then compared with the target.
' Errors are written through msglog instead of being raised to the caller.
Option Strict Off
Option Explicit On

Imports TelvaNix.modFunction2
Imports TelvaNix.CustomAttributes
Imports TelvaNix.CommonStrings
Imports TelvaNix.modCommon
Imports TelvaNix.modFunction3
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports ADODB
Imports TelvaNix.clsADODB
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Linq
Imports System.IO
Imports TelvaNix.modGSTR3B_V3
Imports TelvaNix.modGSTR3
Imports TelvaNix.modFunction4
Imports TelvaNix.modFunctionGSTR1A
Imports TelvaNix.modFunctionGSTR1
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.ModFunctionGSTR4
Imports TelvaNix.Security.Cryptography
Imports TelvaNix.securityfunc
Imports TelvaNix.ModTallyDataImport
Imports TelvaNix.modLocalBillImport
Imports TelvaNix.modSystemFunctions
Imports TelvaNix.modFunctions
Imports System.ServiceModel
Imports TelvaNix.IRPWeb
Imports TelvaNix.ModCommonFunctions
Imports TelvaNix.modInterface
Imports TelvaNix.modFDExport
Imports TelvaNix.modCommonGSTR


Partial Module ModFilter
    ''' <summary>
    ''' Returns True unless a child window is active and the row is locked. A row is locked when its
    ''' "Uploaded" cell is non-blank or column 35 holds "$%JSONIMPORT$%". When DeleteRow is False, a
    ''' row is also locked when its origin cell equals the "1A2A_ID" value read from the origin
    ''' string.
    ''' </summary>
    Public Function CheckDelCopyRCMenuEnabled(msfg As AxwingridCAERPV1.Axwingrid, currow As Integer, Optional DeleteRow As Boolean = False) As Boolean
        On Error GoTo gheri
        Dim Response As Boolean = True
        Dim GSTCom_Amend As String = ""
        Dim colnum As Integer
        Dim val3 As String
        Dim origincolnum As Integer

        If inchildwindow Then
            If GST_Software = 1 Then
                ' When the selected group row carries the AvoidLock and DATFILE markers in column
                ' 27, the lock checks are skipped and the row stays enabled.
                If findidentification_fromgstgrouprow(frmfbt.msfg1, rowselsub, "$%AvoidLock$%", 27, "$%DATFILE$%", 27) = True Then
                    Return Response
                End If
            End If
            ' GetGSTColnum gives -1 when the row's type in column 14 has no "Uploaded" column, so
            ' the blank test below runs only when the column exists.
            colnum = GetGSTColnum(msfg, msfg.get_TextMatrix(currow, 14), "Uploaded", -1, -1)
            If DeleteRow Then
                If colnum <> -1 Then
                    If Trim(msfg.get_TextMatrix(currow, colnum)) <> "" Then
                        Return False
                    End If
                    ' The Cols > 35 guard keeps the read of column 35 inside the grid; a grid with
                    ' 35 or fewer columns skips the marker test.
                    If msfg.Cols > 35 Then
                        If VB.InStr(1, msfg.get_TextMatrix(currow, 35), "$%JSONIMPORT$%", CompareMethod.Text) > 0 Then
                            Return False
                        End If
                    End If
                Else
                    If msfg.Cols > 35 Then
                        If VB.InStr(1, msfg.get_TextMatrix(currow, 35), "$%JSONIMPORT$%", CompareMethod.Text) > 0 Then
                            Return False
                        End If
                    End If
                End If
            Else
                If colnum <> -1 Then
                    If Trim(msfg.get_TextMatrix(currow, colnum)) <> "" Then
                        Return False
                    End If
                End If
                Dim IsJsonImport As Boolean = False
                If msfg.Cols > 35 Then
                    If VB.InStr(1, msfg.get_TextMatrix(currow, 35), "$%JSONIMPORT$%", CompareMethod.Text) > 0 Then
                        IsJsonImport = True
                    End If
                End If
                If IsJsonImport Then
                    Return False
                End If
                origincolnum = GetGSTColnum(msfg, msfg.get_TextMatrix(currow, 14), "Origin", -1, -1)
                If get_origin_str(GSTCom_Amend, msfg, 1, -1, False) = True Then
                    val3 = getArgColVal("1A2A_ID", GSTCom_Amend)
                    ' Both sides are trimmed and upper-cased, so "ab1 " matches "AB1" and blocks
                    ' the row.
                    If UCase(Trim(msfg.get_TextMatrix(currow, origincolnum))) = UCase(Trim(val3)) Then
                        Return False
                    End If
                End If
            End If
        End If
        Return Response
' Any error raised by the lookups lands here and still returns Response, which is True.
gheri:
        Call msglog(Err.Description & Space(10) & "CheckDelCopyRCMenuEnabled" & Space(10), False, True)
        Return Response
    End Function
    Public Function GetExcelWorkbookGivenPath(ByVal GivenPath As String, ByRef xlWB As Object) As Boolean
        On Error GoTo gheri
        Dim tmpStr As String
        Dim Possibles As New Collection
        Dim xlApp, xlWorkbook
        ' The target path and every workbook path pass through GetGivenPathUNCname_InDll, falling
        ' back to the trimmed upper-cased path when it returns empty. Because both sides are
        ' normalised the same way, they can be compared directly.
        tmpStr = UCase(Trim(CommonObj.GetGivenPathUNCname_InDll(GivenPath)))
        If tmpStr <> "" Then
            GivenPath = tmpStr
        Else
            GivenPath = UCase(Trim(GivenPath))
        End If
        Call GetAllExcelInstances(Possibles)
        For Each xlApp In Possibles
            For Each xlWorkbook In xlApp.Workbooks
                ' Atlast you can check it with path of workbook and you can get it 
                tmpStr = UCase(Trim(CommonObj.GetGivenPathUNCname_InDll(xlWorkbook.path & "\" & xlWorkbook.Name)))
                If tmpStr = "" Then tmpStr = UCase(Trim(xlWorkbook.path & "\" & xlWorkbook.Name))
                ' The loops do not stop on a match, so if several workbooks share the path, the
                ' last one enumerated ends up in xlWB. With no match, the function keeps its
                ' default False.
                If tmpStr = GivenPath Then
                    xlWB = xlWorkbook
                    GetExcelWorkbookGivenPath = True
                End If
            Next
        Next
        Possibles = Nothing
        Exit Function
gheri:
        Call msglog(Err.Description & Space(10) & "GetExcelWorkbookGivenPath", False, True)
    End Function
    Public Sub GetAllExcelInstances(ByRef xlApps As Collection)
        On Error GoTo gheri
        Dim DesktopHwnd As Integer
        Dim hwnd As Integer
        Dim xlApp As Object
        'get first window named XLMAIN
        hwnd = FindWindowEx(0, 0, "XLMAIN", vbNullString)
        'loop until there are no more XLMAIN windows
        Do While hwnd
            xlApp = GetExcelObjectFromHwnd(hwnd)
            If Not xlApp Is Nothing Then
                ' checkHwnds returns True only when no collected Application has the same hwnd, so
                ' one Excel instance reached through several XLMAIN windows is added once.
                If xlApps.Count = 0 Then
                    xlApps.Add(xlApp)
                Else
                    If checkHwnds(xlApps, xlApp.hwnd) Then
                        xlApps.Add(xlApp)
                    End If
                End If
            End If
            hwnd = FindWindowEx(0, hwnd, "XLMAIN", vbNullString)
        Loop
        Exit Sub
gheri:
        Call msglog(Err.Description & Space(10) & "GetAllExcelInstances", False, True)
    End Sub
    ''' <summary>
    ''' Leaves on the first Application whose hwnd matches, before the True assignment, so a
    ''' duplicate yields False. An error also yields False after logging.
    ''' </summary>
    Private Function checkHwnds(ByRef xlApps As Collection, ByRef hwnd As Integer) As Boolean
        On Error GoTo gheri
        Dim tmp
        For Each tmp In xlApps
            If tmp.hwnd = hwnd Then
                Exit Function
            End If
        Next
        checkHwnds = True
        Exit Function
gheri:
        Call msglog(Err.Description & Space(10) & "checkHwnds", False, True)
    End Function
    ''' <summary>
    ''' Searches the XLDESK child of the given main window for a child of class "EXCEL7" and asks it
    ''' for its native object model. The Application of that object is returned, or Nothing when no
    ''' child qualifies.
    ''' </summary>
    Private Function GetExcelObjectFromHwnd(ByVal hWndMain As Long) As Object
        On Error GoTo gheri
        Dim hWndDesk As Long, hwnd As Long, ThisClass As String
        Dim lngReturn As Long, strBuffer As System.Text.StringBuilder, riid As Guid, ppvObject As Object
        Dim strSearch As String

        'initiallize variables
        GetExcelObjectFromHwnd = Nothing
        strBuffer = New System.Text.StringBuilder("", 100)
        riid = New Guid()
        ppvObject = Nothing

        'get the handle of the desktop window
        hWndDesk = FindWindowEx(hWndMain, 0, "XLDESK", vbNullString)

        If hWndDesk Then
            'get the first child window of the XLDESK window
            hwnd = FindWindowEx(hWndDesk, 0, vbNullString, vbNullString)
            'Loop while child window handle <> 0
            Do Until hwnd = 0
                'Capture Classname
                lngReturn = GetClassName(CType(hwnd, IntPtr), strBuffer, 100)

                'Verify whether Classname captured is "EXCEL7"
                If Mid(strBuffer.ToString(), 1, lngReturn) = "EXCEL7" Then
                    strSearch = IID_IDispatch
                    ' riid is filled from the IID_IDispatch string so the window object comes back
                    ' as IDispatch, which the late-bound ppvObject.Application call needs.
                    Call IIDFromString(strSearch, riid)
                    ' A return of 0 is success; any other result moves on to the next child
                    ' window.
                    If (AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM, riid, ppvObject) = 0) Then
                        'You have the IDispatch reference to the desired Excel object model
                        GetExcelObjectFromHwnd = ppvObject.Application
                        Exit Function
                    End If
                End If
                'Capture the next child window
                hwnd = FindWindowEx(hWndDesk, hwnd, vbNullString, vbNullString)
            Loop
            On Error Resume Next
        End If
        Exit Function
gheri:
        Call msglog(Err.Description & Space(10) & "GetExcelObjectFromHwnd", False, True)
    End Function
End Module
