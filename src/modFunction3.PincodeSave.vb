' Keeps a key/value text held in grid cell (8,17) of frmmain.msfg1 in step with the pincode, post
' office and locality text boxes, where each entry is read or written through
' ModProcessFormula.GetOrSetArgValue between "%S%KEY%M%" and "%E%" markers. Save_PincodeDetails
' writes the edited field, looks up codes with Get_Pincodedetails and stores them, or clears them
' when the lookup cannot run or returns nothing. Cell (8,19) remembers the "ß"-separated item list
' from the last lookup, so the next save can first remove the DC_ keys it produced.
' Check_PincodeMsgShown uses a PINMSGSHOWN entry in the same cell so that its message is raised
' once.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction3

    ''' <summary>
    ''' Index names the text box that changed. The assessment year is compared as a string, so a
    ''' value such as "2030" takes the 2024 branch and "2050" or later takes the full branch.
    ''' </summary>
    Public Sub Save_PincodeDetails(ByVal Index As Integer)
        On Error GoTo err_handler

        Dim Pincode_det As String
        Dim br_fee As String, county As String
        Dim retstr As String
        Dim arl() As String, ARcou() As String
        Dim ubarl As String
        Dim rlen As Integer, clen As Integer
        Dim iiii As Integer


        br_fee = ""
        county = ""
        ' With four-digit years the string comparison matches numeric order, so "2023" returns
        ' here and leaves the grid untouched.
        If filemodule.ay_First_part < "2024" Then
            Exit Sub
        End If
        If filemodule.ay_First_part >= "2050" Then
            If Index = 8 Then
                ' When the fifth argument is True, GetOrSetArgValue returns the whole cell text
                ' with one key replaced, so the result is assigned back to the cell.
                frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%PINCODE%M%", "%E%", , True, frmmain.txtname(8).Text)
            ElseIf Index = 22 Then
                frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY%M%", "%E%", , True, frmmain.txtname(22).Text)
            ElseIf Index = 21 Then
                frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%POSTOFC%M%", "%E%", , True, frmmain.txtname(21).Text)
            End If

            '   Index definition:
            '   22 - Locality / Town
            '   21 - Post Office
            '   8 - PinCode


            ' The per-item keys listed in column 19 by the previous lookup are cleared first.
            arl = VB.Split(frmmain.msfg1.TextMatrix(8, 19), "ß")
            ' Blank items are skipped. Each key is "DC_" plus the item with its spaces removed and
            ' upper-cased, so "Ab c" becomes DC_ABC. A key is rewritten only when it currently
            ' holds a value.
            For iiii = LBound(arl) To UBound(arl)
                If Trim(arl(iiii)) <> "" Then
                    ubarl = "DC_" + UCase(Replace(arl(iiii), " ", ""))
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%" + ubarl + "%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%" + ubarl + "%M%", "%E%", , True, "")
                    End If
                End If
            Next
            ubarl = ""
            ' All three fields must be filled before a lookup runs. Otherwise the Else branch
            ' clears the six code keys and empties cell (8,19).
            If Not (Trim(frmmain.txtname(8).Text) = "") And Not (Trim(frmmain.txtname(21).Text) = "") And Not (Trim(frmmain.txtname(22).Text) = "") Then

                ' br_fee and county start empty and are read afterwards as "ß"-separated lists. If
                ' they stay empty, no DC_ keys are written.
                Pincode_det = Get_Pincodedetails(Trim(frmmain.txtname(8).Text), Trim(frmmain.txtname(22).Text), Trim(frmmain.txtname(21).Text), br_fee, county)
                arl = VB.Split(Pincode_det, "|")
                If (Pincode_det = "") Then
                    rlen = -1
                Else
                    rlen = UBound(arl)
                End If

                If Not (Trim(Pincode_det) = "") Then

                    ' The six fields are taken by position and must appear in this order; a record
                    ' with fewer than six "|" parts sends control to the error handler.
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_CD%M%", "%E%", , True, arl(0))
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_CD%M%", "%E%", , True, arl(1))
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%", , True, arl(2))
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%POST_CD%M%", "%E%", , True, arl(3))
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%", , True, arl(4))
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_NAME%M%", "%E%", , True, arl(5))

                Else
                    ' An empty lookup result clears the same six keys. ubarl is reused as the loop
                    ' variable and then reset.
                    For Each ubarl In New String() {"DISTRICT_CD", "STATE_CD", "LOCALITY_CD", "POST_CD", "STATE_NAME", "DISTRICT_NAME"}
                        If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%" + ubarl + "%M%", "%E%")) = "" Then
                            frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%" + ubarl + "%M%", "%E%", , True, "")
                        End If
                    Next
                    ubarl = ""
                End If

                ' Storing the list here lets the next call clear exactly these DC_ keys in the
                ' loop above.
                frmmain.msfg1.TextMatrix(8, 19) = br_fee
                arl = Nothing
                arl = VB.Split(br_fee, "ß")
                If br_fee = "" Then
                    rlen = -1
                Else
                    rlen = UBound(arl)
                End If
                ARcou = VB.Split(county, "ß")
                If county = "" Then
                    clen = -1
                Else
                    clen = UBound(ARcou)
                End If


                ' rlen is -1 for an empty list, so the loop does not run. Items are paired with
                ' county by position: br_fee "A ßB" and county "1ß2" give DC_A=1 and DC_B=2.
                For iiii = LBound(arl) To rlen

                    If Trim(arl(iiii)) <> "" Then
                        ubarl = "DC_" + UCase(Replace(arl(iiii), " ", ""))
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%" + ubarl + "%M%", "%E%", , True, ARcou(iiii))
                    End If

                Next

                arl = Nothing
                ARcou = Nothing


            Else

                ' The six keys are cleared only when the cell holds any text at all.
                If Not (Trim(frmmain.msfg1.TextMatrix(8, 17)) = "") Then

                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_CD%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_CD%M%", "%E%", , True, "")
                    End If
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_CD%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_CD%M%", "%E%", , True, "")
                    End If
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%", , True, "")
                    End If
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%POST_CD%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%POST_CD%M%", "%E%", , True, "")
                    End If
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%", , True, "")
                    End If
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_NAME%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%DISTRICT_NAME%M%", "%E%", , True, "")
                    End If

                End If
                ' The DC_ keys were already cleared above, so the stored list is no longer needed.
                frmmain.msfg1.TextMatrix(8, 19) = ""
            End If


        ElseIf filemodule.ay_First_part >= "2024" Then
            '----------------------------
            ' Only Pincode, Locality have to be pre-filled in these AY's.
            If Index = 22 Then
                ' In this range only the locality is written into the cell; pincode and post
                ' office edits write nothing.
                frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY%M%", "%E%", , True, frmmain.txtname(22).Text)
            End If
            ubarl = ""
            ' Only the pincode and locality are required here. The whole lookup result is stored
            ' as LOCALITY_CD, and br_fee and county are not used afterwards.
            If Not (Trim(frmmain.txtname(8).Text) = "") And Not (Trim(frmmain.txtname(22).Text) = "") Then

                Pincode_det = Get_Pincodedetails(Trim(frmmain.txtname(8).Text), Trim(frmmain.txtname(22).Text), br_fee, county, "")

                If Not (Trim(Pincode_det) = "") Then
                    frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%", , True, Pincode_det)
                Else
                    If Not (Trim(frmmain.msfg1.TextMatrix(8, 17)) = "") Then
                        If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%")) = "" Then
                            frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%", , True, "")
                        End If
                    End If
                End If

            Else
                ' If either required field is blank, any stored LOCALITY_CD is cleared so that no
                ' stale code remains.
                If Not (Trim(frmmain.msfg1.TextMatrix(8, 17)) = "") Then
                    If Not Trim(ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%")) = "" Then
                        frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%LOCALITY_CD%M%", "%E%", , True, "")
                    End If
                End If
            End If

        End If
        Exit Sub
' The error text is logged together with the routine name. Any writes to the cell made before the
' failure are kept.
err_handler:
        retstr = Err.Description & Space(10) & "Save_PincodeDetails"
        Call msglog(retstr)
    End Sub


    ''' <summary>
    ''' Returns True when the message was shown earlier or all three fields are filled. It returns
    ''' False when the message is raised now, on error, or for years before "2050", where the
    ''' Boolean keeps its default False.
    ''' </summary>
    Public Function Check_PincodeMsgShown(Optional ByVal PYImport As Boolean = False) As Boolean
        On Error GoTo err_handler
        If filemodule.ay_First_part < "2050" Then
            Exit Function
        End If
        Check_PincodeMsgShown = False

        '------------
        ' Return True if the pincode message has already been shown
        Dim strPinMsgVal As String
        strPinMsgVal = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%PINMSGSHOWN%M%", "%E%")
        ' The comparison is case- and space-insensitive, so " true " also counts as already shown.
        If UCase(Trim(strPinMsgVal)) = "TRUE" Then
            Check_PincodeMsgShown = True
            Exit Function
        End If

        Dim msgact As String
        If Trim(frmmain.txtname(8).Text) = "" Or Trim(frmmain.txtname(21).Text) = "" Or Trim(frmmain.txtname(22).Text) = "" Then
            ' When the value starts with "/", the text up to the next "/" is kept: "/1150/x" gives
            ' "1150", and "/1150" gives "1150".
            msgact = frmmain.msfg1.TextMatrix(1, 31)

            If Mid(msgact, 1, 1) = "/" Then
                If InStr(2, msgact, "/") > 0 Then
                    msgact = Mid(msgact, 2, InStr(2, msgact, "/") - 2)
                Else
                    msgact = Mid(msgact, 2)
                End If
            End If
            ' The flag is set before the message is raised, so every later call returns True until
            ' the entry is cleared.
            frmmain.msfg1.TextMatrix(8, 17) = ModProcessFormula.GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 17), "%S%PINMSGSHOWN%M%", "%E%", , True, "TRUE")
            Call setflags_forfile_edit(False)
            ' Val returns 0 for non-numeric text, which suppresses the message unless PYImport is
            ' set; "1150" shows it, while "1176" and "0" do not.
            If (Val(msgact) < 1176 And Not Val(msgact) = 0) Or PYImport Then
                modTB.MsgWelrezo("2186")
            End If
            Exit Function
        Else
            Check_PincodeMsgShown = True
        End If



        Exit Function
err_handler:
        ' Any runtime error makes the caller see False, the same result as when the message has
        ' just been raised.
        Check_PincodeMsgShown = False
        Dim retStr As String
        retStr = Err.Description & Space(10) & "Check_PincodeMsgShown"
        Call msglog(retStr)

    End Function

End Module
