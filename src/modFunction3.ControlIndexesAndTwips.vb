' Finds the index of a grid or text box within its control array on a form and caches each result,
' alongside small UI, version, path and unit-conversion helpers. GetGridIndex and GetTxtIndex
' first check a shared two-row cache array and, on a miss, scan the form's FormComponents for the
' array holding the control. They store the found index under a key whose parent part comes from
' getAllParent, then set a flag so later calls look in the cache first. showtooltip_new relies on
' SetlblHeight_Wordwrap to wrap a label that is wider than the form. Most helpers log failures
' through modFunction.msglog and return a default value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO.Path
Imports System.Data.SqlClient


Partial Module modFunction3

    ''' <summary>
    ''' Returns the grid's index within its control array, or -1. Pass the grid itself, or pass
    ''' Nothing together with ctrlname and frmname ("FRMMAIN" or "MDIITAX") to find the grid by
    ''' name. GridIndexArray holds one column per known grid: row 0 is the key and row 1 is the
    ''' index.
    ''' </summary>
    Public Function GetGridIndex(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal ctrlname As String = "", Optional ByVal frmname As String = "") As Integer
        Dim i As Object
        Dim frm As Object = Nothing
        Dim fc As Object
        Dim j As Integer
        Dim strKey As String
        On Error GoTo ErrHandler
        ' Callers get -1 when no array holds the grid or when an error is logged.
        GetGridIndex = -1


        ' The cache is read only when a grid object is passed, so a lookup by name always scans
        ' the form. Keys are upper-cased on both sides of the comparison.
        If gridExists = True And msfg1 IsNot Nothing Then
            strKey = UCase(msfg1.Name & "|" & msfg1.FindForm().Name & "|" & msfg1.Parent.Name)

            ' When no column matches, the loop leaves j at UBound + 1, which is where the new
            ' entry is appended below. For example, with three cached grids (UBound 2) the new
            ' grid goes into column 3.
            For j = 0 To UBound(GridIndexArray, 2)
                If UCase(GridIndexArray(0, j)) = strKey Then
                    GetGridIndex = Val(GridIndexArray(1, j))
                    Exit Function
                End If
            Next
        Else
            ' With no grid passed, j becomes the next free column. If the cache is still empty, or
            ' the flag is off, j stays 0 and column 0 is written.
            If msfg1 Is Nothing And Not (GridIndexArray Is Nothing) Then
                j = UBound(GridIndexArray, 2) + 1
            End If
        End If

        If msfg1 Is Nothing Then
            If UCase(frmname) = "FRMMAIN" Then
                frm = frmmain
            ElseIf UCase(frmname) = "MDIITAX" Then
                frm = MDIItax
            Else
                ' Any other form name is only logged, and frm stays Nothing.
                modFunction.msglog("Form name empty" & VB.Space(TokenStatistics) & "GetGridIndex", False, True)
            End If
        Else
            frm = msfg1.FindForm()
        End If

        For Each fc In frm.FormComponents

            If TypeOf fc Is AxwingridArray Then
                ' Control-array indexes can have gaps. Resume-next combined with the Err.Number
                ' check skips any index whose element cannot be read.
                For i = fc.lbound To fc.ubound
                    On Error Resume Next
                    If fc(i) Is Nothing Then
                    End If

                    If Err.Number = 0 Then
                        ' In a name search, the first element whose name matches ctrlname
                        ' (ignoring case) becomes the grid, so the identity test that follows
                        ' succeeds for it.
                        If msfg1 Is Nothing Then
                            If VB.UCase(fc(i).name) = UCase(ctrlname) Then
                                msfg1 = fc(i)
                            End If
                        End If
                        If fc(i) Is msfg1 Then
                            GetGridIndex = fc.getindex(msfg1)
                            ' ReDim Preserve can only grow the last dimension, which is why each
                            ' entry is a column and the two rows hold the key and the index.
                            ReDim Preserve GridIndexArray(1, j)
                            GridIndexArray(1, j) = GetGridIndex
                            GridIndexArray(0, j) = msfg1.Name & "|" & msfg1.FindForm().Name & "|" & getAllParent(msfg1, msfg1.FindForm().Name)
                            gridExists = True
                            Exit Function
                        End If
                    End If
                Next
            End If
        Next fc
        Exit Function

ErrHandler:
        modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "GetGridIndex", False, True)
    End Function

    ''' <summary>
    ''' Walks up from ctrl1 until reaching a control whose parent is named frmname, and returns the
    ''' container names, outermost first, joined by dots. For example, a grid inside panel P inside
    ''' group G on form F gives "P.", then "G.P.", and the trimmed result is "G.P". A direct child
    ''' of the form returns frmname itself. If an error occurs during the walk, it is logged and ""
    ''' is returned.
    ''' </summary>
    Public Function getAllParent(ByVal ctrl1 As Object, ByVal frmname As String) As String
        Dim par As String = ""
        Dim msfgParent As String

        Try
            msfgParent = ""
            If ctrl1.parent.name = frmname Then
                par = frmname
            Else
                Do Until ctrl1.parent.name = frmname
                    msfgParent = ctrl1.parent.name & "." & msfgParent
                    ctrl1 = ctrl1.parent
                Loop
                ' Removes the trailing dot that the loop's concatenation leaves behind.
                par = Mid(msfgParent, 1, Len(msfgParent) - 1)
            End If
        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "getAllParent", False, True)
        End Try
        Return par
    End Function

    Public Function getFileversionInfo(Optional ByVal ExePath As String = "") As String
        Try
            If ExePath = "" Then
                getFileversionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
            Else
                getFileversionInfo = FileVersionInfo.GetVersionInfo(ExePath).FileVersion
            End If
            getFileversionInfo = Mid(getFileversionInfo, 1, VB.InStrRev(getFileversionInfo, ".") - 1)
        Catch ex As Exception
            getFileversionInfo = ""
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "getFileversionInfo", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetGridIndex, but for TextBoxArray members, using txtIndexArray
    ''' and txtExists. There is no -1 default, so a text box that is not found returns 0, which is
    ''' also a valid index. A name search is possible only on FRMMAIN; any other form name shows an
    ''' "error" box.
    ''' </summary>
    Public Function GetTxtIndex(ByVal txt As TextBox, Optional ByVal ctrlname As String = "", Optional ByVal frmname As String = "") As Integer
        Dim i As Object
        Dim frm As Object = Nothing
        Dim fc As Object
        Dim j As Integer
        Dim strKey As String
        On Error GoTo ErrHandler

        If txtExists = True And txt IsNot Nothing Then
            For j = 0 To UBound(txtIndexArray, 2)
                ' The key is built inside the loop, and both the key and the stored entry are
                ' upper-cased for the comparison.
                strKey = txt.Name & "|" & txt.FindForm().Name & "|" & txt.Parent.Name
                If UCase(txtIndexArray(0, j)) = UCase(strKey) Then
                    GetTxtIndex = Val(txtIndexArray(1, j))
                    Exit Function
                End If
            Next
        Else
            If txt Is Nothing And Not (txtIndexArray Is Nothing) Then
                j = UBound(txtIndexArray, 2) + 1
            End If
        End If

        If txt Is Nothing Then
            If UCase(frmname) = "FRMMAIN" Then
                frm = frmmain
            Else
                MsgBoxvb6("error", vbOKOnly, Product_Name)
            End If
        Else
            frm = txt.FindForm()
        End If


        For Each fc In frm.FormComponents
            If TypeOf fc Is TextBoxArray Then
                For i = fc.lbound To fc.ubound
                    On Error Resume Next
                    If fc(i) Is Nothing Then
                    End If
                    If Err.Number = 0 Then
                        ' Once the element is readable, the normal handler is restored, so later
                        ' failures are logged instead of skipped.
                        On Error GoTo ErrHandler


                        If txt Is Nothing Then
                            If VB.UCase(fc(i).name) = UCase(ctrlname) Then

                                txt = fc(i)
                            End If
                        End If

                        If fc(i) Is txt Then
                            GetTxtIndex = fc.getindex(txt)
                            ReDim Preserve txtIndexArray(1, j)
                            txtIndexArray(1, j) = GetTxtIndex
                            txtIndexArray(0, j) = txt.Name & "|" & txt.FindForm().Name & "|" & getAllParent(txt, txt.FindForm().Name)
                            txtExists = True
                            Exit Function
                        End If

                    End If
                Next
            End If
        Next

        Exit Function

ErrHandler:
        modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "GetTxtIndex", False, True)
    End Function

    ''' <summary>
    ''' Grows the label to a whole number of text lines so its text fits at the current width. The
    ''' loop adds one line each time the single-line text width still exceeds the accumulated width.
    ''' For example, with PreferredWidth 250 and Width 100, it stops at 300, giving three lines.
    ''' showtooltip_new turns AutoSize off before calling this, so the height set here is kept.
    ''' </summary>
    Public Sub SetlblHeight_Wordwrap(ByVal lbl As Label)
        Dim nlbl As Integer
        Try
            lbl.Height = lbl.PreferredHeight
            nlbl = lbl.Width
            Do Until lbl.PreferredWidth <= nlbl
                lbl.Height = lbl.Height + lbl.PreferredHeight
                nlbl = nlbl + lbl.Width
            Loop
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "getlblHeight_Wordwrap", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a VB MsgBox. Once the main form is loaded, frmmain.Timer1 is disabled during the modal
    ''' wait and then restored to its earlier state, so its ticks do not run while the user answers.
    ''' On error, it returns MsgBoxResult's default value without logging.
    ''' </summary>
    Public Function MsgBoxvb6(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = vbOKOnly, Optional ByVal title As Object = Nothing) As MsgBoxResult
        Dim ftimer As Boolean
        On Error GoTo ErrHandler

        If Frmmain_Loaded Then
            ' Could be in or not in the timer of an event.
            ' Stop timer and wait for user response.
            ftimer = frmmain.Timer1.Enabled
            frmmain.Timer1.Enabled = False
            MsgBoxvb6 = VB.MsgBox(prompt, buttons, title)
            frmmain.Timer1.Enabled = ftimer
        Else
            Return VB.MsgBox(prompt, buttons, title)
        End If


        Exit Function

ErrHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Decodes only "%20" into spaces, changing the caller's string in place. Other percent escapes
    ''' are left as they are.
    ''' </summary>
    Public Sub getEncoded_character(ByRef pathstr As String)
        On Error GoTo ErrHandler
        If VB.InStr(pathstr, "%20", CompareMethod.Text) > 0 Then
            pathstr = Replace(pathstr, "%20", " ", 1, -1, CompareMethod.Text)
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "getEncoded_character", False, True)
    End Sub

    ''' <summary>
    ''' Shows the text in lblToolTip at (x, y), moving the label left or wrapping it so it stays
    ''' within the grid's form. An empty tooltip hides the label.
    ''' </summary>
    Public Sub showtooltip_new(ByRef lblToolTip As Label, ByRef MSFG As AxwingridCAERPV1.Axwingrid, ByVal tooltip As String, Optional ByRef rw As Integer = 0, Optional ByRef x As Single = 0, Optional ByRef y As Single = 0)
        Try


            If tooltip <> "" Then
                ' A Label treats a single & as a mnemonic prefix, so doubling it shows a literal
                ' ampersand. The check below compares this escaped text, which matches what an
                ' earlier call stored.
                If InStr(1, tooltip, "&") > 0 Then
                    tooltip = Replace(tooltip, "&", "&&")
                End If
                ' If the same text is already visible, the label is neither moved nor redrawn.
                If (lblToolTip.Visible = True AndAlso lblToolTip.Text = tooltip) Then
                Else
                    lblToolTip.Text = tooltip
                    lblToolTip.Top = y
                    lblToolTip.Left = x
                    ' AutoSize is turned on first so that Width measures the full single-line text
                    ' before the overflow check.
                    lblToolTip.AutoSize = True
                    If (lblToolTip.Width + lblToolTip.Left) > MSFG.FindForm().Width Then
                        ' Moves the label left so that its right edge sits TokenSandBoxInert
                        ' inside the form's width.
                        lblToolTip.Left = MSFG.FindForm().Width - lblToolTip.Width - TokenSandBoxInert
                        If (lblToolTip.Width + lblToolTip.Left) > MSFG.FindForm().Width Then
                            ' If the label still overflows, its width is fixed to the form's width
                            ' and SetlblHeight_Wordwrap adds the lines it needs.
                            lblToolTip.AutoSize = False
                            lblToolTip.Width = MSFG.FindForm().Width
                            SetlblHeight_Wordwrap(lblToolTip)
                        End If
                    End If
                    lblToolTip.BringToFront()
                    lblToolTip.Visible = True
                    lblToolTip.Refresh()
                End If
            Else
                lblToolTip.Visible = False
            End If

        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "showtooltip_new", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates new ADODB.Recordset objects in slots 1 through 9 of rssalaryitems. Slot 0, if the
    ''' array has one, is left untouched.
    ''' </summary>
    Public Sub set_Recordset()
        Try
            rssalaryitems(1) = New ADODB.Recordset
            rssalaryitems(2) = New ADODB.Recordset
            rssalaryitems(3) = New ADODB.Recordset
            rssalaryitems(4) = New ADODB.Recordset
            rssalaryitems(5) = New ADODB.Recordset
            rssalaryitems(6) = New ADODB.Recordset
            rssalaryitems(7) = New ADODB.Recordset
            rssalaryitems(8) = New ADODB.Recordset
            rssalaryitems(9) = New ADODB.Recordset
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "set_Recordset", False, True)

        End Try
    End Sub
    ''' <summary>
    ''' Releases the same nine slots that set_Recordset fills, leaving each one Nothing.
    ''' </summary>
    Public Sub unset_Recordset()
        Try
            rssalaryitems(1) = Nothing
            rssalaryitems(2) = Nothing
            rssalaryitems(3) = Nothing
            rssalaryitems(4) = Nothing
            rssalaryitems(5) = Nothing
            rssalaryitems(6) = Nothing
            rssalaryitems(7) = Nothing
            rssalaryitems(8) = Nothing
            rssalaryitems(9) = Nothing
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "unset_Recordset", False, True)

        End Try
    End Sub
    ''' <summary>
    ''' Converts a horizontal pixel count to twips through the VB6 compatibility helper, which uses
    ''' the screen's DPI. At 96 DPI a pixel is 15 twips, so 10 becomes 150. On failure it logs and
    ''' returns 0.
    ''' </summary>
    Public Function Conv_PixelsToTwipsX(ByVal x As Double) As Double
        Dim l As Double
        Conv_PixelsToTwipsX = 0
        Try
            l = 0
            Conv_PixelsToTwipsX = PixelsToTwipsX((x))
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "Conv_PixelsToTwipsX", False, True)
            GoTo ErrHandler
        End Try
        Exit Function
ErrHandler:
    End Function
    ''' <summary>
    ''' The vertical counterpart of Conv_PixelsToTwipsX, also returning 0 on failure.
    ''' </summary>
    Public Function Conv_PixelsToTwipsY(ByVal y As Double) As Double
        Dim l As Double
        Conv_PixelsToTwipsY = 0
        Try
            l = 0
            Conv_PixelsToTwipsY = PixelsToTwipsY((y))
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "Conv_PixelsToTwipsY", False, True)
            GoTo ErrHandler
        End Try
        Exit Function
ErrHandler:
    End Function
    ''' <summary>
    ''' Converts horizontal twips back to pixels, so at 96 DPI 150 twips becomes 10. On failure it
    ''' logs and returns 0.
    ''' </summary>
    Public Function Conv_TwipsToPixelsX(ByVal x As Double) As Double
        Dim l As Double
        Conv_TwipsToPixelsX = 0
        Try
            l = 0
            Conv_TwipsToPixelsX = TwipsToPixelsX((x))
        Catch ex As Exception
            modFunction.msglog(Err.Description & VB.Space(TokenStatistics) & "Conv_TwipsToPixelsX", False, True)
            GoTo ErrHandler
        End Try
        Exit Function
ErrHandler:
    End Function


End Module
