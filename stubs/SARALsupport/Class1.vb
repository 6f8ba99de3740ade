' Stand-in for SARALsupport.dll (Class1), the maker's own support library, which is not in this
' repository. The program creates it as CommonObj (frmSplash.vb, held late-bound As Object) and
' calls it for three kinds of work:
'  - plain helpers (dates, paths, PC names, clipboard, text measuring, file checksums, the GSTIN
'    check digit): done here for real;
'  - the licence service (registration, serial numbers, licence counts, demo limits, hardware
'    keys, the registration forms): as the stand-in of a licence service it always answers "not
'    registered" and registers nothing. The demo counters the program keeps are stored and read
'    back, so the demo limits the program applies stay in force across starts;
'  - hidden text (keys, the encryption table): nothing is decoded; each such member says what it
'    returns.
' It reaches back into the program through the bridge form frmmodule (its *_Insaral members).
Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace SARALsupport

    Public Class Class1

        ''' <summary>The program's bridge form (frmmodule), found from the label given to loadReqdforms.</summary>
        Private host As Object

#Region "Start, end and the formula engine"

        ''' <summary>Takes the bridge form from its label and tells the program it is not registered.</summary>
        Public Sub loadReqdforms(ByVal mainLabel As Object, ByVal moduleLabel As Object, ByVal mdiLabel As Object)
            host = CType(moduleLabel, Control).FindForm()
            host.set_Unregister_Insaral(True)
        End Sub

        ''' <summary>This library opens no form of its own, so there is none to close.</summary>
        Public Sub unload_allloaded_form()
        End Sub

        ''' <summary>
        ''' Recalculates the row's own formulas (column 13, output columns in column 12) with the
        ''' program's formula engine, then each row its formula flow (column 21, "@index" items)
        ''' names, once each, stopping at Flowstopindex / Flowstoprow.
        ''' </summary>
        Public Sub processformula(ByVal msfg1 As Object, ByVal row As Integer, Optional ByVal only_cur_row_process As Boolean = False, Optional ByVal AvoidShowRowsProcess As Boolean = False, Optional ByVal ForInterITR3cd As Boolean = False, Optional ByVal ForHiderowPF As Boolean = False, Optional ByVal SecondHideReqd As Boolean = False, Optional ByVal seventhindexavoided As Boolean = False, Optional ByVal Flowstopindex As String = "", Optional ByVal Flowstoprow As Integer = 0)
            FormulaFlow(msfg1, row, only_cur_row_process, ForInterITR3cd, Flowstopindex, Flowstoprow, New Collections.Generic.HashSet(Of Integer))
        End Sub

        Private Sub FormulaFlow(ByVal msfg1 As Object, ByVal row As Integer, ByVal onlyThisRow As Boolean, ByVal ForInterITR3cd As Boolean, ByVal Flowstopindex As String, ByVal Flowstoprow As Integer, ByVal done As Collections.Generic.HashSet(Of Integer))
            If row <= 0 OrElse Not done.Add(row) Then Exit Sub
            If Trim(msfg1.TextMatrix(row, 13)) <> "" AndAlso Trim(msfg1.TextMatrix(row, 12)) <> "" Then
                host.set_frow_Insaral(row)
                host.process_all_formula_Insaral(msfg1, "%G%", ForInterITR3cd)
            End If
            If onlyThisRow OrElse (Flowstoprow > 0 AndAlso row = Flowstoprow) Then Exit Sub
            For Each item As String In Split(CStr(msfg1.TextMatrix(row, 21)), "@")
                item = Trim(item)
                If item = "" OrElse item = "-" Then Continue For
                If Flowstopindex <> "" AndAlso item = Flowstopindex Then Exit Sub
                FormulaFlow(msfg1, host.searchforindex_Insaral(msfg1, item, 0, 0), False, ForInterITR3cd, Flowstopindex, Flowstoprow, done)
            Next
        End Sub

        ''' <summary>Sub-window recalculation: its layout can't be read from the program; nothing is done.</summary>
        Public Sub processformulasub(ByVal msfg1 As Object, ByVal row As Integer, Optional ByVal avoid_rowhide As Boolean = False)
        End Sub

        ''' <summary>Carrying a change on to the other sub-windows: nothing is done, as above.</summary>
        Public Sub effecttothersubwindows(ByVal msfg1 As Object, ByVal row As Integer)
        End Sub

#End Region

#Region "Plain helpers"

        Public Function is_date_fromDLL(ByVal value As Object) As Boolean
            Return IsDate(value)
        End Function

        ''' <summary>
        ''' The UNC form (\\pc\share\...) of a path. A UNC path is its own; a local folder is shared
        ''' nowhere on this machine, so it has none: "".
        ''' </summary>
        Public Function GetGivenPathUNCname_InDll(ByVal givenPath As String, Optional ByRef shareName As String = "", Optional ByVal avoidMsglog As Boolean = False) As String
            Return If(givenPath IsNot Nothing AndAlso givenPath.StartsWith("\\"), givenPath, "")
        End Function

        Public Function GetUncName_fromdotnet(ByVal FileSpec As String, Optional ByVal GetAllNames As Boolean = False, Optional ByVal avoidMsglog As Boolean = False) As String
            Return GetGivenPathUNCname_InDll(FileSpec)
        End Function

        ''' <summary>The computer a path lives on: the server of a UNC path, else this machine.</summary>
        Public Function GetPcName_fromdll(ByVal givenPath As String) As String
            If givenPath IsNot Nothing AndAlso givenPath.StartsWith("\\") Then
                Dim rest As String = givenPath.Substring(2)
                Dim i As Integer = rest.IndexOf("\"c)
                Return If(i < 0, rest, rest.Substring(0, i))
            End If
            Return Environment.MachineName
        End Function

        ''' <summary>No folder is shared over the network from this machine.</summary>
        Public Function isFolderShared_fromDll(ByVal folderPath As String, Optional ByVal checkSubfolders As Boolean = False) As Boolean
            Return False
        End Function

        Public Sub get_Path_fromDll(ByRef machinename As String, ByRef username As String)
            machinename = Environment.MachineName
            username = Environment.UserName
        End Sub

        ''' <summary>The session id of this process, or of the process with the given id.</summary>
        Public Function TerminalServerSessionId_fromdotnet(Optional ByVal CheckForProcessID As Integer = 0) As String
            Dim p As Process = If(CheckForProcessID = 0, Process.GetCurrentProcess(), Process.GetProcessById(CheckForProcessID))
            Return CStr(p.SessionId)
        End Function

        Public Function SetClipboardText(ByVal text As String) As Boolean
            Try
                If text = "" Then Clipboard.Clear() Else Clipboard.SetText(text)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Height in twips of the text wrapped to the width (twips) in the label's font.</summary>
        Public Function lbl_height_InDll(ByVal lbl As Object, ByVal text As String, ByVal widthTwips As Single) As Integer
            Return TextTwips(text, CType(lbl, Control).Font, widthTwips).Height
        End Function

        ''' <summary>Height in twips of the text wrapped to the width (twips) in the grid's font.</summary>
        Public Function setheight_fromDll(ByVal grid As Object, ByVal text As String, ByVal widthTwips As Single) As Integer
            Return TextTwips(text, CType(grid, Control).Font, widthTwips).Height
        End Function

        ''' <summary>Width in twips of the text on one line in the given font.</summary>
        Public Function setcontentwidth_fromDll(ByVal text As String, ByVal fontName As String, ByVal fontSize As Single, ByVal bold As Boolean, ByVal italic As Boolean) As Integer
            Using f As New Font(fontName, fontSize, If(bold, FontStyle.Bold, FontStyle.Regular) Or If(italic, FontStyle.Italic, FontStyle.Regular))
                Return TextTwips(text, f, 0).Width
            End Using
        End Function

        ''' <summary>The MD5 checksum of the file as upper-case hex, "" when there is no such file.</summary>
        Public Function GetCRC_fromDll(ByVal filename As String) As String
            Dim p As String = LocalPath(filename)
            If Not File.Exists(p) Then Return ""
            Using hasher As MD5 = MD5.Create(), s As Stream = File.OpenRead(p)
                Return BitConverter.ToString(hasher.ComputeHash(s)).Replace("-", "")
            End Using
        End Function

        ''' <summary>
        ''' The value as it is to be written in UTF-8. The program writes its files in UTF-8 here,
        ''' so the text is already right as it stands: the input.
        ''' </summary>
        Public Function GetUTF8EncodedString_fromdotnet(ByVal svalue As String) As String
            Return svalue
        End Function

        ''' <summary>The GSTIN check digit: the 15th character against the first 14 (mod 36).</summary>
        Public Function Validate_CheckDigit_fromDll(ByVal gstin As String) As Boolean
            Const chars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            If gstin Is Nothing OrElse gstin.Length <> 15 Then Return False
            gstin = gstin.ToUpperInvariant()
            Dim sum As Integer = 0
            For i As Integer = 0 To 13
                Dim v As Integer = chars.IndexOf(gstin(i))
                If v < 0 Then Return False
                Dim product As Integer = v * If(i Mod 2 = 0, 1, 2)
                sum += product \ 36 + product Mod 36
            Next
            Return gstin(14) = chars((36 - sum Mod 36) Mod 36)
        End Function

        ''' <summary>"GST" when the running product is the GST one, else "".</summary>
        Public Function getinstalled_productinapp_path_fromDll(ByVal apppath As String) As String
            Return If(CInt(host.get_GST_Software_Insaral()) = 1, "GST", "")
        End Function

        ''' <summary>"": the program then makes the return's digest itself (generate_digest2).</summary>
        Public Function generate_digest_fromdotnet(ByVal File_Path As String, ByVal Secret_Key As String, ByVal iterations As Integer) As String
            Return ""
        End Function

#End Region

#Region "Licence service: always not registered"

        Public Function is_registered_fromDll(ByVal FromLoadInitialize As Boolean, Optional ByRef sSharedAppPath As String = "", Optional ByRef Slno_show As Boolean = False) As Boolean
            host.set_Unregister_Insaral(True)
            Return False
        End Function

        ''' <summary>
        ''' Keeps the program's demo counters (days, prints, e-returns, 3CD and service-tax
        ''' e-returns) between starts: False stores them, True reads them back.
        ''' </summary>
        Public Sub demo_setting_fromDll(ByRef Is_retrieve As Boolean)
            Dim store As String = LocalPath(LicenceFolder() & "\Demo.cnt")
            If Is_retrieve Then
                If Not File.Exists(store) Then Exit Sub
                Dim v() As String = File.ReadAllText(store).Split("|"c)
                host.set_DemoRemainDate_Insaral(CInt(Val(v(0))))
                host.set_demoremainprint_Insaral(CInt(Val(v(1))))
                host.set_demoremainEreturn_Insaral(CInt(Val(v(2))))
                host.set_demoremain_3cd_Ereturn_Insaral(CInt(Val(v(3))))
                host.set_demoremain_ServiceTax_Ereturn_Insaral(CInt(Val(v(4))))
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(store))
                File.WriteAllText(store, String.Join("|", host.get_DemoRemainDate_Insaral(), host.get_demoremainprint_Insaral(), host.get_demoremainEreturn_Insaral(), host.get_demoremain_3cd_Ereturn_Insaral(), host.get_demoremain_ServiceTax_Ereturn_Insaral()))
            End If
        End Sub

        ''' <summary>No demo extent is granted, so no feature passes it.</summary>
        Public Function demoExtentCheck_fromDll(ByVal FeatureName As String, ByRef incCount As Boolean) As Boolean
            Return False
        End Function

        ' Licence figures of an unregistered copy: no registration option, no registered year, no
        ' server licence, no demo extent or extent limit, no file-count licence.
        Public Function get_reg_option_fromDll() As Byte
            Return 0
        End Function
        Public Function get_PrevYearReg_Option_fromDll() As Byte
            Return 0
        End Function
        Public Function GST_reg_option_fromDll() As Byte
            Return 0
        End Function
        Public Function get_GST_reg_option_fromDll() As Byte
            Return 0
        End Function
        Public Function PrevYearGST_reg_option_fromDll() As Byte
            Return 0
        End Function
        Public Function get_PrevYearGST_reg_option_fromDll() As Byte
            Return 0
        End Function
        Public Function get_HighestRegYear_fromDll() As Integer
            Return 0
        End Function
        Public Function get_HighestRegYear_curProduct_fromDll() As Integer
            Return 0
        End Function
        Public Function ServerLicCount_InDll() As Integer
            Return 0
        End Function
        Public Function get_ServerLicCount_InDll() As Integer
            Return 0
        End Function
        Public Function DemoExtentSavingLimit_fromDll() As Integer
            Return 0
        End Function
        Public Function get_DemoExtentSavingLimit_fromDll() As Integer
            Return 0
        End Function
        Public Function DemoExtentSavingCount_fromDll() As Integer
            Return 0
        End Function
        Public Function get_DemoExtentSavingCount_fromDll() As Integer
            Return 0
        End Function
        Public Function get_DemoExtentEreturnLimit_fromDll() As Integer
            Return 0
        End Function
        Public Function get_DemoExtentEreturnCount_fromDll() As Integer
            Return 0
        End Function
        Public Function get_ExtentSavingLimit_fromDll() As Integer
            Return 0
        End Function
        Public Function LessFileCount_fromDll() As Integer
            Return 0
        End Function
        Public Function get_LessFileCount_fromDll() As Integer
            Return 0
        End Function
        Public Function getRegisteredAstYr_fromdDll(Optional ByRef RegCode As String = "", Optional ByVal gstreg_ay As Boolean = False) As Integer
            Return 0
        End Function
        Public Function LicTypeCondChk_fromDll(ByRef LicType As Byte, ByVal TypeID As String, Optional ByVal checkonly As Boolean = False) As Byte
            Return 0
        End Function
        Public Function ChkServerLicenseRegistered_fromDll() As Boolean
            Return False
        End Function

        ''' <summary>True: the licensed number of open copies (none) is reached.</summary>
        Public Function CheckMultipleCopyOpenLimit_fromDll(ByVal sSharedAppPath As String, ByRef pcnames As String) As Boolean
            Return True
        End Function

        ''' <summary>False: the program's own comparison of the entry with this copy follows.</summary>
        Public Function Check_SameCopy_fromDll(ByVal ServerName As String, ByVal DPPath As String, ByVal aliasName As String) As Boolean
            Return False
        End Function

        ' Where the licence files would be: <program folder>\Licence. Nothing is registered there.
        Public Function get_regFilePath_fromDll() As String
            Return LicenceFolder() & "\" & get_regFileName_fromDll()
        End Function
        Public Function regFilePath_fromDll() As String
            Return get_regFilePath_fromDll()
        End Function
        Public Function get_WinRegFoldName_fromDll() As String
            Return "Licence"
        End Function
        Public Function get_regFileName_fromDll() As String
            Return "Licence.dat"
        End Function
        Public Function get_UnreginfoPath_fromDll() As String
            Return LicenceFolder() & "\Unreginfo.dat"
        End Function
        Public Function get_ExtentFilePath_fromDll() As String
            Return LicenceFolder() & "\Extent.dat"
        End Function

        ' No serial number, registration code, copy letter, company key, caption or profile.
        Public Function GetCustomerSerialNum_fromDll() As String
            Return ""
        End Function
        Public Function GetRegCodesFromRegPath_FromDll() As String
            Return ""
        End Function
        Public Function GetCurCopyChar_fromDll() As String
            Return ""
        End Function
        Public Function return_CompKey_fromDll(ByVal p1 As Object, ByVal p2 As Object, ByVal p3 As Object, ByVal n1 As Integer, ByVal p4 As Object, ByVal SerialNo As Object, ByVal n2 As Integer, ByRef RegType As String) As String
            RegType = ""
            Return ""
        End Function
        Public Function GetInvDwnld_Compkey_fromDll(ByVal folderPath As String, ByVal ayBegin As String, ByRef onlineind As String, ByRef ay As String) As String
            Return ""
        End Function
        Public Function Get_StrCaption_fromDll(ByVal forMsg As Boolean, ByVal forhelp As Boolean, ByRef msgStr As String) As String
            Return ""
        End Function
        Public Function ProfileDetails_Webservice_fromDll(ByVal slNo As String, ByVal RequestID As String) As String
            Return ""
        End Function
        Public Function autoprofile_show_fromdll(ByVal fromrepreg As Byte) As Boolean
            Return False
        End Function
        Public Function get_ITsite_block_message_from_web_InDll(ByRef request As Object) As String
            Return ""
        End Function

        ''' <summary>The user-data text as given: there are no registration details to add.</summary>
        Public Function txtuserdata_fromDll(ByVal text As String, ByVal p1 As Byte, ByVal p2 As Byte, ByVal p3 As Byte, ByRef RetParam1 As Object, ByRef RetParam2 As Object) As String
            Return text
        End Function

        ''' <summary>The report as given: there are no registration details to add.</summary>
        Public Sub get_reportString_fromDll(ByRef ReportString As String, ByRef CursorString As String)
        End Sub

        ''' <summary>No registration details: the arguments stay as given.</summary>
        Public Sub GetYourInfoDetails_fromdll(ByRef YourinfoslNum As String, ByRef OfnigerSlno As String, ByRef return_any As Boolean, ByRef emailstr As String)
        End Sub

        ''' <summary>No serial number: the arguments stay as given.</summary>
        Public Sub ReadtdsInfo_fromDll(ByRef TdsSlNum As String, ByRef GetTdsSlNum As Boolean)
        End Sub

        ''' <summary>Registration details are not kept.</summary>
        Public Sub SaveYourInfo_fromDll(ByRef strSlNum As String, ByRef email As String)
        End Sub

        ''' <summary>The payment-address service is not there; the program falls back to its configured address.</summary>
        Public Function getURL_onlinepay_fromDll(ByVal dotnet_methd_check As Boolean, ByRef err_occured As Boolean) As String
            Throw New InvalidOperationException("The online-payment address service is not available.")
        End Function

        ' Extent counts and limits, licence files and server details: nothing is granted, so
        ' there is nothing to read, count or record.
        Public Sub GetExtentCountFromExtcntFile_fromDll(ByRef getdemocount As Boolean, ByRef democountrowfound As Boolean, ByRef demoCheck_date As String)
        End Sub
        Public Sub GetExtentLimitfromRegFile_fromDll()
        End Sub
        Public Sub BlockCountSavetoRegFile_fromDll(ByVal FeatureName As String)
        End Sub
        Public Sub UpdateSrvrLicInfoFile_fromDll()
        End Sub
        Public Sub UpdateServerDetails_fromdll()
        End Sub

        ' Registration, activation and un-registration: refused. No form is shown, no key is
        ' accepted, and the copy stays unregistered.
        Public Sub ShowfrmEnterReg_fromdll()
        End Sub
        Public Sub ShowfrmAutoRegistration_fromDll()
        End Sub
        Public Sub set_auto_regType_fromDll(ByVal regType As Byte)
        End Sub
        Public Sub ShowfrmCR_fromDll()
        End Sub
        Public Function Show_Reg_fromDll() As Boolean
            Return False
        End Function
        Public Sub autoreg_fromDll(ByVal calledFrom As String)
        End Sub
        Public Sub mnuunregister_Click_fromDll()
        End Sub
        Public Sub Unregister_saral_fromDll(ByVal reason As String, ByVal silent As Boolean)
        End Sub
        Public Sub ChkAndAutoRegisterSub_fromDll(ByVal KeyStr As String)
        End Sub
        Public Sub AutoRegUsingKeyFromQM_fromdotnet(ByVal CommandLine As String)
        End Sub
        Public Function AutoRegAccessCode_fromdotnet(ByVal AccessCode As String, Optional ByVal TextHandle As Integer = 0) As Boolean
            Return False
        End Function
        Public Sub RegKeyAllot_For_NewCust_fromDll(ByVal cmdLine As String)
        End Sub
        Public Sub generate_SurrCode_fromDll()
        End Sub

        ' Hardware keys the licence is bound to: none is read.
        Public Function GetBootPhysicalDrive_fromdotnet(ByRef drv As String, ByRef SCSITargetId As Integer) As Integer
            Return 0
        End Function
        Public Function RetHD_SlNo_fromdotnet(Optional ByVal IsLocal As Byte = 0, Optional ByVal WriteJpg As Byte = 0, Optional ByVal NetWrk_Path As String = "") As String
            Return ""
        End Function
        Public Function get_pccode_InDLL(ByVal forKey As Boolean) As String
            Return ""
        End Function
        Public Function GetDriveKey_InDLL(ByVal driveLetter As String) As String
            Return ""
        End Function

#End Region

#Region "Hidden text: nothing is decoded"

        ''' <summary>Would fill the program's character table for Encrypt; the table is left as given.</summary>
        Public Sub Encryptstr(ByRef table As String(,))
        End Sub

        ''' <summary>Neither encodes nor decodes: returns the input.</summary>
        Public Function AsciiEncrypt_fromDll(ByVal value As String, ByVal EncOrDec As Byte, ByVal calledproc As String) As String
            Return value
        End Function

        ''' <summary>Neither encodes nor decodes a key: returns the input.</summary>
        Public Function REG_KEY_CRYPT_InDll(ByVal value As String, ByVal mode As Integer) As String
            Return value
        End Function

#End Region

        Private Function LicenceFolder() As String
            Dim dir As String = If(host IsNot Nothing, CStr(host.get_curdir1_Insaral()), AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c))
            Return dir & "\" & get_WinRegFoldName_fromDll()
        End Function

        ''' <summary>The program's "\" path as this system writes it.</summary>
        Private Shared Function LocalPath(ByVal p As String) As String
            Return If(Path.DirectorySeparatorChar = "/"c, p.Replace("\"c, "/"c), p)
        End Function

        ''' <summary>Size of the text in twips; a width above 0 (twips) wraps it.</summary>
        Private Shared Function TextTwips(ByVal text As String, ByVal f As Font, ByVal widthTwips As Single) As Size
            Dim dpi As SizeF
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                dpi = New SizeF(g.DpiX, g.DpiY)
            End Using
            Dim flags As TextFormatFlags = TextFormatFlags.NoPadding
            Dim bounds As New Size(Integer.MaxValue, Integer.MaxValue)
            If widthTwips > 0 Then
                flags = flags Or TextFormatFlags.WordBreak
                bounds.Width = CInt(widthTwips * dpi.Width / 1440)
            End If
            Dim px As Size = TextRenderer.MeasureText(If(text, ""), f, bounds, flags)
            Return New Size(CInt(px.Width * 1440 / dpi.Width), CInt(px.Height * 1440 / dpi.Height))
        End Function

    End Class

End Namespace
