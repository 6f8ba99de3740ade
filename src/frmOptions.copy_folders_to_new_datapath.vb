' Copies a source folder tree into a destination tree, calling itself for each subfolder, and
' keeps displaced files in two parallel backup trees: srcOld receives source files that were not
' used and destOld receives destination files that were replaced. In normal mode a clashing file
' is handled either by the action in the MsfgMergeDP grid row whose column 3 matches its path, or
' by a default rule that compares OpnFileToGetPan results and then timestamps. In restore mode
' only files ending in .WB are copied back, without that suffix. The shared progress bar wraps to
' zero instead of passing its Maximum.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form
#Region "Public Functions"
    Public Sub copy_folders_to_new_datapath(ByRef sor As String, ByRef dest As String, ByRef srcOld As String, ByRef destOld As String, ByRef pb As ProgressBar, Optional ByRef Restore As Boolean = False, Optional ByRef DPMergeChk As Boolean = False, Optional ByRef shortcutpath As String = "", Optional ByRef msgStr As String = "", Optional ByRef STDataPathShift As Boolean = False, Optional ByRef bDontOverWrite As Byte = 0)

        On Error GoTo ErrHandler

        Dim o As Object
        Dim fol As Object
        Dim fils As Object
        Dim fil As Object
        Dim CheckFile As Object
        Dim srcfilepath As Object
        Dim bfil As Byte
        Dim insec As Integer
        Dim BFileDone As Byte
        Dim DestFilePan As String
        Dim filOLeXt As String
        Dim fldr As Object
        Dim SrchCol As String
        Dim lto As Integer
        Dim SrcFilePan As String

        ' Creating all three folders first lets later copies target a folder path directly; each
        ' recursive call creates its own level before descending, so parent folders already exist.
        If Not fs.FolderExists(dest) Then
            fs.CreateFolder(dest)
        End If

        If Not fs.FolderExists(destOld) Then
            fs.CreateFolder(destOld)
        End If

        If Not fs.FolderExists(srcOld) Then
            fs.CreateFolder(srcOld)
        End If

        o = fs.GetFolder(sor)
        fol = o.SubFolders
        fils = o.Files
        pb.Visible = True
        ' Restore selects between the merge/copy branch and the .WB restore branch; both then
        ' recurse into subfolders the same way.
        If Restore = False Then
            For Each fil In fils
                System.Windows.Forms.Application.DoEvents()
                BFileDone = 0
                ' Grid actions are looked up only when merging is requested and the file already
                ' exists in the destination; a file not yet in the destination is simply copied
                ' below.
                If DPMergeChk = True Then
                    If fs.FileExists(dest & "\" & fil.Name) Then
                        ' Row 0 is skipped, so rows start at 1. Column 3 holds the source path,
                        ' column 5 the action and columns 6 to 8 the arguments passed to the merge
                        ' helpers.
                        For lto = 1 To MsfgMergeDP.Rows - 1
                            SrchCol = MsfgMergeDP.get_TextMatrix(lto, 3)
                            If VB.Trim(VB.UCase(fil.path)) = VB.Trim(VB.UCase(SrchCol)) Then
                                ' A blank action leaves BFileDone at 0, so the file still gets the
                                ' default handling below.
                                If VB.Trim(MsfgMergeDP.get_TextMatrix(lto, 5)) = "" Then GoTo SkipFile

                                If VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "MDBMERGE" Then
                                    ' MDBMERGE on a file without an MDB extension also leaves
                                    ' BFileDone at 0 and falls through to the default handling.
                                    If VB.UCase(fs.GetExtensionName(CStr(fil.Name))) = "MDB" Then
                                        Call Get_TblLst_Merge(fil.path, dest & "\" & fil.Name, MsfgMergeDP.get_TextMatrix(lto, 6), MsfgMergeDP.get_TextMatrix(lto, 7), MsfgMergeDP.get_TextMatrix(lto, 8), shortcutpath, msgStr)
                                        BFileDone = 1
                                    End If
                                ElseIf VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "NOACTION" Then
                                    BFileDone = 1

                                ElseIf VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "OLDFILE" Then
                                    srcfilepath = VB.Format(FileSystem.FileDateTime(fil.path), "dd-MMM-yyyy HH:mm:ss")
                                    CheckFile = VB.Format(FileSystem.FileDateTime(dest & "\" & fil.Name), "dd-MMM-yyyy HH:mm:ss")
                                    ' DateDiff gives destination minus source in seconds.
                                    ' Formatting to whole seconds first drops fractions, so files
                                    ' written within the same second compare as 0.
                                    insec = DateDiff(DateInterval.Second, CDate(srcfilepath), CDate(CheckFile))
                                    ' Here a newer destination is the one replaced. For example,
                                    ' source 10:00:00 and destination 10:00:07 give insec = 7, so
                                    ' the destination is backed up to destOld and overwritten.
                                    ' Otherwise the source copy goes to srcOld.
                                    If insec > 0 Then
                                        CopyFileNew(dest & "\" & fil.Name, destOld & "\", True, "copy_folders_to_new_datapath", 0)
                                        DeleteFileNew(dest & "\" & fil.Name, "copy_folders_to_new_datapath", "")
                                        CopyFileNew(fil.path, dest & "\", True, "copy_folders_to_new_datapath", 0)
                                    Else
                                        CopyFileNew(fil.path, srcOld & "\", True, "copy_folders_to_new_datapath", 0)
                                    End If
                                    BFileDone = 1
                                ElseIf VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "FILEMERGE" Then
                                    If fs.FileExists(dest & "\" & fil.Name) Then
                                        MergeTxtFile(fil.path, fil.Name, dest, MsfgMergeDP.get_TextMatrix(lto, 7), MsfgMergeDP.get_TextMatrix(lto, 8))
                                        BFileDone = 1
                                    End If
                                ElseIf VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "TXT_APPEND" Then
                                    If fs.FileExists(dest & "\" & fil.Name) Then
                                        Call AppendTwoTxtFiles(fil.path, dest & "\" & fil.Name)
                                        BFileDone = 1
                                    End If
                                ElseIf VB.Trim(VB.UCase(MsfgMergeDP.get_TextMatrix(lto, 5))) = "OVERWRITE" Then
                                    ' With bDontOverWrite nonzero the file is still marked done,
                                    ' so it is neither overwritten nor given the default handling.
                                    If bDontOverWrite = 0 Then
                                        CopyFileNew(fil.path, dest & "\", True, "copy_folders_to_new_datapath", 0)
                                    End If
                                    BFileDone = 1
                                End If
SkipFile:
                                Exit For
                            End If

                            ' The bar ticks once for each grid row that does not match. For
                            ' example, with Maximum 100 and Value 99 it resets to 0, then becomes
                            ' 1.
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1

                        Next
                    End If
                End If

                ' Reached when no grid action claimed the file, including unknown action names.
                If BFileDone = 0 Then


                    If fs.FileExists(dest & "\" & fil.Name) Then
                        ' bfil = 1 means the timestamp comparison below is skipped for this file.
                        bfil = 0
                        If VB.UCase(fs.GetExtensionName(CStr(fil.Name))) = VB.UCase(VB.Trim(File_Extnsn)) Then

                            SrcFilePan = OpnFileToGetPan(CStr(fil.path), "", False)
                            DestFilePan = OpnFileToGetPan(dest & "\" & fil.Name, "", False)
                            ' An unreadable source (ERR or ERR1) leaves the destination untouched.
                            ' An ERR destination still falls through to the timestamp rule; only
                            ' ERR1 skips it.
                            If VB.Trim(SrcFilePan) = "ERR" Or VB.Trim(SrcFilePan) = "ERR1" Then
                                bfil = 1
                                GoTo label33
                            End If
                            If VB.Trim(DestFilePan) = "ERR" Or VB.Trim(DestFilePan) = "ERR1" Then
                                If VB.Trim(DestFilePan) = "ERR1" Then
                                    bfil = 1
                                End If
                                GoTo label33
                            End If
                            If Not VB.Trim(SrcFilePan) = "" And Not VB.Trim(DestFilePan) = "" Then
                                If Not VB.Trim(VB.UCase(SrcFilePan)) = VB.Trim(VB.UCase(DestFilePan)) Then
                                    ' When both values exist but differ, the source is copied
                                    ' beside the destination under a new name instead. For
                                    ' example, a.ext with value "AB 12" becomes a_AB12 plus "."
                                    ' and File_Extnsn.
                                    Call CopyFileNew(fil.path, dest & "\" & Mid(fil.Name, 1, InStrRev(fil.Name, ".") - 1) & "_" & Replace(SrcFilePan, " ", "") & "." & File_Extnsn, True, "copy_folders_to_new_datapath", 0)
                                    bfil = 1
                                    GoTo label33
                                End If
                            ElseIf VB.Trim(DestFilePan) <> "" Then
                                bfil = 1
                            End If


                        End If
label33:
                        If bfil = 0 Then
                            srcfilepath = VB.Format(FileSystem.FileDateTime(fil.path), "dd-MMM-yyyy HH:mm:ss")
                            CheckFile = VB.Format(FileSystem.FileDateTime(dest & "\" & fil.Name), "dd-MMM-yyyy HH:mm:ss")
                            insec = DateDiff(DateInterval.Second, CDate(srcfilepath), CDate(CheckFile))
                            ' Negative means the destination is older. For example, a source at
                            ' 10:00:05 and a destination at 10:00:00 give -5, so the destination
                            ' is moved to destOld and replaced. An equal or newer destination
                            ' keeps its file, and the source is stored in srcOld.
                            If insec < 0 Then
                                CopyFileNew(dest & "\" & fil.Name, destOld & "\", True, "copy_folders_to_new_datapath", 0)
                                DeleteFileNew(dest & "\" & fil.Name, "copy_folders_to_new_datapath", "")
                                CopyFileNew(fil.path, dest & "\", True, "copy_folders_to_new_datapath", 0)
                            Else
                                CopyFileNew(fil.path, srcOld & "\", True, "copy_folders_to_new_datapath", 0)
                            End If
                        End If 'old file
                    Else
                        CopyFileNew(fil.path, dest & "\", True, "copy_folders_to_new_datapath", 0)
                    End If

                End If
                If pb.Value + 1 >= pb.Maximum Then
                    pb.Value = 0
                End If
                pb.Value = pb.Value + 1
            Next
        Else
            For Each fil In fils
                filOLeXt = fil.Name
                ' Only files whose last extension is WB, in any case, are restored. For example,
                ' data.mdb.wb is written as data.mdb; other files only advance the bar.
                If VB.UCase(Mid(filOLeXt, InStrRev(filOLeXt, ".") + 1)) = "WB" Then
                    filOLeXt = Mid(filOLeXt, 1, InStrRev(filOLeXt, ".") - 1)
                    If fs.FileExists(dest & "\" & filOLeXt) Then

                        srcfilepath = VB.Format(FileSystem.FileDateTime(fil.path), "dd-MMM-yyyy HH:mm:ss")
                        CheckFile = VB.Format(FileSystem.FileDateTime(dest & "\" & filOLeXt), "dd-MMM-yyyy HH:mm:ss")
                        insec = DateDiff(DateInterval.Second, CDate(srcfilepath), CDate(CheckFile))
                        If insec < 0 Then
                            CopyFileNew(dest & "\" & filOLeXt, destOld & "\", True, "copy_folders_to_new_datapath", 0)
                            DeleteFileNew(dest & "\" & filOLeXt, "copy_folders_to_new_datapath", "")
                            ' Here the target is a full file path rather than a folder, because
                            ' the .WB suffix must be dropped.
                            CopyFileNew(fil.path, dest & "\" & filOLeXt, True, "copy_folders_to_new_datapath", 0)
                        Else
                            CopyFileNew(fil.path, srcOld & "\" & filOLeXt, True, "copy_folders_to_new_datapath", 0)
                        End If
                    Else
                        CopyFileNew(fil.path, dest & "\" & filOLeXt, True, "copy_folders_to_new_datapath", 0)
                    End If
                End If
                If pb.Value + 1 >= pb.Maximum Then
                    pb.Value = 0
                End If
                pb.Value = pb.Value + 1
            Next
        End If

        For Each fldr In fol
            ' When STDataPathShift is set, merging is switched on only for subfolders whose name
            ' resolves to OTHERDATA. Because DPMergeChk is ByRef, this also changes the caller's
            ' variable.
            If STDataPathShift = True Then
                If VB.Trim(VB.UCase(GetFolderName(srcOld & "\" & fldr.Name))) = "OTHERDATA" Then
                    DPMergeChk = True
                Else
                    DPMergeChk = False
                End If
            End If
            ' bDontOverWrite is passed on, so subfolders run with the caller's value.
            Call copy_folders_to_new_datapath(fldr.path, dest & "\" & fldr.Name, srcOld & "\" & fldr.Name, destOld & "\" & fldr.Name, pb, Restore, DPMergeChk, shortcutpath, msgStr, STDataPathShift, bDontOverWrite)

            If pb.Value + 1 >= pb.Maximum Then
                pb.Value = 0
            End If
            pb.Value = pb.Value + 1

        Next
        ' Releases the file-system objects on the normal exit.
        o = Nothing
        fol = Nothing
        fils = Nothing
        fil = Nothing
        fldr = Nothing
        Exit Sub
' Any error ends only this folder's call. A recursive call that fails returns normally after
' logging, so the parent goes on with its next subfolder.
ErrHandler:
        o = Nothing
        fol = Nothing
        fils = Nothing
        fil = Nothing
        fldr = Nothing
        ' Only this one error number shows the no-space message; every error is then logged with
        ' the method name.
        If Err.Number = -2147024784 Then
            Call MsgBoxvb6("No space in Target folder.(" & dest & ")", MsgBoxStyle.OkOnly, "Welrezo")

        End If
        Call msglog(Err.Description & Space(10) & "copy_folders_to_new_datapath", False, True)
    End Sub
#End Region

End Class
