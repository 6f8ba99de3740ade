' Decrypts a password-protected JSON export and passes the plain file to Ais_proc; the module also
' keeps comma-separated name lists, creates subtables on error, re-runs formulas over runs of grid
' rows and writes error reports. decrypt_ais_json_NEW shows a marquee through ShowProgressBar,
' reads the file and calls Decrypt_AIS. Decrypt_AIS uses HexStringToByteArray and
' PBKDF2Sha256GetBytes. Any failure falls back to decrypt_ais_json with the error text gathered so
' far. Helpers report errors through a ByRef flag and string rather than exceptions: they only
' ever set the flag True and, in their Catch, append a "$%$ Proc: ... $%$" block, so callers must
' start the flag False. ErrorCheckingReport can copy the working file to a dated mirror backup and
' append a stack trace to a per-user log through UpdateToWMStackLog.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6


Partial Module ModXML

    ''' <summary>
    ''' Adds sourcename to the front of NotSlectedHead, a ", "-separated list, unless it is already
    ''' there; for example "A, B" with "C" becomes "C, A, B". When column 4 of Rownum is non-blank,
    ''' it also adds the trimmed column 3 value of that row to NotSlectedSW in the same way.
    ''' </summary>
    Public Sub NonSlectedHeadsubtable_RemoveRow(ByRef NotSlectedHead As String, ByRef NotSlectedSW As String, ByRef sourcename As String,
                                                ByRef MsfgLinkedwindow As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer)
        On Error GoTo ErrHandler
        ' Wrapping both the list and the name in ", " and "," makes this a case-insensitive
        ' whole-item match, so "AB" is not found inside "XAB, C"; an empty list becomes ", ," and
        ' never matches.
        If InStr(1, ", " & NotSlectedHead & ",", ", " & sourcename & ",", CompareMethod.Text) = 0 Then
            If NotSlectedHead <> "" Then
                NotSlectedHead = ", " & NotSlectedHead
            End If
            NotSlectedHead = sourcename & NotSlectedHead
        End If

        If Trim$(MsfgLinkedwindow.TextMatrix(Rownum, 4)) <> "" Then
            ' The test is on column 4, but the value checked and added is column 3 of the same
            ' row.
            If InStr(1, ", " & NotSlectedSW & ",", ", " & Trim$(MsfgLinkedwindow.TextMatrix(Rownum, 3)) & ",", CompareMethod.Text) = 0 Then
                If NotSlectedSW <> "" Then
                    NotSlectedSW = ", " & NotSlectedSW
                End If
                NotSlectedSW = Trim$(MsfgLinkedwindow.TextMatrix(Rownum, 3)) & NotSlectedSW
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "NonSlectedHeadsubtable_RemoveRow")
    End Sub
    ''' <summary>
    ''' Strips one trailing "|" from the name and then calls createAutoSubtables with insertion
    ''' value 1. If the name is non-empty after that, it logs the context and records "batchno/name"
    ''' in frmmain.msfg1 cell (9,9).
    ''' </summary>
    Public Sub Auto_subtable_creation_forErrcase(ByVal Autocreatesubtble_name As String, ByRef VersionCon_FileSave As Byte, ByRef err_occured As Boolean)
        On Error GoTo ErrHandler
        Dim strl As String, Insertionval As Byte

        If Trim$(Autocreatesubtble_name) <> "" Then
            If InStr(1, Autocreatesubtble_name, "|", CompareMethod.Text) > 0 Then
                ' Only one trailing pipe is removed, so "X|Y|" becomes "X|Y", while "X||" becomes
                ' "X|".
                If Mid$(Autocreatesubtble_name, Len(Autocreatesubtble_name)) = "|" Then Autocreatesubtble_name = Mid$(Autocreatesubtble_name, 1, Len(Autocreatesubtble_name) - 1)
            End If
            Insertionval = 1
            Call createAutoSubtables(Insertionval, VersionCon_FileSave, "", Autocreatesubtble_name, err_occured)
            If Autocreatesubtble_name <> "" Then
                Call SpecialErrorMsgLog("Subwindow creation Error" & Space(10) & "  filename =" & filemodule.curfile & ",importall=" & importall & ", ExprtTDS = " & ExportDataToTDS & ",uploadedfile = " & frmmain.msfg1.TextMatrix(5, 26), "Auto_subtable_creation_forErrcase", "", Nothing, True, True, False, False, -1)
                ' Cell (9,9) builds up a "#"-separated history; for example, "5/X" followed by
                ' batch 6 and name "Y" gives "5/X#6/Y".
                strl = Trim$(frmmain.msfg1.TextMatrix(9, 9))
                If strl = "" Then
                    frmmain.msfg1.TextMatrix(9, 9) = filemodule.batchno & "/" & Autocreatesubtble_name
                Else
                    frmmain.msfg1.TextMatrix(9, 9) = strl & "#" & filemodule.batchno & "/" & Autocreatesubtble_name
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Auto_subtable_creation_forErrcase")
    End Sub


    ''' <summary>
    ''' Sets the caption for mode 1, 2 or anything else (3 from decrypt_ais_json_NEW), widens the
    ''' bar to fit the label and centres both on the primary screen. It then shows the frame in
    ''' marquee style; the caller must hide FraMassImport afterwards.
    ''' </summary>
    Sub ShowProgressBar(optimport As Byte)

        Try
            frmmain.CmdCancelMI.Visible = False
            frmmain.Label2(5).Visible = False

            If optimport = 1 Then
                frmmain.LblMassImport.Text = "Form 26AS data is being imported. It may take few seconds. Please wait....."
            ElseIf optimport = 2 Then
                frmmain.LblMassImport.Text = "Exporting form26AS data to Excel..."
            Else
                frmmain.LblMassImport.Text = "AIS data is being imported. It may take few seconds. Please wait....."
            End If

            ' Widths are compared in twips; when the label is wider, the bar takes the label's
            ' width so the text sits over it.
            If VB6.PixelsToTwipsX(frmmain.LblMassImport.Width) > VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) Then
                frmmain.PbarMassImport(0).Width = frmmain.LblMassImport.Width
            End If
            ' Centre x = screen width/2 − bar width/2, worked out in twips and turned back into
            ' pixels; for example, a 1920-pixel screen and a 400-pixel bar give a left edge of
            ' about 760.
            frmmain.PbarMassImport(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) / 2)
            frmmain.LblMassImport.Left = frmmain.PbarMassImport(0).Left

            frmmain.PbarMassImport(0).Style = System.Windows.Forms.ProgressBarStyle.Marquee
            frmmain.FraMassImport.Top = 0
            frmmain.FraMassImport.Visible = True
            frmmain.PbarMassImport(1).Visible = False
            frmmain.FraMassImport.BringToFront()
            ' Refresh paints the frame at once, before the long import runs on the same thread.
            frmmain.Refresh()
            frmmain.PbarMassImport(0).Maximum = 100
            frmmain.PbarMassImport(0).Value = 0
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "ShowProgressBar")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the encrypted file and decrypts it with Decrypt_AIS. On success it overwrites
    ''' DestFilename with the plain text and runs Ais_proc on it with the task trimmed and
    ''' upper-cased. Both a decrypt failure and any exception hand over to decrypt_ais_json, along
    ''' with the error text.
    ''' </summary>
    Public Sub decrypt_ais_json_NEW(Json_File_Path As String, ByRef password As String, ByRef DestFilename As String, Optional isoffline As Boolean = False, Optional cur_task As String = "", Optional cur_file_num_singl0_mult1or2 As Integer = Nothing, Optional ByRef isdataimportedOnce As Boolean = Nothing, Optional ByRef prev_json_fy As String = "")

        ' haserr must start False, because Decrypt_AIS only ever sets it True.
        Dim encrypted_json As String = "", decrypted_data As String = "", haserr As Boolean, errmsg As String = "", fileno As Integer

        Try

            ShowProgressBar(3)
            fileno = FreeFile()
            FileOpen(fileno, Json_File_Path, OpenMode.Input, OpenAccess.Default, OpenShare.Shared, -1)
            ' FileLen gives the whole file length, so the entire file is read as one string.
            encrypted_json = InputString(fileno, FileLen(Json_File_Path))
            encrypted_json = Replace(encrypted_json, vbCr, "")
            ' Removing CR and LF joins wrapped lines, so the fixed hex offsets and the Base64 tail
            ' in Decrypt_AIS line up.
            encrypted_json = Replace(encrypted_json, vbLf, "")
            FileClose(fileno)
            fileno = 0

            decrypted_data = Decrypt_AIS(encrypted_json, password, haserr, errmsg)

            If haserr = False Then
                ' The old output is deleted first so the new text does not mix with earlier
                ' content.
                DeleteFileNew(DestFilename, "decrypt_ais_json", "")

                fileno = FreeFile()
                FileOpen(fileno, DestFilename, OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
                PrintLine(fileno, decrypted_data)
                FileClose(fileno)
                fileno = 0

                Call Ais_proc(DestFilename, UCase(Trim$(cur_task)), False, cur_file_num_singl0_mult1or2, isdataimportedOnce, prev_json_fy)

            Else
                ' proc_stack gets a short marker for each fallback path (">gc" here and ">gd" in
                ' Catch), so a later trace shows which route was taken.
                proc_stack = proc_stack & ">gc"
                decrypt_ais_json(Json_File_Path, password, DestFilename, isoffline, cur_task, errmsg, cur_file_num_singl0_mult1or2, isdataimportedOnce, prev_json_fy)
            End If

        Catch ex As Exception
            errmsg = errmsg & Space(10) & "$%$ Proc: decrypt_ais_json_NEW    Error :" & Err.Description & " $%$"
            If fileno <> 0 Then FileClose(fileno)
            proc_stack = proc_stack & ">gd"
            ' Unlike the failure path above, this path passes an empty prev_json_fy.
            decrypt_ais_json(Json_File_Path, password, DestFilename, isoffline, cur_task, errmsg, cur_file_num_singl0_mult1or2, isdataimportedOnce, "")
        Finally
            ' Runs on every path, so the marquee from ShowProgressBar is always hidden.
            frmmain.FraMassImport.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Expects 32 hex characters of IV, then 32 hex characters of salt, then Base64 ciphertext.
    ''' From the password and salt it derives a 32-byte key with PBKDF2-HMAC-SHA256 (1000 rounds),
    ''' which gives AES-256-CBC with PKCS7 padding. It returns "" with ErrOcc True on any failure,
    ''' including input shorter than 64 characters, where Substring throws.
    ''' </summary>
    Public Function Decrypt_AIS(encryptedText As String, password As String, ByRef ErrOcc As Boolean, ByRef err_str As String) As String
        Dim decryptedText As String = ""
        Try
            Using aesAlg = Aes.Create()
                ' 32 hex characters give the 16 bytes that CBC needs for the IV.
                Dim iv() As Byte = HexStringToByteArray(encryptedText.Substring(0, 32), ErrOcc, err_str)
                If ErrOcc Then Return decryptedText
                Dim salt() As Byte = HexStringToByteArray(encryptedText.Substring(32, 32), ErrOcc, err_str)
                If ErrOcc Then Return decryptedText
                Dim cipherText() As Byte = System.Convert.FromBase64String(encryptedText.Substring(64))

                ' A dklen of 32 bytes makes this AES-256; the password bytes are taken as UTF-8.
                aesAlg.Key = PBKDF2Sha256GetBytes(32, Encoding.UTF8.GetBytes(password), salt, 1000, ErrOcc, err_str)
                If ErrOcc Then Return decryptedText
                aesAlg.Padding = PaddingMode.PKCS7
                aesAlg.Mode = CipherMode.CBC
                aesAlg.IV = iv

                Using decryptor = aesAlg.CreateDecryptor()
                    Using stream = New MemoryStream(cipherText)
                        Using cryptoStream = New CryptoStream(stream, decryptor, CryptoStreamMode.Read)
                            Using streamReader = New StreamReader(cryptoStream)
                                ' A wrong password usually fails here on the padding check and
                                ' lands in Catch; StreamReader decodes the plain bytes as UTF-8 by
                                ' default.
                                decryptedText = streamReader.ReadToEnd()
                            End Using
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrOcc = True
            err_str = err_str & Space(10) & "$%$ Proc: Decrypt_AIS    Error :" & Err.Description & " $%$"
            Call msglog(Err.Description & Space(10) & "Decrypt_AIS")
        End Try

        Return decryptedText
    End Function

    ''' <summary>
    ''' Turns each pair of hex digits into one byte; for example, "0aFF" gives {10, 255}. An odd
    ''' length returns Nothing with ErrOcc True and adds no text to err_str; a non-hex pair throws
    ''' and is logged.
    ''' </summary>
    Private Function HexStringToByteArray(hexString As String, ByRef ErrOcc As Boolean, ByRef err_str As String) As Byte()
        Dim buffer As Byte() = Nothing
        Try
            If hexString.Length Mod 2 <> 0 Then
                ErrOcc = True
                Exit Function
            End If
            Dim bytes As Byte() = New Byte(hexString.Length \ 2 - 1) {}

            For i As Integer = 0 To hexString.Length - 2 Step 2
                ' i >> 1 halves the even index, so the pair at 4 fills byte 2.
                bytes(i >> 1) = Byte.Parse(hexString.Substring(i, 2), System.Globalization.NumberStyles.HexNumber)
            Next
            buffer = bytes

        Catch ex As Exception
            ErrOcc = True
            err_str = err_str & Space(10) & "$%$ Proc: HexStringToByteArray    Error :" & Err.Description & " $%$"
            Call msglog(Err.Description & Space(10) & "HexStringToByteArray")
        End Try

        Return buffer
    End Function

    ''' <summary>
    ''' Builds PBKDF2 by hand: block n is HMAC(salt ‖ n as 4 big-endian bytes) XOR-ed with each
    ''' following chained HMAC, blocks are joined and the first dklen bytes are returned. With
    ''' SHA-256, hashLength is 32, so dklen 32 needs exactly one block.
    ''' </summary>
    Private Function PBKDF2Sha256GetBytes(dklen As Integer, password As Byte(), salt As Byte(), iterationCount As Integer, ByRef ErrOcc As Boolean, ByRef err_str As String) As Byte()
        Dim result As Byte() = Nothing
        Try
            Using hmac = New HMACSHA256(password)
                Dim hashLength As Integer = hmac.HashSize \ 8

                ' Rounds the byte length up when the hash size in bits is not a multiple of 8.
                If (hmac.HashSize And 7) <> 0 Then
                    hashLength += 1
                End If

                ' This is a ceiling division: for example, dklen 40 with 32-byte blocks gives 2
                ' blocks.
                Dim keyLength As Integer = dklen \ hashLength

                If dklen Mod hashLength <> 0 Then
                    keyLength += 1
                End If

                ' This holds the salt plus 4 spare bytes for the block counter.
                Dim extendedkey As Byte() = New Byte(salt.Length + 3) {}
                Buffer.BlockCopy(salt, 0, extendedkey, 0, salt.Length)

                Using ms = New MemoryStream()

                    For i As Integer = 0 To keyLength - 1
                        ' VB gives + higher precedence than >>, and >> higher than And, so this is
                        ' ((i+1) >> 24) And 255; block 1 writes 00 00 00 01.
                        extendedkey(salt.Length) = CType((i + 1 >> 24 And &HFF), Byte)
                        extendedkey(salt.Length + 1) = CType((i + 1 >> 16 And &HFF), Byte)
                        extendedkey(salt.Length + 2) = CType((i + 1 >> 8 And &HFF), Byte)
                        extendedkey(salt.Length + 3) = CType((i + 1 And &HFF), Byte)
                        Dim u As Byte() = hmac.ComputeHash(extendedkey)
                        Array.Clear(extendedkey, salt.Length, 4)
                        ' f starts as the same array as the first U, and each later ComputeHash
                        ' returns a new array, so the XOR builds the result inside that first
                        ' array.
                        Dim f As Byte() = u

                        For j As Integer = 1 To iterationCount - 1
                            u = hmac.ComputeHash(u)

                            For k As Integer = 0 To f.Length - 1
                                f(k) = f(k) Xor u(k)
                            Next
                        Next

                        ms.Write(f, 0, f.Length)
                        Array.Clear(u, 0, u.Length)
                        Array.Clear(f, 0, f.Length)
                    Next

                    Dim dk As Byte() = New Byte(dklen - 1) {}
                    ms.Position = 0
                    ms.Read(dk, 0, dklen)
                    ' The stream is rewound and written with zeros so the derived block bytes do
                    ' not stay in its buffer.
                    ms.Position = 0

                    For i As Long = 0 To ms.Length - 1
                        ms.WriteByte(0)
                    Next

                    Array.Clear(extendedkey, 0, extendedkey.Length)
                    result = dk
                End Using
            End Using

        Catch ex As Exception
            ErrOcc = True
            err_str = err_str & Space(10) & "$%$ Proc: PBKDF2Sha256GetBytes    Error :" & Err.Description & " $%$"
            Call msglog(Err.Description & Space(10) & "PBKDF2Sha256GetBytes")
        End Try

        Return result
    End Function

    ''' <summary>
    ''' When header cell (0,27) carries an RD_PF list that holds the column 14 value of strt_rw, it
    ''' calls processformula on the rows from strt_rw onward that share that value. The last row
    ''' processed gets True in the third argument and the rows before it get False.
    ''' </summary>
    Public Sub chck_processformula_reqd(msfg1 As AxwingridCAERPV1.Axwingrid, strt_rw As Integer)
        On Error GoTo ErrHandler
        Dim ss As String, endrw As Integer, rown As Integer
        If InStr(1, msfg1.TextMatrix(0, 27), "$%RD_PF$%", CompareMethod.Text) > 0 Then
            ss = getSpaceColSpecialStringValues(msfg1.TextMatrix(0, 27), "RD_PF", 0)
            If Trim$(ss) <> "" Then
                If InStr(1, "," & ss & ",", "," & msfg1.TextMatrix(strt_rw, 14) & ",", CompareMethod.Text) > 0 Then
                    ss = msfg1.TextMatrix(strt_rw, 14)
                    rown = strt_rw + 1
                    ' Stops at the first row whose column 14 differs, or at Rows when the run
                    ' reaches the end of the grid.
                    Do While rown <= msfg1.Rows - 1
                        If msfg1.TextMatrix(rown, 14) <> ss Then
                            Exit Do
                        End If
                        rown = rown + 1
                    Loop

                    ' For example, strt_rw 5 with rows 5–7 sharing the value and row 8 different:
                    ' rown stops at 8, endrw is 6, so rows 5 and 6 are processed. A one-row run is
                    ' clamped back to strt_rw.
                    endrw = rown - 2
                    If endrw < strt_rw Then endrw = strt_rw
                    For rown = strt_rw To endrw
                        If rown = endrw Then
                            processformula(msfg1, rown, False, False, False, False, False, False, "", 0)
                        Else
                            processformula(msfg1, rown, True, False, False, False, False, False, "", 0)
                        End If
                    Next
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "chck_processformula_reqd")
    End Sub


    ''' <summary>
    ''' Carries out up to four optional actions in order: copy to a dated mirror backup, add the
    ''' list count to varvalue, write a stack-log entry, and log a special error message. Each
    ''' action has its own flag. Any exception only goes to msglog.
    ''' </summary>
    Public Sub ErrorCheckingReport(ErrDesc As String,
                                   org_filename As String,
                                   procname As String,
                                   mirrorbckup As Boolean,
                                   Optional SpecialErrMsgLogreqd As Boolean = False,
                                   Optional msfg As AxwingridCAERPV1.Axwingrid = Nothing,
                                   Optional varvalue As String = "",
                                   Optional Stackreqd As Boolean = False,
                                   Optional mirrorbckup_filename As String = "",
                                   Optional AutoQuery_reqd As Boolean = False,
                                   Optional ListCntReqd As Boolean = False)
        Try

            Dim strMirPathfilename As String = "", MirrorFilename As String = ""
            Dim ListCntVal As String = ""
            Dim StackErrDetails As String
            Dim fso As New Scripting.FileSystemObject

            If mirrorbckup Then 'will not show in case of cnf file
                MirrorFilename = fso.GetFileName(org_filename)
                ' Replace removes every ".tax", in any case, so "A.TAX" becomes "A" before the
                ' suffix and date are added.
                MirrorFilename = Replace(MirrorFilename, ".tax", "", 1, -1, CompareMethod.Text)
                ' Each folder level (backup root, Tax, then the assessment year) is created when
                ' missing, because CreateFolder cannot make nested paths in one call.
                strMirPathfilename = fso.BuildPath(ModProcessFormula.get_available_drives(curdir1), "Welrezo's mir bkup")
                If fso.FolderExists(strMirPathfilename) = False Then fso.CreateFolder(strMirPathfilename)
                strMirPathfilename = fso.BuildPath(strMirPathfilename, "Tax")
                If fso.FolderExists(strMirPathfilename) = False Then fso.CreateFolder(strMirPathfilename)
                strMirPathfilename = fso.BuildPath(strMirPathfilename, AssYear)
                If fso.FolderExists(strMirPathfilename) = False Then fso.CreateFolder(strMirPathfilename)

                strMirPathfilename = strMirPathfilename & "\" & MirrorFilename & "_" & mirrorbckup_filename & "_" & Format(Now(), "dd-MMM-yyyy") & ".tax.wb"
                ' The name holds only the day, so at most one copy is kept for each file, suffix
                ' and day; later errors on the same day keep the first copy.
                If fso.FileExists(strMirPathfilename) = False Then
                    CopyFileNew(org_filename, strMirPathfilename, False, "ErrorCheckingReport", 0)
                End If
            End If
            fso = Nothing
            If ListCntReqd = True Then
                ListCntVal = ResStatus_ListCount()
                ' The count is added after a comma, so it appears in both the stack entry and the
                ' special message below.
                varvalue = varvalue & "," & ListCntVal
            End If
            If Stackreqd = True Then
                StackErrDetails = "ErrDesc= " & ErrDesc & ", Procname= " & procname & ", Value= " & varvalue & ", Last erreturn:" & Last_EreturnData
                UpdateToWMStackLog(org_filename, StackErrDetails)
                StackErrDetails = ""
            End If
            If SpecialErrMsgLogreqd = True Then SpecialErrorMsgLog(ErrDesc, procname, "Value=" & varvalue & ", Last erreturn:" & Last_EreturnData, msfg, True, False, False, AutoQuery_reqd, -1)
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "ErrorCheckingReport")
        End Try
    End Sub

    ''' <summary>
    ''' Calls RenameOldErrLogfile, then appends one entry to WMStackLog.txt in CurUserAPPpath. The
    ''' entry holds a header line (file, batch, year, timestamp), the given details and the current
    ''' managed stack trace.
    ''' </summary>
    Public Sub UpdateToWMStackLog(filename As String, SeriousErrDetails As String)
        On Error GoTo ErrHandler
        Dim fno As Integer, openfno As Integer, str As String = ""
        RenameOldErrLogfile()
        str = String.Concat("File: ", filename, ",BatchNo: ", batchno, ",Product:Welrezo CA ERP,AY: ", AssYear, ",Date: ", Format(Now(), "dd-MMM-yyyy hh.mm.ss tt"), vbCrLf, SeriousErrDetails, vbCrLf, Environment.StackTrace)
        fno = FreeFile()
        FileOpen(fno, String.Concat(CurUserAPPpath, "\WMStackLog.txt"), OpenMode.Append, OpenAccess.Write, OpenShare.Shared, -1)
        ' openfno records the open handle so the error handler can close it; it is set back to 0
        ' after the normal close so the handler does not close it a second time.
        openfno = fno
        PrintLine(fno, str)
        FileClose(fno)
        openfno = 0
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "UpdateToWMStackLog")
        If openfno <> 0 Then FileClose(openfno)
    End Sub

End Module
