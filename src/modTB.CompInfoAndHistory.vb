Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' The company-information grids, the feature and lock checks, the return type, the status, the
' histories kept in the main grid, and the settings of the data path.
Partial Module modTB

    '-------------------Start-----------------------------------
    'Purpose       : Reads the row sCode of a company-information grid: column 1 into sUser,
    '                column 2 into sDefault, columns 4 onward into extracol (item 1 is column 4).
    '                Several rows of one code (the data-path list) are told apart by sUser;
    '                a blank sUser there reads the row of this install (CompInfoRow).
    '                A missing row gives blanks.
    '------------------End------------------------------------
    Public Sub GetCompInfoFromGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, ByRef sUser As String, Optional ByRef sDefault As String = "", Optional ByRef extracol As Collection = Nothing)
        On Error GoTo ErrPart
        Dim r As Integer
        Dim c As Integer
        If msfg1 Is MDIItax.MSFG_DPList AndAlso msfg1.Rows = 0 Then LoadCompInfoFileToGrid(msfg1, 4)
        r = CompInfoRow(msfg1, sCode, sUser, sDefault)
        If r = -1 Then
            sUser = ""
            sDefault = ""
        Else
            sUser = msfg1.get_TextMatrix(r, 1)
            If msfg1.Cols > 2 Then sDefault = msfg1.get_TextMatrix(r, 2) Else sDefault = ""
        End If
        If Not extracol Is Nothing Then
            Do While extracol.Count > 0
                extracol.Remove(1)
            Loop
            ' At least the four extra columns of a file row, so items 1 to 4 can always be read.
            For c = CompInfoFirstExtraCol To Math.Max(msfg1.Cols - 1, CompInfoArraySize)
                If r <> -1 And c < msfg1.Cols Then extracol.Add(msfg1.get_TextMatrix(r, c)) Else extracol.Add("")
            Next
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "GetCompInfoFromGrid", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Writes the row sCode of a company-information grid (added when missing) and,
    '                unless Avoid_Save, the grid to its file. DP_MergeAllUsers carries the extra
    '                values to every row of the same data-path id.
    '------------------End------------------------------------
    Public Sub SaveCompInfoToGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, ByVal sUser As String, Optional ByVal sDefault As String = "", Optional ByRef extraValues As Collection = Nothing, Optional ByRef Avoid_Save As Boolean = False, Optional ByRef bShowMsg As Boolean = False, Optional ByRef DP_MergeAllUsers As Boolean = False)
        On Error GoTo ErrPart
        Dim r As Integer
        Dim i As Integer
        If msfg1 Is MDIItax.MSFG_DPList AndAlso msfg1.Rows = 0 Then LoadCompInfoFileToGrid(msfg1, 4)
        If msfg1.Cols < CompInfoArraySize + 1 Then msfg1.Cols = CompInfoArraySize + 1
        r = CompInfoRow(msfg1, sCode, sUser, sDefault, True)
        If r = -1 Then
            msfg1.Rows = msfg1.Rows + 1
            r = msfg1.Rows - 1
            msfg1.set_TextMatrix(r, 0, sCode)
        End If
        msfg1.set_TextMatrix(r, 1, sUser)
        msfg1.set_TextMatrix(r, 2, sDefault)
        If Not extraValues Is Nothing Then
            If msfg1.Cols < CompInfoFirstExtraCol + extraValues.Count Then msfg1.Cols = CompInfoFirstExtraCol + extraValues.Count
            For i = 1 To extraValues.Count
                msfg1.set_TextMatrix(r, CompInfoFirstExtraCol + i - 1, CStr(extraValues(i)))
            Next
            If DP_MergeAllUsers AndAlso Trim(sDefault) <> "" Then
                For r = 0 To msfg1.Rows - 1
                    If UCase(Trim(msfg1.get_TextMatrix(r, 0))) = UCase(Trim(sCode)) AndAlso msfg1.get_TextMatrix(r, 2) = sDefault Then
                        For i = 1 To extraValues.Count
                            msfg1.set_TextMatrix(r, CompInfoFirstExtraCol + i - 1, CStr(extraValues(i)))
                        Next
                    End If
                Next
            End If
        End If
        If Not Avoid_Save Then
            If Not FileReadWrite(CompInfoFilePath(msfg1), False, CompInfoArraySize, "", "WA", Nothing, "", msfg1, "", "", True, False, "SaveCompInfoToGrid", False, Nothing) Then
                If bShowMsg Then MsgBoxvb6("The settings could not be saved to " & CompInfoFilePath(msfg1) & ".", MsgBoxStyle.Exclamation, ProductTitle)
            End If
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "SaveCompInfoToGrid", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Loads a company-information file into its grid. FileType 0 CompInfo.txt of
    '                the user, 1 ServerSettings.txt of the data path, 2 Appinfo.txt of the
    '                program, 3 the all-users file, 4 the data-path list of the registration folder
    '------------------End------------------------------------
    Public Sub LoadCompInfoFileToGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal FileType As Byte)
        On Error GoTo ErrPart
        Dim arr(CompInfoArraySize) As String
        If Not FileReadWrite(CompInfoFilePath(msfg1, FileType), False, CompInfoArraySize, "", "RA", arr, "", msfg1, "", "", False, False, "LoadCompInfoFileToGrid", False, Nothing) Then
            msfg1.Rows = 0
            msfg1.Cols = CompInfoArraySize + 1
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "LoadCompInfoFileToGrid", False, True)
    End Sub

    ' The file of a company-information grid; FileType picks it when the grid is not one of
    ' MDIItax's.
    Private Function CompInfoFilePath(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal FileType As Integer = -1) As String
        If FileType = -1 Then
            If msfg1 Is MDIItax.Msfg_ServerSetting Then
                FileType = 1
            ElseIf msfg1 Is MDIItax.Msfg_AppInfo Then
                FileType = 2
            ElseIf msfg1 Is MDIItax.Msfg_AllUser Then
                FileType = 3
            ElseIf msfg1 Is MDIItax.MSFG_DPList Then
                FileType = 4
            Else
                FileType = 0
            End If
        End If
        Select Case FileType
            Case 1
                Return data_folder_path & "\OtherData\ServerSettings.txt"
            Case 2
                Return curdir1 & "\" & AppInfoFile
            Case 3
                Return curdir1 & "\UserData\" & AllUserFile
            Case 4
                Return New Scripting.FileSystemObject().GetParentFolderName(CStr(CommonObj.get_regFilePath_fromDll())) & "\CAERP_DPList.txt"
            Case Else
                Return GetFileOriginalPath("CompInfo.txt", False)
        End Select
    End Function

    ' The row of sCode; of several such rows the one whose id (column 2) is sDefault, else the
    ' one whose value is sUser, else the first. In the data-path list, where each path has its
    ' own row and column 7 names the installs that use it, a blank sUser asks for this install's
    ' row, and ForSave gives -1 for a path not listed yet.
    Private Function CompInfoRow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, ByVal sUser As String, Optional ByVal sDefault As String = "", Optional ByVal ForSave As Boolean = False) As Integer
        Dim r As Integer
        Dim first As Integer = -1
        Dim byuser As Integer = -1
        For r = 0 To msfg1.Rows - 1
            If UCase(Trim(msfg1.get_TextMatrix(r, 0))) = UCase(Trim(sCode)) Then
                If first = -1 Then first = r
                If Trim(sDefault) <> "" AndAlso msfg1.Cols > 2 AndAlso Trim(msfg1.get_TextMatrix(r, 2)) = Trim(sDefault) Then Return r
                If byuser = -1 AndAlso Trim(sUser) <> "" AndAlso UCase(Trim(msfg1.get_TextMatrix(r, 1))) = UCase(Trim(sUser)) Then byuser = r
                If byuser = -1 AndAlso Trim(sUser) = "" AndAlso msfg1 Is MDIItax.MSFG_DPList AndAlso msfg1.Cols > 7 AndAlso WhetherCurrAppPathInDPList(msfg1.get_TextMatrix(r, 7)) Then byuser = r
            End If
        Next
        If byuser <> -1 Then Return byuser
        If ForSave AndAlso msfg1 Is MDIItax.MSFG_DPList AndAlso Trim(sUser) <> "" Then Return -1
        Return first
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether the licence of this copy covers the feature for the assessment year
    '                AYStr (the current one when blank). The demo copy is limited by its own
    '                counts where it saves, prints and files (demoExtentCheck); a registered copy
    '                covers the years up to its highest registered year. AvoidMsg checks silently.
    '------------------End------------------------------------
    Public Function ThisFeatureApplicable(ByVal FeatureName As String, Optional ByRef AvoidMsg As Boolean = False, Optional ByRef AYStr As String = "") As Boolean
        On Error GoTo ErrPart
        Dim ayfirst As Integer
        Dim regyear As Integer
        ThisFeatureApplicable = False
        If Trim(AYStr) <> "" Then ayfirst = CInt(Val(Left(Trim(AYStr), 4))) Else ayfirst = ay_First_part
        If UnRegister Then
            ThisFeatureApplicable = True
            Exit Function
        End If
        If GST_Software = 1 Then
            regyear = getRegisteredAstYr("", True)
        Else
            regyear = CommonObj.get_HighestRegYear_fromDll
        End If
        If regyear > 0 AndAlso ayfirst <= regyear Then
            ThisFeatureApplicable = True
            Exit Function
        End If
        If Not AvoidMsg Then
            MsgBoxvb6("This copy is not registered for the assessment year " & ayfirst & "-" & (ayfirst + 1) & ". '" & FeatureName & "' is not available.", MsgBoxStyle.Exclamation, ProductTitle)
        End If
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "ThisFeatureApplicable", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Before an edit of a locked (finalised) file: offers to unlock it through the
    '                Lock menu's own dialog. LockTheForm is set when the form must stay locked.
    'Outputs       : True when the file may be edited
    '------------------End------------------------------------
    Public Function UnlockWithMsg(ByRef frm As Object, Optional ByVal CallerType As Byte = 0, Optional ByVal bManualUnlock As Boolean = False, Optional ByRef LockTheForm As Boolean = False) As Boolean
        On Error GoTo ErrPart
        Dim unlockmsg As String
        UnlockWithMsg = True
        If Not islocked Then Exit Function
        If CheckReadOnlyFile() Then
            LockTheForm = True
            UnlockWithMsg = False
            Exit Function
        End If
        ' Trial balance (1) and the Excel import of the main window (4) name what the unlock is for.
        Select Case CallerType
            Case 1
                unlockmsg = "edit the trial balance"
            Case 4
                unlockmsg = "import data"
            Case Else
                unlockmsg = ""
        End Select
        frmmain.MnuLockClickEvent(3, unlockmsg, False, bManualUnlock)
        If islocked Then
            LockTheForm = True
            UnlockWithMsg = False
        End If
        Exit Function
ErrPart:
        LockTheForm = True
        UnlockWithMsg = False
        msglog(Err.Description & Space(10) & "UnlockWithMsg", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : After a file was unlocked: when the user chose the current date as filing
    '                date (UnlockedTheForm 2), it is put in the file; the flag is then cleared
    '------------------End------------------------------------
    Public Sub ProcessAfterUnlocking(Optional ByVal FromLockMenu As Boolean = False)
        On Error GoTo ErrPart
        If UnlockedTheForm = 2 Then
            frmmain.txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
            formtogrid(frmmain, frmmain.msfg1, 0, 13)
            setflags_forfile_edit(False)
        End If
        UnlockedTheForm = 0
        If FromLockMenu AndAlso frmmain.msfg1.Visible Then frmmain.msfg1.Focus()
        Exit Sub
ErrPart:
        UnlockedTheForm = 0
        msglog(Err.Description & Space(10) & "ProcessAfterUnlocking", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : The return type of the open file from the main grid: "Revised" (2,3),
    '                "Updated Return", "Rectified" (2,4), "Defective" (6,9), and their pairs.
    '                Shown on the main window unless only the name is asked (ForFileName).
    '------------------End------------------------------------
    Public Sub RevisedRetificationLabel(Optional ByRef strOut As String = "", Optional ByVal ForFileName As Boolean = False)
        On Error GoTo ErrPart
        Dim rettype As String
        Dim rectified As Boolean
        Dim defective As Boolean
        strOut = ""
        With frmmain.msfg1
            If .Rows < 7 Then Exit Sub
            rettype = UCase(Trim(.get_TextMatrix(2, 3)))
            rectified = UCase(Trim(.get_TextMatrix(2, 4))) = "RECTIFIED"
            defective = UCase(Trim(.get_TextMatrix(6, 9))) = "DEFECTIVE"
        End With
        If rettype = "UPDATED RETURN" Then
            strOut = "Updated Return"
        ElseIf rettype = "REVISED" Then
            strOut = "Revised" & IIf(defective, "_Defective", IIf(rectified, "_Rectified", ""))
        ElseIf defective Then
            strOut = "Defective"
        ElseIf rectified Then
            strOut = "Rectified"
        End If
        If Not ForFileName Then
            frmmain.lblreg(0).Text = Replace(strOut, "_", " - ")
            frmmain.lblreg(0).Visible = (strOut <> "")
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "RevisedRetificationLabel", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : The senior-citizen code saved with the file: 0 none, 1 senior, 2 very senior
    '------------------End------------------------------------
    Public Function get_chkSenior_val_forsave(ByVal frm As Object) As String
        On Error GoTo ErrPart
        get_chkSenior_val_forsave = "0"
        If frm.chkSenior_new(1).CheckState = CheckState.Checked Then
            get_chkSenior_val_forsave = "2"
        ElseIf frm.chkSenior_new(0).CheckState = CheckState.Checked Then
            get_chkSenior_val_forsave = "1"
        End If
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "get_chkSenior_val_forsave", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : The filing date follows the "current date" setting: ticked and dated today
    '                (1 April of the assessment year when today is earlier), or left blank
    '------------------End------------------------------------
    Public Sub set_dof()
        On Error GoTo ErrPart
        Dim firstday As Date
        If defaultfillingdate Then
            frmmain.chkfillingdate.CheckState = CheckState.Checked
            If ay_First_part > 0 Then
                firstday = DateSerial(ay_First_part, 4, 1)
                If Today < firstday Then
                    frmmain.txtfildate.Text = VB6.Format(firstday, "dd-mmm-yyyy")
                Else
                    frmmain.txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
                End If
            End If
        Else
            frmmain.chkfillingdate.CheckState = CheckState.Unchecked
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "set_dof", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Makes status the current one: its status characters from status_chr, and
    '                the status label (substatus when given)
    '------------------End------------------------------------
    Public Sub forstatuschange(ByVal status As String, Optional ByVal FromYrch As Boolean = False, Optional ByVal ForNewFile As Boolean = False, Optional ByVal substatus As String = "")
        On Error GoTo ErrPart
        Dim listchr As String = ""
        If Trim(status) = "" Then Exit Sub
        select_status = Trim(status)
        CurStatus_Char = Get_status_chr(select_status, listchr)
        CurStatus_List_Char = listchr
        If Trim(substatus) <> "" Then
            frmmain.lblchangestatus.Text = Trim(substatus)
        Else
            frmmain.lblchangestatus.Text = select_status
        End If
        If ForNewFile Then frmmain.mnunew.Tag = select_status & "?" & Trim(substatus)
        If Not FromYrch Then setflags_forfile_edit(False)
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "forstatuschange", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Whether the file may be written: True when it does not exist yet, or is
    '                neither read-only nor held open by another program
    '------------------End------------------------------------
    Public Function ChkFileForOverwrite(ByVal filename As String) As Boolean
        Dim fs As System.IO.FileStream
        ChkFileForOverwrite = True
        If Not System.IO.File.Exists(filename) Then Exit Function
        Try
            If (System.IO.File.GetAttributes(filename) And System.IO.FileAttributes.ReadOnly) <> 0 Then
                ChkFileForOverwrite = False
            Else
                fs = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
                fs.Close()
            End If
        Catch ex As Exception
            ChkFileForOverwrite = False
        End Try
        If Not ChkFileForOverwrite Then
            MsgBoxvb6("The file " & filename & " is read-only or open in another program and cannot be overwritten.", MsgBoxStyle.Exclamation, ProductTitle)
        End If
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether the trial balance is laid out vertically (setting TB_FORMAT)
    '------------------End------------------------------------
    Public Function IsTBvertical() As Boolean
        On Error GoTo ErrPart
        IsTBvertical = (UCase(Trim(GetOptionsGridValue("TB_FORMAT"))) = "VERTICAL")
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "IsTBvertical", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether a trial-balance index is a tree index ("3", "3.2", "6.1.4" ...): whole
    '                numbers joined by dots, not the total row "8"
    '------------------End------------------------------------
    Public Function IsNormalIndex(ByVal IndexStr As String) As Boolean
        Dim parts() As String
        Dim p As String
        IsNormalIndex = False
        IndexStr = Trim(IndexStr)
        If IndexStr = "" Then Exit Function
        parts = Split(IndexStr, ".")
        If parts(0) = "8" Then Exit Function
        For Each p In parts
            If p = "" OrElse Not p Like New String("#"c, p.Length) Then Exit Function
        Next
        IsNormalIndex = True
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : The trial-balance settings of a new (2024 onward) trial balance: the
    '                vertical layout unless the TB_VERTICAL option says otherwise
    '------------------End------------------------------------
    Public Sub ApplydefaultsettingforTB(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrPart
        If Trim(GetCurSetting(MsfgOptionsGrid, "TB_FORMAT", 2, False, "", False)) = "" Then
            If UCase(Trim(GetOptionsGridValue("TB_VERTICAL"))) = "NO" Then
                GetCurSetting(MsfgOptionsGrid, "TB_FORMAT", 2, True, "Horizontal", False)
            Else
                GetCurSetting(MsfgOptionsGrid, "TB_FORMAT", 2, True, "Vertical", False)
            End If
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "ApplydefaultsettingforTB", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Keeps the batch numbers (and program versions) a file was saved with, as
    '                "/"-separated lists in the main grid: 1,7 for the return, 1,23 for the trial
    '                balance. Mode 0 adds the current ones; 1 adds them and hands both lists back;
    '                2 hands the batch list back.
    '------------------End------------------------------------
    Public Sub BatchEXEHistorySaveToGrid(ByVal HistType As String, ByVal Mode As Byte, Optional ByRef StrHistory As String = "", Optional ByRef strCurVerHist As String = "")
        On Error GoTo ErrPart
        Dim r As Integer
        Dim c As Integer
        Dim batchkey As String
        Dim exekey As String
        Dim batchhist As String
        Dim exehist As String
        HistoryCell(HistType, r, c)
        batchkey = "#" & UCase(Trim(HistType)) & "BATCHHIST$"
        exekey = "#" & UCase(Trim(HistType)) & "EXEHIST$"
        With frmmain.msfg1
            batchhist = GetOrSetArgValue(.get_TextMatrix(r, c), batchkey, "|")
            exehist = GetOrSetArgValue(.get_TextMatrix(r, c), exekey, "|")
            If Mode <> 2 Then
                If Mid(batchhist, InStrRev(batchhist, "/") + 1) <> Trim(batchno) Then batchhist = batchhist & "/" & Trim(batchno)
                If Mid(exehist, InStrRev(exehist, "/") + 1) <> Trim(Fileversion_Info) Then exehist = exehist & "/" & Trim(Fileversion_Info)
                .set_TextMatrix(r, c, GetOrSetArgValue(.get_TextMatrix(r, c), batchkey, "|", "", True, batchhist))
                .set_TextMatrix(r, c, GetOrSetArgValue(.get_TextMatrix(r, c), exekey, "|", "", True, exehist))
            End If
        End With
        If Mode <> 0 Then
            StrHistory = batchhist
            strCurVerHist = exehist
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "BatchEXEHistorySaveToGrid", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : The imports of last year's data into the file, each "<year>/<batch>/<date>",
    '                ";"-separated in the main grid (cell as for BatchEXEHistorySaveToGrid).
    '                GetLast hands the last entry back; otherwise this import is added.
    '------------------End------------------------------------
    Public Sub ImportHistorySaveToGrid(ByVal HistType As String, Optional ByVal GetLast As Boolean = False, Optional ByRef LastEntry As String = "")
        On Error GoTo ErrPart
        Dim r As Integer
        Dim c As Integer
        Dim key As String
        Dim hist As String
        Dim srcbatch As String
        HistoryCell(HistType, r, c)
        key = "#" & UCase(Trim(HistType)) & "IMPORTHIST$"
        With frmmain.msfg1
            hist = GetOrSetArgValue(.get_TextMatrix(r, c), key, "|")
            If GetLast Then
                LastEntry = Mid(hist, InStrRev(hist, ";") + 1)
            Else
                ' The batch the imported file was saved with, else this program's.
                srcbatch = GetOrSetArgValue(.get_TextMatrix(1, 7), "#ITRBATCH$", "|")
                If Trim(srcbatch) = "" Then srcbatch = batchno
                hist = IIf(hist = "", "", hist & ";") & (ay_First_part - 1) & "-" & ay_First_part & "/" & Trim(srcbatch) & "/" & VB6.Format(Today, "dd-mmm-yyyy")
                .set_TextMatrix(r, c, GetOrSetArgValue(.get_TextMatrix(r, c), key, "|", "", True, hist))
                LastEntry = Mid(hist, InStrRev(hist, ";") + 1)
            End If
        End With
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "ImportHistorySaveToGrid", False, True)
    End Sub

    ' The main-grid cell keeping a history: the trial balance's at 1,23, the return's at 1,7.
    Private Sub HistoryCell(ByVal HistType As String, ByRef r As Integer, ByRef c As Integer)
        r = 1
        If UCase(Trim(HistType)) = "TB" Then c = 23 Else c = 7
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Logs a change of a MIS table in MISUpdationLog, so other computers of the data
    '                path take it over. static_MIS and LoginDetails are logged in StaticMIS, others
    '                (and those two with InCommonMIS) in the common MIS.
    '------------------End------------------------------------
    Public Sub SaveMisUpdationINUpdationLog(ByVal TblName As String, ByVal PrimarycolVal As String, ByVal Operation As String, ByVal ColName As String, Optional ByVal InCommonMIS As Boolean = False, Optional ByVal ShowErr As Boolean = False)
        On Error GoTo ErrPart
        Dim logcon As ADODB.Connection
        Dim cmd As ADODB.Command
        Dim primarycol As String
        Select Case UCase(Trim(TblName))
            Case "STATIC_MIS"
                primarycol = "PAN"
            Case "LOGINDETAILS"
                primarycol = IIf(GST_Software = 1, "GSTIN", "PAN")
            Case Else
                If UCase(Left(Trim(TblName), 7)) = "EFILING" Or UCase(Left(Trim(TblName), 14)) = "OTHERS_EFILING" Then
                    primarycol = "PAN|FormName|FileType"
                Else
                    primarycol = "AssesseeKey"
                End If
        End Select
        If (UCase(Trim(TblName)) = "STATIC_MIS" Or UCase(Trim(TblName)) = "LOGINDETAILS") And Not InCommonMIS Then
            logcon = ConStaticMIS
        Else
            logcon = ConCommonMIS
        End If
        If logcon Is Nothing OrElse logcon.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        cmd = New ADODB.Command
        cmd.ActiveConnection = logcon
        cmd.CommandText = "insert into MISUpdationLog (TblName, PrimarycolName, PrimarycolVal, Operation, ColName, Date_Time) values (?, ?, ?, ?, ?, ?)"
        cmd.Parameters.Append(cmd.CreateParameter("TblName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, TblName))
        cmd.Parameters.Append(cmd.CreateParameter("PrimarycolName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, primarycol))
        cmd.Parameters.Append(cmd.CreateParameter("PrimarycolVal", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, PrimarycolVal))
        cmd.Parameters.Append(cmd.CreateParameter("Operation", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, Operation))
        cmd.Parameters.Append(cmd.CreateParameter("ColName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, ColName))
        cmd.Parameters.Append(cmd.CreateParameter("Date_Time", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, VB6.Format(Now, "dd-MMM-yyyy hh:mm:ss")))
        cmd.Execute()
        cmd = Nothing
        Exit Sub
ErrPart:
        SpecialErrorMsgLog(Err.Description, "SaveMisUpdationINUpdationLog", "Table=" & TblName & ",Key=" & PrimarycolVal & ",Operation=" & Operation, Nothing, ShowErr, True, False, False, -1)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Whether a table exists in the database of DBCon (db_type 1: SQL Server)
    '------------------End------------------------------------
    Public Function CheckTableExist(ByRef DBCon As ADODB.Connection, ByVal TableName As String, Optional ByVal db_type As Byte = 0) As Boolean
        On Error GoTo ErrPart
        Dim rs As ADODB.Recordset
        Dim cmd As ADODB.Command
        CheckTableExist = False
        If db_type = 1 Then
            cmd = New ADODB.Command
            cmd.ActiveConnection = DBCon
            cmd.CommandText = "select TABLE_NAME from INFORMATION_SCHEMA.TABLES where TABLE_NAME = ?"
            cmd.Parameters.Append(cmd.CreateParameter("TableName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 250, TableName))
            rs = cmd.Execute()
            CheckTableExist = Not (rs.EOF And rs.BOF)
        Else
            rs = DBCon.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("Table_Name").Value) Then
                    If UCase(Trim(rs.Fields("Table_Name").Value)) = UCase(Trim(TableName)) Then
                        CheckTableExist = True
                        Exit Do
                    End If
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "CheckTableExist " & TableName, False, True)
    End Function

    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkpath As String) As Integer

    '-------------------Start-----------------------------------
    'Purpose       : Makes the year folder of the data path (<path>\<assessment year>, under
    '                GstData in the GST product) and its OtherData folder, and takes the path
    '                into use as data_folder_path; AvoidMsg keeps quiet when they cannot be made.
    '                Where names are matched by case (Linux) the code's other spellings of
    '                OtherData link to it, as the build links them in the default data folder.
    'Outputs       : True when both exist
    '------------------End------------------------------------
    Public Function datapathsetting(ByVal DataPath As String, ByVal AssessmentYear As String, Optional ByVal AvoidMsg As Boolean = False) As Boolean
        On Error GoTo ErrPart
        datapathsetting = False
        If Trim(DataPath) = "" Then Exit Function
        If Not System.IO.Directory.Exists(DataPath & "\OtherData") Then System.IO.Directory.CreateDirectory(DataPath & "\OtherData")
        If System.IO.Path.DirectorySeparatorChar = "/"c Then
            For Each otherName As String In New String() {"otherdata", "Otherdata"}
                If Not System.IO.Directory.Exists(DataPath & "\" & otherName) Then symlink("OtherData", Replace(DataPath, "\", "/") & "/" & otherName)
            Next
        End If
        If Trim(AssessmentYear) <> "" Then System.IO.Directory.CreateDirectory(DataPath & IIf(GST_Software = 1, "\GstData\", "\") & AssessmentYear)
        data_folder_path = DataPath
        datapathsetting = True
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "datapathsetting " & DataPath, False, True)
        If Not AvoidMsg Then MsgBoxvb6("The data path " & DataPath & " cannot be used: " & Err.Description, MsgBoxStyle.Exclamation, ProductTitle)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Opens the Options window on its data-path page; ServerPathInUse says the
    '                path is already taken by another server
    '------------------End------------------------------------
    Public Sub ShowOptionsWindow(ByVal ServerPathInUse As Boolean)
        On Error GoTo ErrPart
        ' 2 opens the window with the data-path box blank, so another path must be chosen.
        If ServerPathInUse Then ShowOptionWindowForDP = 2
        frmOptions.ShowDialog()
        ShowOptionWindowForDP = 0
        Exit Sub
ErrPart:
        ShowOptionWindowForDP = 0
        msglog(Err.Description & Space(10) & "ShowOptionsWindow", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Loads the permanent information kept in OtherData\PermanentInfo.txt of the
    '                data path into its grid
    '------------------End------------------------------------
    Public Sub get_Permanent_info(ByRef MSFG_Pinfo As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrPart
        Dim fname As String
        Dim text As String
        fname = data_folder_path & "\OtherData\PermanentInfo.txt"
        If Trim(data_folder_path) = "" OrElse Not System.IO.File.Exists(fname) Then Exit Sub
        text = System.IO.File.ReadAllText(fname)
        If Trim(text) = "" Then Exit Sub
        MSFG_Pinfo.Rows = 0
        StringToGrid(MSFG_Pinfo, text, ">", "#", "/", True)
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "get_Permanent_info", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Starts the price calculator of the Price folder for the task in PriceCalExe
    '------------------End------------------------------------
    Public Function RunPriceCalculator(ByVal ShowProprietorship As Boolean, ByVal SubuserLocationChange As Boolean) As Integer
        On Error GoTo ErrPart
        Dim cmdline As String
        cmdline = "#TASK$" & PriceCalExe & "|#PROPRIETORSHIP$" & IIf(ShowProprietorship, "YES", "NO") & "|#LOCATIONCHANGE$" & IIf(SubuserLocationChange, "YES", "NO") & _
                  "|#PRODUCT$" & IIf(GST_Software = 1, "GST", "SARAL") & "|#DATAPATH$" & data_folder_path & "|#MISCPATH$" & CurUserAPPpath & "|"
        RunPriceCalculator = CInt(CheckAndShell(curdir1 & "\Price\PriceCalculator.exe", cmdline, False, AppWinStyle.NormalFocus, -1, ""))
        PriceCalExe = 0
        Exit Function
ErrPart:
        PriceCalExe = 0
        msglog(Err.Description & Space(10) & "RunPriceCalculator", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Opens the help: STHelpCmdln as it is, else the bookmark in the help file
    '------------------End------------------------------------
    Public Sub Show_help(ByRef frm As Object, Optional ByRef bookmarkName As String = "", Optional ByRef SWHELPFILE As String = "", Optional ByRef SWHELPMAIN As String = "", Optional ByRef STHelpCmdln As String = "")
        On Error GoTo ErrPart
        Dim cmdline As String
        If Trim(STHelpCmdln) <> "" Then
            cmdline = STHelpCmdln
        Else
            cmdline = "BKM" & bookmarkName & "|" & IIf(Trim(SWHELPFILE) = "", "SWR.htm", SWHELPFILE) & "|" & IIf(Trim(SWHELPMAIN) = "", "SWMain.htm", SWHELPMAIN)
        End If
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", cmdline, False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "Show_help", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Whether the month (the current GST month when blank) lies in a quarter the
    '                taxpayer files quarterly (QRMP). Unless QuarterEndToo, the quarter's last
    '                month, when the quarterly return is due, does not count.
    '------------------End------------------------------------
    Public Function is_currmonth_selectd_forQRMP(Optional ByVal strMonth As String = "", Optional ByVal QuarterEndToo As Boolean = False, Optional ByVal IgnoreOption As Boolean = False) As Boolean
        On Error GoTo ErrPart
        Dim m As Integer
        Dim quarter As Integer
        is_currmonth_selectd_forQRMP = False
        If Trim(strMonth) = "" Then strMonth = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        If IsNumeric(strMonth) Then m = CInt(Val(strMonth)) Else m = CInt(Val(RetrunMonthNumber(UCase(Trim(strMonth)))))
        If m < 1 Or m > 12 Then Exit Function
        If Not IgnoreOption AndAlso frmmain.ChkArray(10).CheckState <> CheckState.Checked Then Exit Function
        ' List items 0 to 3 are the quarters Apr-Jun, Jul-Sep, Oct-Dec, Jan-Mar.
        quarter = ((m + 8) Mod 12) \ 3
        If Not frmmain.lst_qrmp.GetItemChecked(quarter) Then Exit Function
        If Not QuarterEndToo AndAlso m Mod 3 = 0 Then Exit Function
        is_currmonth_selectd_forQRMP = True
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "is_currmonth_selectd_forQRMP", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : A value of the Form 26AS head: the cell that the argument InfoKey of the
    '                rules (rulesGrid 0,5) points at, on its "row"
    '------------------End------------------------------------
    Public Function GetForm26ASRelatedTopRowInfo(ByVal InfoKey As String) As String
        On Error GoTo ErrPart
        Dim args As String
        Dim r As Integer
        Dim c As String
        GetForm26ASRelatedTopRowInfo = ""
        args = CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5)
        r = CInt(Val(getArgColVal("row", args)))
        c = getArgColVal(InfoKey, args)
        If Trim(c) = "" Then Exit Function
        GetForm26ASRelatedTopRowInfo = Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(r, CInt(Val(c))))
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "GetForm26ASRelatedTopRowInfo", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether row RowNo of the Form 26AS grid meets the rule's conditions:
    '                ","-separated "<col>=<value>", "<col><><value>" or "<col>~<pattern>" (Like),
    '                values trimmed, any case; <col> a number, or with LabelRow a heading of
    '                that row. No condition means every row.
    '------------------End------------------------------------
    Public Function CheckConditionForm26As(ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByVal Conditionstr As String, ByVal RowNo As Integer, ByVal LabelRow As Integer) As Boolean
        On Error GoTo ErrPart
        Dim conds() As String
        Dim cond As String
        Dim op As String
        Dim pos As Integer
        Dim colref As String
        Dim colno As Integer
        Dim expected As String
        Dim actual As String
        CheckConditionForm26As = True
        If Trim(Conditionstr) = "" Then Exit Function
        conds = Split(Conditionstr, ",")
        For Each cond In conds
            If Trim(cond) <> "" Then
                op = "<>"
                pos = InStr(1, cond, op)
                If pos = 0 Then op = "~" : pos = InStr(1, cond, op)
                If pos = 0 Then op = "=" : pos = InStr(1, cond, op)
                If pos = 0 Then Continue For
                colref = Trim(Left(cond, pos - 1))
                expected = UCase(Trim(Mid(cond, pos + Len(op))))
                If IsNumeric(colref) Then
                    colno = CInt(Val(colref))
                ElseIf LabelRow >= 0 Then
                    colno = getcolnum(colref, msfgtemp, LabelRow, "", False)
                Else
                    colno = -1
                End If
                If colno < 0 OrElse colno >= msfgtemp.Cols Then
                    CheckConditionForm26As = False
                    Exit Function
                End If
                actual = UCase(Trim(msfgtemp.get_TextMatrix(RowNo, colno)))
                Select Case op
                    Case "="
                        If actual <> expected Then CheckConditionForm26As = False
                    Case "<>"
                        If actual = expected Then CheckConditionForm26As = False
                    Case "~"
                        If Not actual Like expected Then CheckConditionForm26As = False
                End Select
                If Not CheckConditionForm26As Then Exit Function
            End If
        Next
        Exit Function
ErrPart:
        CheckConditionForm26As = False
        msglog(Err.Description & Space(10) & "CheckConditionForm26As", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether value matches the regular expression Pattern
    '------------------End------------------------------------
    Public Function patternvalidation_regexismatch(ByVal Pattern As String, ByVal value As String) As Boolean
        On Error GoTo ErrPart
        patternvalidation_regexismatch = System.Text.RegularExpressions.Regex.IsMatch(value, Pattern)
        Exit Function
ErrPart:
        patternvalidation_regexismatch = False
        msglog(Err.Description & Space(10) & "patternvalidation_regexismatch", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Writes the report grid to an Excel workbook: kept as FileName (made in the
    '                user folder when blank, the name handed back) with Mode 0, shown otherwise
    '------------------End------------------------------------
    Public Sub GetErrReportInXl(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef FileName As String, Optional ByVal Mode As Byte = 0)
        On Error GoTo ErrPart
        Dim xlapp As Object = Nothing
        Dim xlbook As Object
        Dim xlsheet As Object
        Dim r As Integer
        Dim c As Integer
        If Trim(FileName) = "" Then FileName = CurUserAPPpath & "\ErrorReport_" & VB6.Format(Now, "ddMMyyyy_hhmmss") & ".xls"
        CreateExcelappObject(xlapp)
        xlbook = xlapp.Workbooks.Add
        xlsheet = xlbook.Worksheets(1)
        For r = 0 To msfg.Rows - 1
            For c = 0 To msfg.Cols - 1
                xlsheet.Cells(r + 1, c + 1).Value = msfg.get_TextMatrix(r, c)
            Next
        Next
        xlbook.SaveAs(FileName)
        If Mode = 0 Then
            xlbook.Close(False)
            xlapp.Quit()
        Else
            xlapp.Visible = True
        End If
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "GetErrReportInXl", False, True)
    End Sub

End Module
