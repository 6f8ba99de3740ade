' Holds helpers that set font, fill and activation on late-bound Excel objects, using the numeric
' codes in EXCELPROPERTY, along with interop structures. It also records switches deleted after a
' GSTR2B JSON import and toggles the e-invoice menu. The GST helpers read the supplier type from
' row 7 of frmmain's grid and store lists in frmfbt's grid as special-string values. Every routine
' catches its errors and passes them to msglog instead of raising them.
Partial Module modFunction
    Public Sub setexcelfontproperty(ByVal xlobj As Object, ByVal FontPoperty As Short, ByVal propertyval As String)
        Try

            ' Codes match the F constants in EXCELPROPERTY, and any other code does nothing.
            Select Case FontPoperty
                Case 1
                    '1() bold

                    xlobj.font.Bold() = propertyval


                Case 2
                    ' 2 (colorindex)

                    xlobj.Font.ColorIndex() = Val(propertyval)
                Case 3
                    xlobj.Font.color() = Val(propertyval)


                Case 4

                    xlobj.Font.Size() = Val(propertyval)

                Case 5

                    ' Bold, Italic and FontStyle get the raw string, so late binding must convert
                    ' it, for example "True".
                    xlobj.Font.italic() = propertyval

                Case 6

                    xlobj.Font.FontStyle() = propertyval

            End Select

        Catch ex As Exception
            ' The caller's procedure name from the stack trace is added to the log entry.
            msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(Environment.StackTrace) & Space(10) & "setexcelfontproperty", False, True)

        End Try
    End Sub
    'This sub is used to set back ground color in excel 
    Public Sub setexcelbackcolor(ByVal xlobj As Object, ByVal CellBackColor As Integer)
        Try
            xlobj.Interior.color() = (CellBackColor)

        Catch ex As Exception
            msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(Environment.StackTrace) & Space(10) & "setexcelbackcolor", False, True)

        End Try
    End Sub
    Public Sub Excelsheetactivate(ByVal xlobj As Object)
        Try
            ' Only the ByVal parameter is reassigned, so the caller's reference does not change.
            xlobj = xlobj.activate()

        Catch ex As Exception
            msglog(Err.Description & " ," & Get_Procedure_Fromstacktrace(Environment.StackTrace) & Space(10) & "Excelsheetactivate", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fields are Integer and String in the order of the Windows shell file-operation structure, so
    ''' interop can marshal it.
    ''' </summary>
    Public Structure SHFILEOPSTRUCT
        Dim hwnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Integer
        Dim fAnyOperationsAborted As Integer
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As Integer
    End Structure



    ''' <summary>
    ''' The F constants are the FontPoperty codes that setexcelfontproperty accepts.
    ''' </summary>
    Public Structure EXCELPROPERTY
        Public Const HorizontalAlignment As Byte = 1
        Public Const VerticalAlignment As Byte = 2
        Public Const FBold As Short = 1
        Public Const FColorIndex As Short = 2
        Public Const Fcolor As Short = 3
        Public Const FSize As Short = 4
        Public Const FItalic As Short = 5
        Public Const FFontStyle As Short = 6
    End Structure
    ''' <summary>
    ''' Holds a 64-bit Windows file time as low and high 32-bit halves.
    ''' </summary>
    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    Public Structure PROCESSENTRY32
        Dim dwSize As Integer
        Dim cntUsage As Integer
        Dim th32ProcessID As Integer
        Dim th32DefaultHeapID As Integer
        Dim th32ModuleID As Integer
        Dim cntThreads As Integer
        Dim th32ParentProcessID As Integer
        Dim pcPriClassBase As Integer
        Dim dwFlags As Integer
        ''' <summary>
        ''' Marshals szExeFile inline as exactly 260 characters, so the struct size stays fixed.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=260)> _
        <VBFixedString(260)> Dim szExeFile As Char()
    End Structure
    ''' <summary>
    ''' msfg is only read here, even though it is passed ByRef.
    ''' </summary>
    Public Sub save_deleted_sw_name(ByVal current_row As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Try
            ' All six nested conditions must hold before anything is written, and then GSTSave
            ' runs once.
            If GST_Software = 1 AndAlso ay_First_part >= 2022 Then
                If UCase(Trim(frmmain.msfg1.TextMatrix(7, GSTNO_ColNO))) = UCase(Trim("Regular Supplier")) Then

                    If UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                        If Trim(msfg.TextMatrix(current_row, Part_Range_ColNO)) = "3.80.31.*.00.00" Then
                            ' A non-empty JSONIMPDT value means the GSTR2B JSON has already been
                            ' imported.
                            If getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(GETRowNum_Group(UCase(Trim("GSTR2B"))), JSONIMP_ColNo)), "JSONIMPDT", 0) <> "" Then
                                Dim name_col As String = Trim(msfg.TextMatrix(current_row, Name_Col_No))
                                Dim valueAfterImp As String
                                valueAfterImp = getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(GETRowNum_Group(UCase(Trim("GSTR2B"))), JSONIMP_ColNo)), "DLTD_SW_AFT_IMP", 0)
                                ' Wrapping both sides in commas matches whole entries only, with
                                ' case ignored. For example, with list "A,AB" and name "B", ",B,"
                                ' is not found in ",A,AB,", so the list becomes "A,AB,B".
                                If InStr(1, "," & valueAfterImp & ",", "," & name_col & ",", CompareMethod.Text) = 0 Then
                                    If Trim(valueAfterImp) = "" Then
                                        valueAfterImp = name_col
                                    Else
                                        valueAfterImp = valueAfterImp & "," & name_col
                                    End If

                                    ' The updated DLTD_SW_AFT_IMP value is written back into the
                                    ' same GSTR2B cell, and the other special values in it stay as
                                    ' they were.
                                    frmfbt.msfg1.TextMatrix(GETRowNum_Group(UCase(Trim("GSTR2B"))), JSONIMP_ColNo) = SetSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(GETRowNum_Group(UCase(Trim("GSTR2B"))), JSONIMP_ColNo)), "DLTD_SW_AFT_IMP", valueAfterImp)
                                    GSTSave()

                                End If
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "save_deleted_sw_name", False, True)
        End Try
    End Sub

    Public Sub Enable_Einvoice()
        Try
            ' The EINVOICE menu is shown and enabled only for year 2024 or later with a Regular
            ' Supplier, and it is hidden and disabled otherwise.
            If ay_First_part < 2024 OrElse (UCase(Trim(frmmain.msfg1.TextMatrix(7, GSTNO_ColNO))) <> UCase(Trim("Regular Supplier"))) Then
                MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Visible = False
                MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Enabled = False
            Else
                MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Visible = True
                MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Enabled = True
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Enable_Einvoice", False, True)
        End Try
    End Sub

End Module
