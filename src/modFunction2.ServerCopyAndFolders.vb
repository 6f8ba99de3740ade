Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic

Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module modFunction2
	
    Public Sub copyFolderWithoutPBar(ByRef sor As String, ByRef dest As String, Optional ByRef bErrOccured As Boolean = False)
        'copy the source folder in to the dest path
        'on success it does not give any message
        
        On Error GoTo ErrPart
        
        Dim ObjFleSystem As FileSystemObject
        Dim objFolder As Object
        Dim File As Object
        Dim SubFolder As Object
        Dim fldrs As Object
        Dim fls As Object
        Dim objVariant As Object
        
        ObjFleSystem = New Scripting.FileSystemObject
        
        If Not ObjFleSystem.FolderExists(dest) Then
            ObjFleSystem.CreateFolder(dest)
        End If
        
        objFolder = ObjFleSystem.GetFolder(sor)
        fldrs = objFolder.SubFolders
        fls = objFolder.Files
        
        
        For Each File In fls
            System.Windows.Forms.Application.DoEvents()
            ' Deleting first with force set removes a read-only target, which CopyFile would not
            ' overwrite.
            If ObjFleSystem.FileExists(dest & "\" & File.Name) = True Then
                ObjFleSystem.DeleteFile(dest & "\" & File.Name, True)
            End If
            ObjFleSystem.CopyFile(File.path, dest & "\" & File.Name, True)
        Next File
		
        'It will take care of deep level of folders
        'It will call function recursively for the same
        For Each SubFolder In fldrs
            objVariant = SubFolder
            ' bErrOccured is passed on so an error at any depth reaches the caller; it is never
            ' reset to False. An error in a subfolder is logged there and copying goes on with the
            ' next subfolder, while an error at this level stops the remaining files and
            ' subfolders here. Files already copied stay in place.
            copyFolderWithoutPBar(objVariant.path, dest & "\" & SubFolder.Name, bErrOccured)
        Next SubFolder
        
ExitBlock: 
        objFolder = Nothing
        File = Nothing
        SubFolder = Nothing
        fldrs = Nothing
        fls = Nothing
        ObjFleSystem = Nothing
        
        Exit Sub
        
ErrPart: 
        bErrOccured = True
        objFolder = Nothing
        File = Nothing
        SubFolder = Nothing
        fldrs = Nothing
        fls = Nothing
        ObjFleSystem = Nothing
        
        Call msglog(Err.Description & Space(10) & "copyFolderWithoutPBar")
        
    End Sub
	
	
    Public Sub deleteFolderwithoutPbar(ByVal FolderPath As String)
        'delete the folder if it is existing and it is empty
        
        On Error GoTo ErrPart
        
        Dim ObjFleSystem As FileSystemObject
        Dim objFolder As Object
        Dim File As Object
        Dim SubFolder As Object
        Dim fldrs As Object
        Dim fls As Object
        ObjFleSystem = New Scripting.FileSystemObject
        
        If Not ObjFleSystem.FolderExists(FolderPath) Then Exit Sub
        
        objFolder = ObjFleSystem.GetFolder(FolderPath)
        fldrs = objFolder.SubFolders
        fls = objFolder.Files
        
        ' Files are deleted with force, so read-only files go too; the folder itself is removed,
        ' not only emptied.
        For Each File In fls
            ObjFleSystem.DeleteFile(File.path, True)
        Next File
		
        For Each SubFolder In fldrs
            deleteFolderwithoutPbar(SubFolder.path)
        Next SubFolder
		
        ' Size counts only file bytes, so an emptied tree of subfolders still reads 0 and the
        ' force delete removes it; if a file here could not be deleted the error handler is
        ' reached first and the folder stays.
        If ObjFleSystem.GetFolder(FolderPath).Size = 0 Then ObjFleSystem.DeleteFolder(FolderPath, True)
		
ExitBlock: 
        
        objFolder = Nothing
        File = Nothing
        SubFolder = Nothing
        fldrs = Nothing
        fls = Nothing
        ObjFleSystem = Nothing
        
        Exit Sub
ErrPart: 
        
        objFolder = Nothing
        File = Nothing
        SubFolder = Nothing
        fldrs = Nothing
        fls = Nothing
        ObjFleSystem = Nothing
        
        Call msglog(Err.Description & Space(10) & "deleteFolderwithoutPbar")
        
    End Sub
	

    Public Function CanEditInserverCopy(ByVal sFeature As String, Optional ByRef bAvoidMsg As Boolean = False) As Boolean

        On Error GoTo Err_Part
        Dim sSearchString As String
        '$7174 only for Editing it for Web User
        If ExeRunningInHiddenMode > 0 And (UCase(sFeature) <> "RECREATEITRMIS" Or ExeRunningInHiddenMode <> &H5s) Then Return True
        ' For " Bank " the setting read is "Bank#EDIT#".
        sSearchString = Trim(sFeature) & "#EDIT#"

        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "PowerUserLogicReq"))) = "YES" And _
        UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "Poweruser"))) <> "" Then

            'this means the other power user is editing the datas..
            'tell the user that this is not allowed
            'he can agree to edit OR cancel the current edit..

            If ((PowerUserLoggedIn_ForAll > 0) Or WebRetValue_ValidateUser = 1) Then Return True

            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), sSearchString))) = "YES" Then Return True 'if its yes means currently FMS user is not entering data

            ' With bAvoidMsg set, or when the user declines or fails ChkValidUser, the function
            ' falls through and returns False, as it also does on any error.
            If Not bAvoidMsg Then
                If MsgWelrezo("1208", "", "", "") = vbYes Then

                    'user has clicked YES means he wants to acquire edit right for himself
                    'response to supervisor permission ..

                    If ChkValidUser() = True Then
                        Return True
                    End If
                End If
            End If
        Else
            Return True
        End If

        Exit Function

Err_Part: Call msglog(Err.Description & Space(10) & "CanEditInserverCopy")

    End Function

    Public Sub Menu_Visiblity_Settings()
        'added for WEBUPDATE
		
        'Purpose:-
        'In this function,we checking for encrypted data in A1 col of ITR.mis in program name ALL if data found then,we checking for the #Visible# in their name
        'If #visible# found then,we check col i of ITR.mis for No(to disable that menu) .If found then,we checking encrypted formula to explode that row and menu name.

        On Error GoTo Err_Part

        Dim M, R As String

        Dim PName As String
        Dim r1 As Integer
        Dim menuval As Object

        Dim bShown As Boolean

        For r1 = 0 To frmmain.MsfgInter(0).Rows - 1

            If InStr(1, UCase(Trim(frmmain.MsfgInter(0).TextMatrix(r1, 15))), "#VISIBLE#", CompareMethod.Text) > 0 Then

                PName = frmmain.MsfgInter(0).TextMatrix(r1, 15)

                ' Menus are only hidden here, never shown again; any value other than NO or NO#
                ' leaves the menu as it is.
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), PName))) = "NO" Or UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), PName))) = "NO#" Then

                    ' The setting name has the form "group|_|item#VISIBLE#", e.g.
                    ' "MNUSUBTOOLS|_|mnuBackup#VISIBLE#" gives group MNUSUBTOOLS and item
                    ' mnuBackup. A name without "|_|" raises an error that stops the scan for all
                    ' later rows.
                    M = Mid(PName, 1, InStr(1, PName, "|_|") - 1)

                    R = Mid(PName, InStr(1, PName, "|_|") + 3)
                    R = Mid(R, 1, InStr(1, R, "#VISIBLE#", CompareMethod.Text) - 1)

                    If UCase(Trim(M)) = "MNUSUBVIEWS" Or UCase(Trim(M)) = "MNUSUBVIEWS2" Then

                        menuval = return_mnuobject(R, MDIItax.mnuview)
                        menuval.Visible = CBool(False)
                    ElseIf UCase(Trim(M)) = "MNUMISCSUB" Then

                        ' Misc menu items are hidden only when Show_moremnu reports it did not
                        ' show them.
                        Call Show_moremnu(bShown)

                        If bShown = False Then
                            menuval = return_mnuobject(R, frmmain.mnumiscmain)
                            menuval.Visible = CBool(False)
                        End If
                    ElseIf UCase(Trim(M)) = "MNUHELPARRAY" Then
                        menuval = return_mnuobject(R, MDIItax.mnuhelp)
                        menuval.Visible = CBool(False)
                    ElseIf UCase(Trim(M)) = "MNUSUBTOOLS" Then
                        menuval = return_mnuobject(R, MDIItax.mnutools)
                        menuval.Visible = CBool(False)

                    End If

                End If

            End If

        Next

        Exit Sub

Err_Part:
        Call msglog(Err.Description & Space(10) & "MenuVisible_Permission_Settings")
    End Sub
	
    Public Function CheckListItemBasedOnListCondition(ByVal ListValuecolumnData As String, ByRef MsfgcurGrid As AxwingridCAERPV1.Axwingrid, ByVal row As Integer) As Boolean

        On Error GoTo Err_Part

        'changed now as to how?..says list item always to be enabled.. we can default some-how in the case but for usage plz see the comments in version 6..
        Dim PrevGrow As Integer

        PrevGrow = frow
        CheckListItemBasedOnListCondition = True

        ' A blank or "-" condition, or one without "$%LC$%", leaves the item enabled.
        If Trim(ListValuecolumnData) = "-" Or Trim(ListValuecolumnData) = "" Then Exit Function

        Dim Stradata As String


        If InStr(1, ListValuecolumnData, "$%LC$%", CompareMethod.Text) > 0 Then

            CheckListItemBasedOnListCondition = False

            Stradata = Mid(ListValuecolumnData, InStr(1, ListValuecolumnData, "$%LC$%", CompareMethod.Text) + Len("$%LC$%"))
            ' The condition is the text between the first and last "$%LC$%", e.g.
            ' "$%LC$%[a]=1$%LC$%" gives "[a]=1". With only one marker the Mid length is -1, which
            ' raises an error and the item ends up False.
            Stradata = Mid(Stradata, 1, InStrRev(Stradata, "$%LC$%", , CompareMethod.Text) - 1)

            ' frow is a shared row index used while the formula is evaluated; it is put back to
            ' PrevGrow right after and on error.
            If GST_Software = 1 Then
                frow = row
            Else
                frow = 0

                ' Outside GST mode the current row is used only from year 2016 on and only for
                ' formulas using "[curval("; other formulas are evaluated against row 0.
                If ay_First_part >= 2016 Then
                    If InStr(1, Stradata, "[curval(", CompareMethod.Text) > 0 Then
                        frow = row
                    End If
                End If
            End If

            Stradata = get_result_from_formula(MsfgcurGrid, Stradata)
            frow = PrevGrow

            ' Only a result of "TRUE", ignoring case and spaces, enables the item.
            If UCase(Trim(Stradata)) = "TRUE" Then
                CheckListItemBasedOnListCondition = True
            Else
                Exit Function
            End If

        End If


        Exit Function

Err_Part: Call msglog(Err.Description & " CheckListItemBasedOnListCondition ")
        frow = PrevGrow
    End Function
	
    Public Function DecideParentForm(ByVal ParentFormName As String) As Object

        On Error GoTo Err_Part
		
        'Added for e return purpose..
        'the forms which wants to show a extra form in modial manner and want the modial effect to come only for the case.. 
        'can use this function to decide the ppty to form MODIAL
        'Don't use "OwnerForm" ppty of any sub-form (to decide form modial ppty()
		
        Dim Formstring, ctlname As String
        ' Any other name, a form that is not loaded, or an error all give MDIItax.
        DecideParentForm = MDIItax
        If Trim(ParentFormName) <> "" Then
            If UCase(Trim(ParentFormName)) = "FRMERETURNSUBMIT" Then
                Formstring = "frmEreturnSubmit"
                ctlname = ""
                If IsFormLoaded(Formstring, ctlname) = True Then
                    Return frmEreturnSubmit
                End If
                'for browser popup window, show all forms modally on it
                '... so that on FMS web site visiting when any menu item is clicked from the menu of the site,
                '... all the forms which will come on screen should come modally on the popup window
            ElseIf UCase(Trim(ParentFormName)) = "FRMVBBROWSERPOPUP" Then
                Formstring = "frmVbBrowserPopUp"
                ctlname = ""
                If IsFormLoaded(Formstring, ctlname) Then
                    Return frmVbBrowserPopUp
                End If
            End If
        End If

        Exit Function
		
Err_Part: Call msglog(Err.Description & Space(10) & "DecideParentForm")
    End Function

    Public Sub CheckOrRead_SQlRenametext(ByVal operation As Byte, Optional ByRef isBUSY As Boolean = False)

        '***************************************************************************
        '***************************************************************************
        'Procedure : Common Routine to create/read Active Directory Login/Machine Name text in
        '            %AppData%\MISRename.txt file
        'Purpose   : To be used to prevent opening two instances of SQL Renaming Process
        'Input(s)  : operation (0 : Check/Read; 1 : Create Instance file)
        '            isBUSY (Must be used only when operstion = 0 to check if ReName Process is
        '            busy in another instance)
        'Output(s) : None
        'Called    : At the beginning and end of a File Renaming Process (On SQL Database)
        'Changes   : None
        '***************************************************************************
        '***************************************************************************

        On Error GoTo Err_Part
		
        Dim FNo As Integer
        Dim OpenFNo As Integer
        Dim FNameAppth As String
        Dim SysName As String
        Dim SysDate As String
        ' FileGet reads back the same ten-element layout FilePut writes; only elements 0 to 2 are
        ' filled.
        Dim ArrText(9) As String

        Dim tmpFso As Scripting.FileSystemObject
        tmpFso = New Scripting.FileSystemObject


        FNameAppth = data_folder_path & "\OtherData\" & MISRenameTxt

        SysName = pcname()

        ' Any nonzero operation creates the file; isBUSY is only ever set to True here, so the
        ' caller must pass it in as False.
        If operation = 0 Then
            '***************************************************************************
            '***************************************************************************
            'Purpose   : Read CheckBusy Text File
            '***************************************************************************
            '***************************************************************************
            'Read the file
            If tmpFso.FileExists(FNameAppth) Then
                FNo = FreeFile()
                FileOpen(FNo, FNameAppth, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared)
                ' OpenFNo is nonzero only while the file is open, so the error path closes only a
                ' handle still held.
                OpenFNo = FNo
                FileGet(FNo, ArrText)
                FileClose(FNo)
                OpenFNo = 0
                SysDate = ArrText(1)

                ' The file counts as busy only when another machine wrote it on today's date; a
                ' file from this machine or an earlier day is removed, so a read also clears stale
                ' locks.
                If (UCase(Trim(SysName)) <> UCase(Trim(ArrText(0))) And DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(VB6.Format(SysDate, "DD-MMM-YYYY")), CDate(VB6.Format(Now, "DD-MMM-YYYY"))) = 0) Then
                    isBUSY = True
                Else
                    tmpFso.DeleteFile(FNameAppth, True)
                End If
            End If
        Else

            '***************************************************************************
            '***************************************************************************
            'Purpose   : Create CheckBusy Text File
            '***************************************************************************
            '***************************************************************************

            ArrText(0) = SysName
            ArrText(1) = VB6.Format(Now, "dd-mmm-yyyy")

            ArrText(2) = curdir1

            ' Binary mode does not truncate an existing file, so the old file is deleted first to
            ' keep a longer earlier record from trailing after the new one.
            If tmpFso.FileExists(FNameAppth) Then tmpFso.DeleteFile(FNameAppth, True)

            FNo = FreeFile()
            FileOpen(FNo, FNameAppth, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
            OpenFNo = FNo
            FilePut(FNo, ArrText)
            FileClose(FNo)
            OpenFNo = 0
        End If
		
        tmpFso = Nothing
        Exit Sub

Err_Part:
        Call msglog(Err.Description & Space(10) & "CheckOrRead_SQlRenametext")

        If OpenFNo <> 0 Then FileClose(OpenFNo)

    End Sub

    Public Sub MISExtraTableUpdation(ByVal Name As String, ByVal PAN As String, ByVal Asskey As String, Optional ByVal bPanPresentinFile As Boolean = False, Optional ByVal MsgAction As Byte = 0)

        On Error GoTo Err_Part


        Dim MisExTbl As String
        ' Split on a string with no "|" gives a one-element array holding "MISAddlData", so the
        ' loop runs once.
        Dim MISAddlData() As String = Split("MISAddlData", "|")
        Dim inc As Integer

        For inc = 0 To UBound(MISAddlData)
            If Trim(MISAddlData(inc)) <> "" Then  'this is to be used for recursiveness
                ' And binds tighter than Or, so an entry named MISAddlData is updated only when
                ' ADV_MIS_ENABLE is YES, while any other entry is always updated.
                If UCase(Trim(MISAddlData(inc))) <> UCase(Trim("MISAddlData")) Or UCase(Trim(MISAddlData(inc))) = UCase(Trim("MISAddlData")) And UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ADV_MIS_ENABLE"))) = "YES" Then
                    'Call function here to insert the Pan Name Asskey in that table if not present
                    MisExTbl = "[" & MISAddlData(inc) & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & "]"
                    'While Updating make sure that the changed PAN also gets updated to the respective MIS Extra tables
                    Call Update_Each_MISExtraTables(MisExTbl, Name, PAN, Asskey, bPanPresentinFile, MsgAction)
                End If
            End If
        Next

        Exit Sub
Err_Part:
        Call msglog(Err.Description & Space(10) & "MISExtraTableUpdation")
    End Sub


    Public Sub RecoverServerFiles(ByVal ServerFilePath As String, ByVal ServerFileName As String, Optional ByRef avoidMsglog As Boolean = False)

        On Error GoTo Err_Part

        Dim FSO As FileSystemObject = New Scripting.FileSystemObject

        ' Without a mirror copy nothing is restored and nothing is logged; an existing server file
        ' is overwritten.
        If FSO.FileExists(curdir1 & "\Mirror_Files\" & ServerFileName) = True Then
            FileCopy(curdir1 & "\Mirror_Files\" & ServerFileName, ServerFilePath)
        End If

        FSO = Nothing

        Exit Sub

Err_Part:
        FSO = Nothing

        ' avoidMsglog only hides the log entry; the error is swallowed either way.
        If avoidMsglog = False Then
            Call MsgLog(Err.Description & Space(10) & "RecoverServerFiles")
        End If

    End Sub
	
End Module
