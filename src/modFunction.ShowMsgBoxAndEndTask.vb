Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Module modFunction

    Public Function EndTask(ByRef sWindowName As String) As Integer
        On Error GoTo L2

        Dim iHwnd, iRetVal, iWindState As Integer
        Dim msFunName As String

        ' A null class name makes FindWindow match on the window title alone.
        iHwnd = FindWindow(vbNullString, sWindowName)

        ' FindWindow returns 0 when no top-level window has this exact title. Comparing with False
        ' tests for that 0, and the function then returns its default of 0.
        If iHwnd = False Then
            'Window isn't active
            Exit Function
        End If

        If IsWindow(iHwnd) = False Then
            'Window isn't valid
            EndTask = False
        Else
            iWindState = GetWindowLong(iHwnd, GWL_STYLE)

            ' A disabled window, such as one behind its own modal dialog, is not sent WM_CLOSE,
            ' yet the function still returns True below.
            If (iWindState And WS_DISABLED) = 0 Then
                ' PostMessage queues the close and returns at once, so True from this function
                ' means the window was found and valid, not that it has closed.
                iRetVal = PostMessage(iHwnd, WM_CLOSE, 0, 0) 'Close the window
                System.Windows.Forms.Application.DoEvents()
            End If

            EndTask = True
        End If
        Exit Function
L2:
        msFunName = Err.Description & Space(10) & "EndTask"
        msglog(msFunName, False, True)
        ' On any error the result is 0, the same as when no window was found.
        EndTask = Nothing
    End Function

    Private Function RequiredCompKey(ByVal CompKey As String) As String
        On Error GoTo L0
        Dim X As Integer
        Dim Code As String

        Code = ""
        For X = 1 To Len(CompKey)
            ' Each character adds its code times (position + 1) to the fifth power to a running
            ' total, which is kept as text and read back with Val. For "AB": 65 * 2^5 = 2080, then
            ' 2080 + 66 * 3^5 = 18118, so the key is "18118". An empty key skips the loop and
            ' returns "".
            Code = Val(Code) + Asc(Mid(CompKey, X, 1)) * (X + 1) ^ 5
        Next X
        RequiredCompKey = Code
        Exit Function
L0:
        Dim msFunName As String
        msFunName = Err.Description & Space(10) & "RequiredCompKey"
        msglog(msFunName, False, True)
        RequiredCompKey = Nothing
    End Function

    'This function will display the msgbox from which user can select the action
    'MsgType 0 - OK
    'MsgType 1 - OK/Cancel
    'MsgType 2 - Abort/Retry/Ignore
    'MsgType 3 - Yes/No/Cancel
    'MsgType 4 - Yes/No
    'MsgType 5 - Retry/Cancel
    'if you want to give a common and return from it don not hard code the caption.
    'MsgType 6 - Yes\No\Continue
    'Function returns 0 : when user selects Timeout
    '                1 : Yes/Ok/Abort
    '                2 : No/Cancel/Retry
    '                3 : Cancel/Ignore
    '                4 : Continue
    '                they are specific to the code so not provided as #Constants
    Public Function ShowMsgBox(ByVal msgStr As String, ByVal RowNameInCompInfo As String, ByVal TimePeriod As Byte, ByVal msgType As Integer, Optional ByRef title As String = "", Optional ByRef MoreDetails As String = "", Optional ByRef ShowNever As Byte = 0, Optional ByVal HlpCmdLn As String = "", Optional ByVal DefltBtn As Integer = 0, Optional ByVal MsgPicture As Integer = 0, Optional ByVal ParentFrm As String = "") As Integer
        '********************************************************************
        'Module         : modFunction()
        'Function       : ShowMsgBox()
        'Comments       : This function will display the msgbox from which user
        '                 can select the action.
        'Parameters     : msgStr    - The String to be displayed on messagebox
        '                 RowNameInCompInfo - Displays in Company Information - Don't ask again, Don't show again
        '                 TimePeriod - Time period for till don't ask flag is true
        '                 msgType   - Type of Message Box
        '                 title     - Title to be displayed on messagebox
        '                 HlpCmdLn - Help file and the target to be opened
        '                 MsgType 0 - OK - only Ok button display
        '                 MsgType 1 - OK/Cancel
        '                 MsgType 2 - Abort/Retry/Ignore
        '                 MsgType 3 - Yes/No/Cancel
        '                 MsgType 4 - Yes/No
        '                 MsgType 5 - Retry/Cancel
        '                  Give is run time caption according to msgtype.
        '                 MsgType 6 - Yes\No\Continue
        '                 MsgType 7 - Continue Only Only continue button shown.
        '
        'Returns        : 0  - when user selects timeout
        '                 1  - when selects Yes/Ok button
        '                 2  - when selects No button
        '                 3  - when selects Cancel button
        '                 4  - when selects Continue button
        '                      these values apply to that message box (response is shown accordingly)   .
        '********************************************************************

        On Error GoTo ShowMsgBoxError

        ' Variable to store the caption which is seperated with '|'. String is
        ' split into array to get individual element
        Dim strShowMsg As String, arrShowMsg() As String
        'variable to store number of elements in array arrShowMsg()
        Dim iNoOfButton As Integer, frmHeight As Integer
        Dim msFunName As String

        strShowMsg = ""

        ' title is ByRef, so an empty caller variable receives the product title.
        If title = "" Then 'Default all the messages title as Product title
            title = Trim(ProductTitle)
        End If

        If Trim(MoreDetails) <> "" Then
            frmmsg.lblMore.Text = MoreDetails 'to show the details of msg on clicking display details button
            frmmsg.lblMoreDet.Visible = True
        End If

        ' Any positive ShowNever hides the "never show" check box for this message.
        If ShowNever > 0 Then
            frmmsg.chkShowNever.Visible = False
        End If

        If Trim(HlpCmdLn) <> "" Then
            frmmsg.cmdHelp.Visible = True
            frmmsg.cmdHelp.Tag = HlpCmdLn
        Else
            frmmsg.cmdHelp.Tag = ""
        End If

        ' A missing or unreadable icon file must not stop the message. The error is ignored and
        ' the dialog is shown without the new picture.
        On Error Resume Next

        If MsgPicture = vbCritical Then
            frmmsg.ImgMsgPic.Image = ImageFromFile(curdir1 & "\Icons\vbCritical.ico")
        ElseIf MsgPicture = vbQuestion Then
            frmmsg.ImgMsgPic.Image = ImageFromFile(curdir1 & "\Icons\vbQuestion.ico")
        ElseIf MsgPicture = vbExclamation Then
            frmmsg.ImgMsgPic.Image = ImageFromFile(curdir1 & "\Icons\vbExclamation.ico")
        ElseIf MsgPicture = vbInformation Then
            frmmsg.ImgMsgPic.Image = ImageFromFile(curdir1 & "\Icons\vbInformation.ico")
        Else
            frmmsg.ImgMsgPic.Visible = False
        End If

        On Error GoTo ShowMsgBoxError

        Select Case (msgType)

            Case 0 ' OK only

                MessageRetVal = 0
                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                ' The form reads Tag to know which button set is active.
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                frmmsg.cmdok.Visible = True
                frmmsg.cmdok.TabIndex = 0
                frmmsg.cmdok.Font = VB6.FontChangeBold(frmmsg.cmdok.Font, True)

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                frmmsg.Set_FormWidth(0, MsgPicture)

                ' ShowDialog blocks until frmmsg closes. The form stores the user's choice in
                ' MessageRetVal, which is read only after this returns.
                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal

            Case 4 ' Yes and No
                ' The result is reset before showing, so closing the dialog without a button, as
                ' on timeout, reads back as 0.
                MessageRetVal = 0

                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                frmmsg.cmdYes.Visible = True
                frmmsg.cmdNo.Visible = True

                ' Any DefltBtn other than vbDefaultButton1 makes No the default.
                If DefltBtn = vbDefaultButton1 Then
                    frmmsg.cmdYes.TabIndex = 0
                    frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                Else
                    frmmsg.cmdNo.TabIndex = 0
                    frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, True)
                End If

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                'Remove the system menu (close box) from the window style
                Dim lngExiting As Integer
                lngExiting = GetWindowLong(frmmsg.Handle.ToInt32, GWL_STYLE)
                ' &H80000 is the WS_SYSMENU style bit. Clearing it removes the close box, so a
                ' Yes/No box can only be left through one of its two buttons.
                lngExiting = lngExiting And (Not &H80000)
                Call SetWindowLong(frmmsg.Handle.ToInt32, GWL_STYLE, lngExiting)
                frmmsg.Refresh()

                frmmsg.Set_FormWidth(4, MsgPicture)

                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal

            Case 3 ' Yes and No and Cancel
                MessageRetVal = 0

                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                frmmsg.cmdYes.Visible = True
                ' All three buttons are reset to regular weight first, so only the chosen default
                ' ends up bold. A DefltBtn matching none of the three leaves no button bold and no
                ' button first in tab order.
                frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, False)

                frmmsg.cmdNo.Visible = True
                frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, False)

                frmmsg.cmdcancel.Font = VB6.FontChangeBold(frmmsg.cmdcancel.Font, False)
                frmmsg.cmdcancel.Visible = True

                If DefltBtn = vbDefaultButton1 Then
                    frmmsg.cmdYes.TabIndex = 0
                    frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                ElseIf DefltBtn = vbDefaultButton2 Then
                    frmmsg.cmdNo.TabIndex = 0
                    frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, True)
                ElseIf DefltBtn = vbDefaultButton3 Then
                    frmmsg.cmdcancel.TabIndex = 0
                    frmmsg.cmdcancel.Font = VB6.FontChangeBold(frmmsg.cmdcancel.Font, True)
                End If

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                frmmsg.Set_FormWidth(3, MsgPicture)

                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal

            Case 6 'if you want user to continue to other action also in switch statement
                'during long process that can be killed.
                MessageRetVal = 0

                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                frmmsg.cmdYes.Visible = True
                frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, False)

                frmmsg.cmdNo.Visible = True
                frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, False)

                frmmsg.cmdcontinue.Font = VB6.FontChangeBold(frmmsg.cmdcontinue.Font, False)
                frmmsg.cmdcontinue.Visible = True

                If DefltBtn = vbDefaultButton1 Then
                    frmmsg.cmdYes.TabIndex = 0
                    frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                ElseIf DefltBtn = vbDefaultButton2 Then
                    frmmsg.cmdNo.TabIndex = 0
                    frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, True)
                ElseIf DefltBtn = vbDefaultButton3 Then
                    frmmsg.cmdcontinue.TabIndex = 0
                    frmmsg.cmdcontinue.Font = VB6.FontChangeBold(frmmsg.cmdcontinue.Font, True)
                End If

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                frmmsg.Set_FormWidth(6, MsgPicture)

                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal

            Case 7 ' Only Ok - No Cancel (other wise no body can move if his process is required to be discontinued)
                ' Continue - should be shown if required
                MessageRetVal = 0

                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                'To handle Yes and No capion into OK buton
                frmmsg.cmdok.Text = frmmsg.cmdcontinue.Text

                ' With Continue's caption borrowed, this is a single Continue button, laid out
                ' with the OK-only width (type 0).
                frmmsg.cmdok.Visible = True
                frmmsg.cmdok.TabIndex = 0
                frmmsg.cmdok.Font = VB6.FontChangeBold(frmmsg.cmdok.Font, True)

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                frmmsg.Set_FormWidth(0, MsgPicture)

                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal

            Case Else ' If the caption is dynamic
                ' Find dynamically using ModFilter.FindCaption

                MessageRetVal = 0
                frmmsg.lblmsg.Text = msgStr
                frmmsg.Text = title
                frmmsg.Tag = msgType
                frmmsg.RowNameInCompInfo = RowNameInCompInfo
                frmmsg.TimePeriod = TimePeriod

                'autosize is set to true , to avoid cliping  when width is greater than window.
                frmmsg.lbldummy.Visible = False
                ' Auto-sizing the hidden label lets its width serve as a measure of each caption's
                ' text width.
                frmmsg.lbldummy.AutoSize = True

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

                ' FindCaption fills strShowMsg with '|'-separated captions for this msgType, and
                ' the button count is the UBound of the split.
                Call FindCaption(msgType, strShowMsg)
                arrShowMsg = Split(strShowMsg, "|")

                If strShowMsg = "" Then
                    ' No captions gives -1, which matches no case below, so only the message text
                    ' is shown. Four or more captions also match no case.
                    iNoOfButton = -1
                Else
                    iNoOfButton = UBound(arrShowMsg)
                End If

                Select Case (iNoOfButton)
                    Case 0 ' If message box contains Only 1 button
                        frmmsg.lbldummy.Text = arrShowMsg(0)
                        ' The auto-sized label width plus 400 twips of padding sizes the only
                        ' button.
                        frmmsg.cmdYes.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmsg.lbldummy.Width) + 400)
                        frmmsg.cmdYes.Text = arrShowMsg(0)
                        frmmsg.cmdYes.Visible = True
                        frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                        frmmsg.cmdYes.TabIndex = 0

                        frmmsg.Set_FormWidth(0, MsgPicture)

                    Case 1 'If message box contains 2 buttons
                        '****************************************************************************
                        'To get the minimum Caption width for any button, based on its content Length
                        '------To resize the Msg Box criteria

                        frmmsg.lbldummy.Text = arrShowMsg(0)

                        ' Width is estimated from character count. "OK" gives 2 * 200 + 300 = 700
                        ' twips, and "Retry" gives 5 * 150 + 200 = 950 twips.
                        If Len(arrShowMsg(0)) < 5 Then
                            frmmsg.cmdYes.Width = VB6.TwipsToPixelsX(Len(arrShowMsg(0)) * 200 + 300)
                        Else
                            frmmsg.cmdYes.Width = VB6.TwipsToPixelsX(Len(arrShowMsg(0)) * 150 + 200)
                        End If
                        frmmsg.cmdYes.Text = arrShowMsg(0)
                        '----------For the First Command Button

                        frmmsg.lbldummy.Text = arrShowMsg(1)

                        If Len(arrShowMsg(1)) < 5 Then
                            frmmsg.cmdNo.Width = VB6.TwipsToPixelsX(Len(arrShowMsg(1)) * 200 + 300)
                        Else
                            frmmsg.cmdNo.Width = VB6.TwipsToPixelsX(Len(arrShowMsg(1)) * 150 + 200)
                        End If
                        frmmsg.cmdNo.Text = arrShowMsg(1)

                        '--------For the second Command Button

                        frmmsg.cmdNo.Visible = True
                        frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, False)
                        frmmsg.cmdYes.Visible = True
                        frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, False)

                        If DefltBtn = vbDefaultButton1 Then
                            frmmsg.cmdYes.TabIndex = 0
                            frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                        ElseIf DefltBtn = vbDefaultButton2 Then
                            frmmsg.cmdNo.TabIndex = 0
                            frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, True)
                        End If

                        '* ********************Resizing The Msg Box.....***********************
                        frmmsg.Set_FormWidth(4, MsgPicture)

                    Case 2
                        ' Next case - all three messages are displayed

                        frmmsg.lbldummy.Text = arrShowMsg(0)
                        frmmsg.cmdYes.Width = frmmsg.lbldummy.Width
                        frmmsg.cmdYes.Text = arrShowMsg(0)

                        frmmsg.lbldummy.Text = arrShowMsg(1)
                        frmmsg.cmdNo.Width = frmmsg.lbldummy.Width
                        frmmsg.cmdNo.Text = arrShowMsg(1)

                        frmmsg.lbldummy.Text = arrShowMsg(2)
                        frmmsg.cmdcancel.Width = frmmsg.lbldummy.Width
                        frmmsg.cmdcancel.Text = arrShowMsg(2)

                        'All buttons of the Msgbox will have the same width.
                        'Determine which button caption takes highest space.
                        'Assign that value to all variables
                        If VB6.PixelsToTwipsX(frmmsg.cmdYes.Width) > VB6.PixelsToTwipsX(frmmsg.cmdNo.Width) Then
                            frmHeight = VB6.PixelsToTwipsX(frmmsg.cmdYes.Width)
                        Else
                            frmHeight = VB6.PixelsToTwipsX(frmmsg.cmdNo.Width)
                        End If
                        If frmHeight < VB6.PixelsToTwipsX(frmmsg.cmdcancel.Width) Then
                            frmHeight = VB6.PixelsToTwipsX(frmmsg.cmdcancel.Width)
                        End If

                        ' The widest of the three measured captions plus 400 twips is given to all
                        ' three. For example, widths of 900, 1200 and 700 twips make every button
                        ' 1600 twips.
                        frmmsg.cmdYes.Width = VB6.TwipsToPixelsX(frmHeight + 400)
                        frmmsg.cmdNo.Width = VB6.TwipsToPixelsX(frmHeight + 400)
                        frmmsg.cmdcancel.Width = VB6.TwipsToPixelsX(frmHeight + 400)

                        frmmsg.cmdYes.Visible = True
                        frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, False)
                        frmmsg.cmdNo.Visible = True
                        frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, False)
                        frmmsg.cmdcancel.Visible = True
                        frmmsg.cmdcancel.Font = VB6.FontChangeBold(frmmsg.cmdcancel.Font, False)

                        If DefltBtn = vbDefaultButton1 Then
                            frmmsg.cmdYes.TabIndex = 0
                            frmmsg.cmdYes.Font = VB6.FontChangeBold(frmmsg.cmdYes.Font, True)
                        ElseIf DefltBtn = vbDefaultButton2 Then
                            frmmsg.cmdNo.TabIndex = 0
                            frmmsg.cmdNo.Font = VB6.FontChangeBold(frmmsg.cmdNo.Font, True)
                        ElseIf DefltBtn = vbDefaultButton3 Then
                            frmmsg.cmdcancel.TabIndex = 0
                            frmmsg.cmdcancel.Font = VB6.FontChangeBold(frmmsg.cmdcancel.Font, True)
                        End If

                        frmmsg.Set_FormWidth(3, MsgPicture)
                End Select

                'Set Help button's width same as the other buttons' width, if they are resized
                If Trim(HlpCmdLn) <> "" AndAlso frmHeight > 0 Then
                    ' frmHeight is set only when three captions were laid out. Otherwise it is 0,
                    ' and the Help button keeps its own width.
                    frmmsg.cmdHelp.Width = VB6.TwipsToPixelsX(frmHeight + 400)
                End If

                frmmsg.ShowDialog(DecideParentForm(ParentFrm))

                If IsFormLoaded("frmmsg", "") = False Then
                    frmmsg.Dispose()
                End If

                ShowMsgBox = MessageRetVal
        End Select
        Exit Function

ShowMsgBoxError:
        msFunName = Err.Description & Space(10) & "ShowMsgBox"
        msglog(msFunName, False, True)
        ' This returns whatever MessageRetVal holds at the error. If the error came before the
        ' reset in a case branch, that is the previous call's answer.
        ShowMsgBox = MessageRetVal

    End Function

    Private Function process_all_dummy_formula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, ByRef startPos As Integer) As String
        Dim formulaName As String
        Dim formulaString As String
        Dim formulaList() As String
        Dim Utag As Integer
        Dim cnt As Integer

        ' This always returns "". Its work is done through get_result_from_formula on msfg1.
        process_all_dummy_formula = ""
        On Error GoTo process_all_dummy_formula_err
        'if it contain no end tag
        formulaName = Trim(Mid(code, startPos))
        ' A blank remainder returns "" without running any formula.
        If Trim(formulaName) = "" Then Exit Function

        formulaList = Split(formulaName, "\")
        '------------Fetch Ubound Value-------------------
        If formulaName = "" Then
            Utag = -1
        Else
            Utag = UBound(formulaList)
        End If
        '-------------------------------------------------
        For cnt = 0 To Utag
            formulaString = Trim(formulaList(cnt))
            'During cascading, processing of @L is not needed while processing repeating rows as the current row always contains @L.
            ' And we have to calculate cascaded formula on every row on grid.
            formulaString = Replace(formulaString, "@L", "@", 1, -1, CompareMethod.Text)

            'run all the formula unconditionally
            Call get_result_from_formula(msfg1, formulaString)
        Next
        formulaList = Nothing
        Exit Function
process_all_dummy_formula_err:
        ' An error in one formula skips all the formulas after it.
        msglog(Err.Description & " process_all_dummy_formula", False, True)
    End Function
End Module
