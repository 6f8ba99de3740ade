' Prunes optional elements with empty or zero values from an XML grid, and lays out the XML error
' window. XMLDeleteMinOcc walks the grid rows and reads each row's tag text from column 7.
' Single-line elements whose value is empty, zero or equal to column 8 are dropped. A parent
' element that ParentMinOccDelete approves is dropped together with every row down to its matching
' closing tag. When GST_Software or json is 1, rows stay in place with column 0 set to "$DEL$"
' instead of being removed. XMLErrorWindowPlacement sizes frmmain's grids, checkboxes, frame and
' buttons as fractions of the primary screen.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module ModXML
    ''' <summary>
    ''' Row 0 is skipped, so scanning starts at row 1. Both the bound l and the index i are adjusted
    ''' whenever rows are removed, so that no row is skipped or read past the end. On any runtime
    ''' error the message goes into error_desc and the log.
    ''' </summary>
    Public Sub XMLDeleteMinOcc(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, Optional ByRef Specialxmlflag As Byte = 0, Optional ByVal json As Byte = 0, Optional ByRef error_desc As String = "")
        On Error GoTo PROC_ERR
        Dim i As Integer, j As Integer, K As Integer, l As Integer, m As Integer, ichkjumpflag As Boolean
        Dim sXmlStr As String, strTagName As String, strgridTagName As String
        Dim istrReturn As String, sstrWholeTag As String

        ' l is an exclusive upper bound. It is recomputed after each block removal because
        ' RemoveItem shrinks the grid.
        l = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        i = 1
        Do While i < l
            sstrWholeTag = msfgxml.TextMatrix(i, 7)
            ' Takes the text between the leading "<" and the first ">". For "<Amt>0</Amt>", the
            ' ">" is at 5, so Mid(…, 2, 3) gives "Amt". A row with no ">" makes the length
            ' negative, and Mid then raises an error that lands in PROC_ERR.
            sXmlStr = Mid(Trim(sstrWholeTag), 2, InStr(1, Trim(sstrWholeTag), ">") - 2)
            ' For flags 3 and 4, a trailing "/" of a self-closing tag is stripped. Otherwise
            ' strgridTagName keeps any attributes for matching the opening tag, and sXmlStr is cut
            ' at the first space to get the bare name used in the closing tag.
            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                If Right(sXmlStr, 1) = "/" Then
                    sXmlStr = Mid(sXmlStr, 1, Len(sXmlStr) - 1)
                    strgridTagName = sXmlStr
                Else
                    strgridTagName = sXmlStr
                    If InStr(1, sXmlStr, " ") > 0 Then
                        sXmlStr = Mid(sXmlStr, 1, InStr(1, sXmlStr, " ") - 1)
                    End If
                End If
            Else
                ' A closing-tag row such as "</Parent>" yields "Parent". That row contains no
                ' "<Parent>", so it matches neither branch below and is passed over.
                If Mid(sXmlStr, 1, 1) = "/" Then
                    sXmlStr = Mid(sXmlStr, 2)
                End If
                strgridTagName = sXmlStr
            End If
            If InStr(1, UCase(sstrWholeTag), UCase("<" & strgridTagName & ">")) > 0 And InStr(1, UCase(sstrWholeTag), UCase("</" & sXmlStr & ">")) > 0 Then
                ' Length = pos("</") − pos(">") − 1. For "<Amt>0.00</Amt>", ">" is at 5 and "</"
                ' is at 10, so Mid(…, 6, 4) gives "0.00".
                istrReturn = Mid(sstrWholeTag, InStr(1, sstrWholeTag, ">") + 1, InStr(1, sstrWholeTag, "</") - 2 - InStr(1, sstrWholeTag, ">") + 1)
                ' Counts as empty when blank, "0", equal to column 8, or only zeros around one
                ' dot. "0.00" becomes "." after Replace and qualifies, but "00" becomes "" and
                ' does not.
                If Trim(istrReturn) = "" Or Replace(Trim(istrReturn), "0", "") = "." Or Trim(istrReturn) = "0" Or istrReturn = msfgxml.TextMatrix(i, 8) Then
                    ' Rows whose column 4 contains "/RM/" (case-insensitive) are never dropped.
                    ' Otherwise column 19 must be "0", or column 4 must contain a "0".
                    If InStr(1, msfgxml.TextMatrix(i, 4), "/RM/", CompareMethod.Text) = 0 And (msfgxml.TextMatrix(i, 19) = "0" Or InStr(1, msfgxml.TextMatrix(i, 4), "0") > 0) Then
                        If GST_Software = 1 Or json = 1 Then
                            msfgxml.TextMatrix(i, 0) = "$DEL$"
                        Else
                        msfgxml.RemoveItem(i)
                        l = l - 1
                        ' Stepping back offsets the i + 1 at the loop end, so the row that shifted
                        ' up into index i is examined next.
                        i = i - 1
                        End If
                    End If
                End If
            ElseIf InStr(1, UCase(sstrWholeTag), UCase("<" & strgridTagName & ">")) > 0 And InStr(1, UCase(sstrWholeTag), UCase("</" & sXmlStr & ">")) <= 0 Then
                K = i + 1
                ichkjumpflag = False
                ' ParentMinOccDelete decides whether the whole parent may go. It receives the
                ' first child row K and the bound l.
                If ParentMinOccDelete(msfgxml, sXmlStr, K, l, 0, False, Specialxmlflag, json) Then
                    If InStr(1, msfgxml.TextMatrix(i, 4), "/RM/", CompareMethod.Text) = 0 And (msfgxml.TextMatrix(i, 19) = "0" Or InStr(1, msfgxml.TextMatrix(i, 4), "0") > 0) Then
                        m = i
                        ichkjumpflag = False
                        If GST_Software = 0 And json = 0 Then
                        If ichkjumpflag = False Then
                            ' Removes from the open tag up to the matching closing tag, with m
                            ' tracking depth for same-name nesting.
                            m = 0
                            ' m tracks same-name nesting. Only a row exactly equal to "<name>"
                            ' raises it, and any row containing "</name>" lowers it. With
                            ' <P>,<P>,</P>,</P>, m goes 1, 2, then 1 at the inner close, and the
                            ' loop stops at the outer close with m = 1. In this branch the inner
                            ' mode test is always false, so rows are removed and i stays put.
                            Do While InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) <= 0 Or m > 1
                                If UCase(Trim(msfgxml.TextMatrix(i, 7))) = UCase("<" & sXmlStr & ">") Then m = m + 1
                                If InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) > 0 Then m = m - 1
                                If GST_Software = 1 Or json = 1 Then
                                    msfgxml.TextMatrix(i, 0) = "$DEL$"
                                    i = i + 1
                                Else
                                msfgxml.RemoveItem(i)
                                End If

                            Loop
                            ' The loop stops on the closing row without deleting it, so that row
                            ' is handled here.
                            If InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) > 0 Then
                                If GST_Software = 1 Or json = 1 Then
                                    msfgxml.TextMatrix(i, 0) = "$DEL$"
                                    i = i + 1
                                Else
                                msfgxml.RemoveItem(i)
                                End If
                            End If
                            l = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                            ' After removal the next block has shifted into i, and i − 1 plus the
                            ' loop's increment lands on it.
                            i = i - 1
                        End If
                        Else
                        ' Same depth walk as above, but in marking mode. i advances past each
                        ' marked row, so the closing tag's row is also passed before i − 1 and the
                        ' increment.
                        If ichkjumpflag = False Then
                            m = 0
                            j = 0

                            Do While InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) <= 0 Or m > 1
                                If UCase(Trim(msfgxml.TextMatrix(i, 7))) = UCase("<" & sXmlStr & ">") Then m = m + 1
                                If InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) > 0 Then m = m - 1
                                If GST_Software = 1 Or json = 1 Then
                                    msfgxml.TextMatrix(i, 0) = "$DEL$"
                                    i = i + 1
                                Else
                                msfgxml.RemoveItem(i)
                                End If
                            Loop
                            If InStr(1, UCase(Trim(msfgxml.TextMatrix(i, 7))), UCase("</" & sXmlStr & ">")) > 0 Then
                                If GST_Software = 1 Or json = 1 Then
                                    msfgxml.TextMatrix(i, 0) = "$DEL$"
                                    i = i + 1
                                Else
                                    msfgxml.RemoveItem(i)
                                End If
                            End If
                            l = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                            i = i - 1
                        End If
                        End If
                    Else
                        ' Resumes the scan from K as it stands after ParentMinOccDelete. The
                        ' loop's increment then moves one row further.
                        i = K
                        l = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                    End If
                Else
                    i = K
                    l = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                End If
            End If
            i = i + 1
            ' Wrapping to 0 at Maximum keeps the increment below from exceeding the bar's range on
            ' grids longer than Maximum.
            If (frmReport.pbar_frm1(2).Value >= frmReport.pbar_frm1(2).Maximum) Then frmReport.pbar_frm1(2).Value = 0
            frmReport.pbar_frm1(2).Value = frmReport.pbar_frm1(2).Value + 1


        Loop
        Exit Sub
' error_desc carries the message and the method name back to the caller. Rows already removed or
' marked stay so.
PROC_ERR:
        error_desc = Err.Description & Space(10) & "XMLDeleteMinOcc"
        msglog(Err.Description & Space(10) & "XMLDeleteMinOcc", False, True)
    End Sub

    ''' <summary>
    ''' Each size converts the screen's pixel size to twips, divides by a ratio and converts back.
    ''' The result tracks the screen resolution rather than the design size. Errors are only logged.
    ''' </summary>
    Public Sub XMLErrorWindowPlacement()
        On Error GoTo PROC_ERR
        ' Setting the panel for XML_Error screen
        frmmain.msfgxml.Left = VB6.TwipsToPixelsX(25)
        ' For a 768-pixel-high screen, 768 / 1.363636 gives about 563 pixels, roughly 73% of the
        ' height. Left = 25 twips is under 2 pixels at 15 twips per pixel.
        frmmain.msfgxml.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.363636)
        frmmain.msfgxml.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 1.024328)
        frmmain.msfgxml.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 22.22222)
        frmmain.msfgWarning.Left = VB6.TwipsToPixelsX(25)
        frmmain.msfgWarning.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.363636)
        frmmain.msfgWarning.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 1.024328)
        frmmain.msfgWarning.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 22.22222)


        ' All three checkboxes get the same position, so they overlap at one spot.
        frmmain.chkShowAll(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 21.05263)
        frmmain.chkShowAll(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.188119)
        frmmain.chkShowAll(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 21.05263)
        frmmain.chkShowAll(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.188119)
        frmmain.chkShowAll(2).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 21.05263)
        frmmain.chkShowAll(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.188119)

        frmmain.FrmXML.Left = VB6.TwipsToPixelsX(25)
        frmmain.FrmXML.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 34.90909)
        frmmain.FrmXML.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 1.013942)
        frmmain.FrmXML.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.088929)

        frmmain.cmdXmlExcel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 3.980099)
        ' The Excel button sits 150 twips above the point 1/1.212121 of the way down the screen.
        ' The Proceed, Cancel and Change buttons copy its Top, so this line must run before
        ' theirs.
        frmmain.cmdXmlExcel.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 1.212121) - 150)
        frmmain.cmdXmlExcel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 8.695652)
        frmmain.cmdXmlExcel.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 16.66667)


        ' Setting the Left from top panel for Proceed button
        frmmain.cmdProc.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2.739726)

        ' Setting height and width as per Excel button
        frmmain.cmdProc.Top = frmmain.cmdXmlExcel.Top
        ' Proceed is 150 twips wider than the Excel button. Cancel's Left is computed from
        ' Proceed's Left plus Width, so Proceed must be placed first.
        frmmain.cmdProc.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.cmdXmlExcel.Width) + 150)
        frmmain.cmdProc.Height = frmmain.cmdXmlExcel.Height
        ' Setting the Left from top panel for Cancel button
        frmmain.cmdclose.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.cmdProc.Left) + VB6.PixelsToTwipsX(frmmain.cmdProc.Width))
        ' Setting height and width as per Excel button
        frmmain.cmdclose.Top = frmmain.cmdXmlExcel.Top
        frmmain.cmdclose.Width = frmmain.cmdXmlExcel.Width
        frmmain.cmdclose.Height = frmmain.cmdXmlExcel.Height

        ' Change shares the Excel button's row and size, but its horizontal position comes from
        ' the screen width.
        frmmain.cmdChange.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 1.381693)

        frmmain.cmdChange.Top = frmmain.cmdXmlExcel.Top
        frmmain.cmdChange.Width = frmmain.cmdXmlExcel.Width
        frmmain.cmdChange.Height = frmmain.cmdXmlExcel.Height
        frmmain.lblPages.Top = frmmain.lblErrWarningButton(0).Top
        ' Right-aligns lblPages with a 1500-twip margin inside FrmXML's width, so FrmXML must be
        ' sized first. Its Top follows lblErrWarningButton(0), which this method does not
        ' position.
        frmmain.lblPages.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.FrmXML.Width) - (VB6.PixelsToTwipsX(frmmain.lblPages.Width) + 1500))
        Exit Sub
PROC_ERR:
        ' Unlike XMLDeleteMinOcc, no error text is returned to the caller. Placement stops at the
        ' failing control.
        msglog(Err.Description & Space(10) & "XMLErrorWindowPlacement", False, True)
    End Sub

End Module
