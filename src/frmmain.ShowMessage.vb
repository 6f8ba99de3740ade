' Decides at startup whether to show a payment or renewal reminder for the current customer, and
' whether the program should enter a payment block. ShowMessage gets the customer type and display
' date, checks them against block dates from Misc.txt, then scans the record file MsgDates.txt for
' the message that matches the product flavour and customer type. For customers with a
' registration process it pushes the display date forward through a counter and a date window kept
' under ExtendPayBlock in the app-info grid, and rescans the messages if today falls inside that
' window. It then sets the reminder frequency on FrmReminder and uses the last reminder date under
' PaymentRem, plus the list of PC names on network licences, to decide whether to open the dialog
' now. The shared caniE flag is cleared during the scans and restored on every exit after that
' point, including the error handler.
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility
Imports System.ServiceModel
Imports System.Environment
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports Scripting

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RenewalTypeCust is set to PaymentPending when the customer type is PaymentPending or the
    ''' serial number is blank; otherwise this method leaves it unchanged.
    ''' </summary>
    Private Sub ShowMessage(ByRef slNum As String, ByRef CheckedNetForRegistration As Boolean, ByRef RenewalTypeCust As String)

        Dim z As Integer
        Dim MakeReminderDisplay As Boolean
        Dim NonRenewed As Byte
        Dim cp As Boolean
        Dim ParaCollectMsgValues() As String
        Dim PcNameCount As Integer
        Dim MsgFlagValue As String
        Dim DisDate As String
        Dim caniEbackup As Boolean
        Dim CurrPcName As String
        Dim CustType As String
        Dim IterateArray As String
        Dim BlockPeriod As Integer
        Dim DateMsgStr As String
        Dim DiscountDates() As String
        Dim PayBlockPeriod As String
        Dim Collection1 As New Collection
        Dim freq As Integer
        Dim FSOMsgDates As FileSystemObject
        Dim mflag As String
        Dim PreSalesMsgStr As String
        Dim rng As Integer
        Dim LableMsg As String
        Dim PaymentRem As String
        Dim intfreeFile As Integer
        Dim BlockDate As String
        Dim file1 As String
        Dim file2 As String
        Dim PinMsgTitle As String
        Dim MessageToShow As String
        ' Filled by GetMsgDatesType; element 1 is read as the reference date for the MONTHLY,
        ' WEEKLY and DAILY WITHOUT BLOCK DATE titles.
        Dim ParaMsgValues(2) As String
        ' One fixed-size record of MsgDates.txt, read whole by FileGet. Fields used: 0 message
        ' kind, 1 message text, 2 date or date list, 3 customer type, 4 label text, 5 product
        ' list, 6 flag. Each field goes through Encrypt with mode 1 before use.
        Dim MessageArray(25) As String
        Dim sCustSheetRenNoticeDate As String
        Dim RegProcess As String
        Dim FinYear As String
        Dim CRN As String
        Dim MsgPcNames As String
        Dim ProName As String
        Dim MDate As String
        Dim PrevDisDate As String
        Dim ExtBlockPeriod As String
        Dim blPaymentBlock As Byte
        Dim UserfreqPeriod As String
        Dim errormsg As String

        ' The handler logs the error, restores caniE and closes any record file still open.
        On Error GoTo errHandler

        PaymentRem = ""
        UserfreqPeriod = ""
        MessageToShow = ""
        DisDate = ""
        BlockDate = ""
        DateMsgStr = ""
        LableMsg = ""
        PinMsgTitle = ""
        CRN = ""
        ProName = ""
        RegProcess = ""
        MsgPcNames = ""
        PreSalesMsgStr = ""
        mflag = ""

        ' Saved so caniE can be put back after the scans below clear it.
        caniEbackup = caniE
        FSOMsgDates = New FileSystemObject
        file1 = curdir1 & "\Price\MsgDates.txt"  'getting the prepare File messages Dates
        file2 = curdir1 & "\Price\Misc.txt"
        blPaymentBlock = 0

        ' CRN, ProName, DisDate, DateMsgStr and RegProcess are passed along with the serial.
        ' DisDate is the display date that drives blocking and placeholders for the rest of the
        ' method. A RegProcess above zero turns on the date-extension logic.
        CustType = GetCustType(slNum, CRN, ProName, , DisDate, DateMsgStr, , , RegProcess)
        CheckNResetReminderCount(NonRenewed, RegProcess)
        ' When renewal applicability is 2, RegProcess is forced to 0 so the extension branch is
        ' skipped. The method also returns after the block check, before any dialog.
        If IsRenewal_applicable(False, False) = 2 Then
            RegProcess = 0
        End If

        ' For a registration process, a standing block is cleared so the block is decided again
        ' from the dates further down.
        If Val(RegProcess) > 0 Then
            If PaymentBlock = 1 Then PaymentBlock = 0
        End If

        If CustType = "PaymentPending" Then RenewalTypeCust = "PaymentPending"
        If Trim(slNum) = "" Then RenewalTypeCust = "PaymentPending"
        ' Big-firm licences are matched as UNKNOWN, so only UNKNOWN records apply and the dialog
        ' gets its UnknownType flag.
        If BigFirmLic > 0 Or BigFirmType > 0 Then
            CustType = "UNKNOWN"
        End If

        '------------------------ to check BlockDates Specified in the Misc.txt---------------------------

        '   This is to avoid the Conflict if BlockDate in MsgDates is specified later
        '         than payment block specified in Misc.txt for any particular software
        GetBlockDatesFromMiscFile(file2, BlockDate, DisDate)

        ' The block is lifted when DisDate is later than the Misc.txt block date. For example, a
        ' block date ten days before DisDate gives DateDiff 10, which is above 0, so the block is
        ' cleared.
        If PaymentBlock = 1 And Val(slNum) > 0 Then
            If BlockDate <> "" Then
                If DateDiff(DateInterval.Day, CDate(BlockDate), CDate(DisDate)) > 0 Then
                    PaymentBlock = 0
                    blPaymentBlock = 0
                End If
            End If
        End If

        ' Still blocked: return at once, with caniE not yet touched.
        If PaymentBlock = 1 Then
            Exit Sub
        End If

        ' caniE stays False until it is restored after the extension logic or in the error
        ' handler.
        caniE = False
        If FSOMsgDates.FileExists(file1) Then 'file1 exists in the same folder as app
            ' intfreeFile keeps the open handle so the error handler can close it. It goes back to
            ' 0 once the file is closed.
            z = FreeFile()
            FileOpen(z, file1, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared) 'open file1 for binary access
            intfreeFile = z
            Do While Not (EOF(z)) 'checks for end of file before proceeding
                FileGet(z, MessageArray) ' get next record
                ' Product filter. The record's product list is wrapped in commas so that only a
                ' whole comma-separated entry matches. Records tagged GST apply to GST-only
                ' registrations in GST software, CA-ERP to the other only-registration, and BOTH
                ' when neither only-registration holds.
                If (GST_Software = 1 And isGSTonlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",GST,", CompareMethod.Text) > 0) Or (GST_Software = 0 And isSaralOnlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",CA-ERP,", CompareMethod.Text) > 0) Or (Not isGSTonlyreg() And Not isSaralOnlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",BOTH,", CompareMethod.Text) > 0) Then

                    ' Customer type must match the record, ignoring case.
                    If StrComp(Encrypt(MessageArray(3), 1), CustType, CompareMethod.Text) = 0 Then

                        ' Discount records are used only when a discount string already exists for
                        ' this customer.
                        If StrComp("Discount", Encrypt(MessageArray(0), 1), CompareMethod.Text) = 0 Then

                            If DateMsgStr <> "" Then
                                ' The appended comma makes Split always end with an empty element,
                                ' which the loop skips by stopping at UBound-1. For example, "a,b"
                                ' becomes "a,b," with three elements, and the loop checks indexes
                                ' 0 and 1.
                                DiscountDates = Split(Trim(Encrypt(MessageArray(2), 1)) & ",", ",")
                                'Repeatedly assigning the Previous date
                                For rng = 0 To UBound(DiscountDates) - 1
                                    ' Takes the first discount date that is today or later. If
                                    ' none qualifies, DateMsgStr keeps its earlier value and the
                                    ' check below decides.
                                    If DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(DiscountDates(rng)))) >= 0 Then
                                        DateMsgStr = DiscountDates(rng)
                                        Exit For
                                    End If
                                Next
                                ' A date still ahead fills the record's ~discountdate~
                                ' placeholder. PreSalesMsgStr becomes SHOW only when 1 to 10 days
                                ' remain: 4 days gives SHOW, while 0 days gives blank.
                                If DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(DateMsgStr))) >= 0 Then
                                    PrevDisDate = datevalidity(DateMsgStr)
                                    DateMsgStr = Replace(Encrypt(MessageArray(1), 1), "~discountdate~", DateMsgStr, , , CompareMethod.Text)
                                    If DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(PrevDisDate)) <= 10 And DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(PrevDisDate)) > 0 Then
                                        PreSalesMsgStr = "SHOW"
                                    Else
                                        PreSalesMsgStr = ""
                                    End If
                                Else
                                    ' A past discount date removes the discount label.
                                    DateMsgStr = ""
                                End If
                            End If
                        Else
                            ' GetMsgDatesType decides from the record kind and its date field
                            ' whether the record applies now, and also sets PinMsgTitle and
                            ' ParaMsgValues. A later matching record overwrites an earlier one, so
                            ' the last match in the file wins.
                            If GetMsgDatesType(UCase(Trim(Encrypt(MessageArray(0), 1))), UCase(Trim(Encrypt(MessageArray(2), 1))), PinMsgTitle, DisDate, ParaMsgValues) Then
                                MessageToShow = Encrypt(MessageArray(1), 1)
                                'this condition is to convert the file path located in telvanix to full path
                                If InStr(1, MessageToShow, ".pdf", CompareMethod.Text) > 0 Then
                                    MessageToShow = curdir1 & "\" & MessageToShow
                                End If

                                If InStr(1, MessageToShow, ".jpg", CompareMethod.Text) > 0 Then
                                    MessageToShow = curdir1 & "\" & MessageToShow
                                End If
                                ' Label text and flag come from the same matching record as the
                                ' message.
                                LableMsg = Encrypt(MessageArray(4), 1)
                                MsgFlagValue = Encrypt(MessageArray(6), 1)

                            End If
                        End If
                    End If
                End If

            Loop
            FileClose(z)
            intfreeFile = 0
        End If

        ' Keeps the unextended display date for the non-renewed check before the dialog, since
        ' DisDate may move below.
        sCustSheetRenNoticeDate = DisDate
        IterateArray = ""
        PayBlockPeriod = ""
        If Val(RegProcess) > 0 Then
            ' ExtendPayBlock holds a counter with a year tag, as "count|year", and a window as
            ' "start|end". The counter is then passed to GetDailyMsgCount as well.
            Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "ExtendPayBlock", IterateArray, PayBlockPeriod, Nothing)
            Call GetDailyMsgCount(IterateArray)
            PayBlockPeriod = Trim(PayBlockPeriod)
            DisDate = datevalidity(DisDate)

            If IterateArray <> "" Then
                ' With no stored window, a window from DisDate to DisDate is used.
                If PayBlockPeriod = "" Then
                    PayBlockPeriod = DisDate & "|" & DisDate
                End If

                ' Splits at the last pipe. For example, "3|2024-2025" gives FinYear "2024-2025"
                ' and a counter of "3".
                FinYear = Mid(IterateArray, InStrRev(IterateArray, "|") + 1)
                IterateArray = Mid(IterateArray, 1, InStrRev(IterateArray, "|") - 1)

                ' A counter stored under any other year tag is reset in both stores. The window
                ' becomes a single space, so the window checks below are skipped while the counter
                ' is 0.
                If FinYear <> "2024-2025" Then
                    IterateArray = ""
                    PayBlockPeriod = " "
                    Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "ExtendPayBlock", IterateArray, PayBlockPeriod)
                    Call saveDailyMsgCount(IterateArray)
                End If

            End If
            ' Another extension is allowed while the counter is below RegProcess. An existing run
            ' continues. A new run starts only when the title begins with DAILY or BLOCK.
            If Val(IterateArray) < Val(RegProcess) Then
                If Val(IterateArray) > 0 Then
                    MakeReminderDisplay = True
                Else
                    If InStr(1, Trim(PinMsgTitle), "DAILY", CompareMethod.Text) = 1 Or InStr(1, Trim(PinMsgTitle), "BLOCK", CompareMethod.Text) = 1 Then
                        MakeReminderDisplay = True
                    End If
                End If

                If MakeReminderDisplay = True Then
                    ' PaymentRem is the date of the last reminder; UserfreqPeriod is the frequency
                    ' stored with it.
                    Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PaymentRem", PaymentRem, UserfreqPeriod, Nothing)

                    BlockPeriod = 0
                    If Trim(PaymentRem) <> "" Then
                        ' Days since the last reminder; 0 means a reminder was already shown
                        ' today.
                        BlockPeriod = DateDiff(DateInterval.Day, CDate(datevalidity(PaymentRem)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
                    End If

                    ' Extends at most once per day: the new end is today plus RegProcess minus the
                    ' counter. For example, RegProcess 5 and counter 2 give today plus 3 days. It
                    ' replaces DisDate only if later. The counter is incremented here but saved
                    ' only after the dialog.
                    If (BlockPeriod <> 0) Or (Trim(PaymentRem) = "") Then
                        ExtBlockPeriod = VB6.Format(DateAdd(DateInterval.Day, Val(RegProcess) - Val(IterateArray), Today), "dd-MMM-yyyy")

                        If DateDiff(DateInterval.Day, CDate(DisDate), CDate(ExtBlockPeriod)) > 0 Then
                            PayBlockPeriod = DisDate & "|" & ExtBlockPeriod  'PramDisDate    Extended Date
                            DisDate = ExtBlockPeriod
                        Else
                            PayBlockPeriod = DisDate & "|" & DisDate
                        End If
                        IterateArray = Val(IterateArray) + 1
                    Else
                        ' Already reminded today, so the end of the stored window is reused as
                        ' DisDate.
                        If PayBlockPeriod <> "" And Val(IterateArray) > 0 Then
                            DisDate = datevalidity(Mid(PayBlockPeriod, InStr(1, PayBlockPeriod, "|") + 1))
                        End If
                    End If


                End If

            Else

                ' Counter has reached RegProcess.
                If Val(RegProcess) > 0 And blPaymentBlock = 1 Then
                    caniE = caniEbackup
                    PaymentBlock = 1
                    Exit Sub
                End If

                ' Once extensions are used up, DisDate is capped at the end of the stored window,
                ' so the block date cannot move further out.
                If Mid(PayBlockPeriod, InStr(1, PayBlockPeriod, "|") + 1) <> DisDate Then 'if the previous Date is less than the Display(MsgDates) Date then  we wont make Payblock 
                    If DateDiff(DateInterval.Day, CDate(datevalidity(Mid(PayBlockPeriod, InStr(1, PayBlockPeriod, "|") + 1))), CDate(datevalidity(DisDate))) < 0 Then
                        DisDate = datevalidity(Mid(PayBlockPeriod, InStr(1, PayBlockPeriod, "|") + 1))
                    End If
                End If
            End If

            ' When today lies within the window, both ends inclusive, the records are scanned
            ' again against the extended DisDate so GetMsgDatesType can choose a message for it.
            ' Discount records are ignored on this pass.
            If PayBlockPeriod <> "" And Val(IterateArray) > 0 Then
                If DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(Mid(PayBlockPeriod, 1, InStr(1, PayBlockPeriod, "|") - 1))) <= 0 And DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(Mid(PayBlockPeriod, InStr(1, PayBlockPeriod, "|") + 1))) >= 0 Then

                    If FSOMsgDates.FileExists(file1) Then 'file1 exists in the same folder as app
                        z = FreeFile()
                        FileOpen(z, file1, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared) 'open file1 for binary access
                        intfreeFile = z
                        Do While Not (EOF(z)) 'checks for end of file before proceeding
                            FileGet(z, MessageArray) ' get next record
                            If (GST_Software = 1 And isGSTonlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",GST,", CompareMethod.Text) > 0) Or (GST_Software = 0 And isSaralOnlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",CA-ERP,", CompareMethod.Text) > 0) Or (Not isGSTonlyreg() And Not isSaralOnlyreg() And InStr(1, "," & Encrypt(MessageArray(5), 1) & ",", ",BOTH,", CompareMethod.Text) > 0) Then

                                If StrComp(Encrypt(MessageArray(3), 1), CustType, CompareMethod.Text) = 0 Then
                                    If StrComp("Discount", Encrypt(MessageArray(0), 1), CompareMethod.Text) = 0 Then
                                    Else

                                        If GetMsgDatesType(UCase(Trim(Encrypt(MessageArray(0), 1))), UCase(Trim(Encrypt(MessageArray(2), 1))), PinMsgTitle, DisDate, ParaMsgValues) Then
                                            MessageToShow = Encrypt(MessageArray(1), 1)
                                            If InStr(1, MessageToShow, ".pdf", CompareMethod.Text) > 0 Then
                                                MessageToShow = curdir1 & "\" & MessageToShow
                                            End If

                                            If InStr(1, MessageToShow, ".jpg", CompareMethod.Text) > 0 Then
                                                MessageToShow = curdir1 & "\" & MessageToShow
                                            End If
                                            LableMsg = Encrypt(MessageArray(4), 1)
                                            MsgFlagValue = Encrypt(MessageArray(6), 1)
                                        End If

                                    End If
                                End If

                            End If
                        Loop
                        FileClose(z)
                        intfreeFile = 0
                    End If
                End If
            End If
        End If

        ' From here caniE has its original value on every path.
        caniE = caniEbackup

        ' Days until DisDate. For example, a DisDate one day past gives -1, and today gives 0;
        ' both set the block.
        BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(DisDate)))
        If BlockPeriod <= 0 Then
            PaymentBlock = 1    'he should make payment up to DisDate
        End If

        ' Renewal case: stop after the block decision, without a dialog.
        If IsRenewal_applicable(False, False) = 2 Then
            Exit Sub
        End If

        'Sending Services value to Reminder Form

        If Val(CRN) = -1 Or Val(ProName) = -1 Then
            ' When CRN or ProName is -1, the method continues only if the original display date
            ' has arrived and the customer is marked non-renewed; otherwise it returns here.
            If DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(sCustSheetRenNoticeDate))) <= 0 And NonRenewed = 1 Then
            Else
                Exit Sub
            End If
        End If

        ' Every FrmReminder property write is wrapped by setting Avoidformloadforvarref to 1 and
        ' back to 0; the error handler also resets it.
        Avoidformloadforvarref = 1
        FrmReminder.CmbFreqPeriod = 7
        Avoidformloadforvarref = 0

        ' MONTHLY: days until the reference date, clamped to 7..30, or 0 once the date is reached.
        ' For example, 45 days gives 30, 12 gives 12 and 3 gives 7.
        If PinMsgTitle = "MONTHLY" Then
            MDate = datevalidity(ParaMsgValues(1))
            BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(MDate)))
            Avoidformloadforvarref = 1
            If BlockPeriod > 0 Then
                If BlockPeriod > 30 Then
                    FrmReminder.CmbFreqPeriod = 30
                Else
                    If BlockPeriod > 7 Then
                        FrmReminder.CmbFreqPeriod = BlockPeriod
                    Else
                        FrmReminder.CmbFreqPeriod = 7
                    End If

                End If
            Else
                FrmReminder.CmbFreqPeriod = 0
            End If
            mflag = "HIDE"
            freq = FrmReminder.CmbFreqPeriod
            Avoidformloadforvarref = 0
        ElseIf PinMsgTitle = "WEEKLY" Then
            ' WEEKLY: days until the reference date, capped at 7. For example, 5 days gives 5 and
            ' 0 or less gives 0.
            MDate = datevalidity(ParaMsgValues(1))
            BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(MDate)))
            Avoidformloadforvarref = 1
            If BlockPeriod > 0 Then
                If BlockPeriod > 7 Then
                    FrmReminder.CmbFreqPeriod = 7
                Else
                    FrmReminder.CmbFreqPeriod = BlockPeriod
                End If
            Else
                FrmReminder.CmbFreqPeriod = 0
            End If
            mflag = "HIDE"
            freq = FrmReminder.CmbFreqPeriod
            Avoidformloadforvarref = 0
        ElseIf PinMsgTitle = "DAILY WITHOUT BLOCK DATE" Then
            ' Same combo value as WEEKLY, but the original frequency is 1.
            MDate = datevalidity(ParaMsgValues(1))
            BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(MDate)))
            Avoidformloadforvarref = 1
            If BlockPeriod > 0 Then
                If BlockPeriod > 7 Then
                    FrmReminder.CmbFreqPeriod = 7
                Else
                    FrmReminder.CmbFreqPeriod = BlockPeriod
                End If
            Else
                FrmReminder.CmbFreqPeriod = 0
            End If
            Avoidformloadforvarref = 0
            freq = 1
        ElseIf PinMsgTitle = "DAILY WITH BLOCK DATE" Then
            ' The reference is ten days before DisDate. For example, DisDate 25 days away gives a
            ' reference 15 days away and a combo value of 7. The frequency ends at 1 either way.
            MDate = VB6.Format(DateAdd(DateInterval.Day, -10, CDate(DisDate)), "dd-mmm-yyyy")
            BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(MDate)))
            Avoidformloadforvarref = 1
            If BlockPeriod > 0 Then
                freq = 7
                If BlockPeriod > 7 Then
                    FrmReminder.CmbFreqPeriod = 7
                Else
                    FrmReminder.CmbFreqPeriod = BlockPeriod
                End If
            Else
                FrmReminder.CmbFreqPeriod = 0
            End If
            Avoidformloadforvarref = 0
            freq = 1
        Else
            ' Other titles get no frequency.
            Avoidformloadforvarref = 1
            FrmReminder.CmbFreqPeriod = 0
            Avoidformloadforvarref = 0
            freq = 0
        End If

        ' ~lastDate~ shows the final DisDate, including any extension.
        MessageToShow = Replace(MessageToShow, "~lastDate~", DisDate, , , CompareMethod.Text)

        LableMsg = Replace(LableMsg, "~lastDate~", DisDate, , , CompareMethod.Text)

        ' Nothing is shown unless a record supplied a message.
        If MessageToShow <> "" Then
            ' Collection1 receives the PC names stored with the last reminder.
            Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PaymentRem", PaymentRem, UserfreqPeriod, Collection1)
            Avoidformloadforvarref = 1
            FrmReminder.OrgFreqPeriod = freq
            FrmReminder.UserFreqPeriod = CInt(Val(UserfreqPeriod))
            Avoidformloadforvarref = 0
            If Trim(PaymentRem) <> "" Then
                BlockPeriod = DateDiff(DateInterval.Day, CDate(datevalidity(PaymentRem)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
            End If
            ' Network licence: item 1 holds the pipe-separated PCs already reminded today. A new
            ' PC is added while there are fewer than three names; for example, "A|B" has UBound 1,
            ' so C is added to give "A|B|C". If no reminder was given today, or the list is empty,
            ' the list restarts with this PC. cp marks that the list changed.
            If IsServerLic > 0 Then 'Network Licensee
                If Collection1.Count > 0 Then
                    MsgPcNames = Collection1.Item(1)
                    CurrPcName = pcname()
                    If Trim(MsgPcNames) <> "" And BlockPeriod = 0 Then
                        ParaCollectMsgValues = Split(MsgPcNames, "|")
                        If MsgPcNames = "" Then
                            PcNameCount = -1
                        Else
                            PcNameCount = UBound(ParaCollectMsgValues)
                        End If
                        If PcNameCount < 2 Then
                            If InStr(1, "|" & MsgPcNames & "|", "|" & CurrPcName & "|", CompareMethod.Text) = 0 Then
                                cp = True
                                Call EditCollectionItem(Collection1, 1, MsgPcNames & "|" & CurrPcName)
                                MsgPcNames = MsgPcNames & "|" & CurrPcName
                            End If
                        End If
                    Else
                        cp = True
                        Call EditCollectionItem(Collection1, 1, CurrPcName)
                        MsgPcNames = CurrPcName

                    End If

                Else
                    cp = True

                    Collection1.Add(pcname())
                    MsgPcNames = pcname()


                End If
            End If

            ' The dialog is considered when at least a day has passed, no reminder was ever given,
            ' or this PC was just added to a list of several names.
            If BlockPeriod <> 0 Or Trim(PaymentRem) = "" Or (cp And InStr(1, MsgPcNames, "|") > 0) Then
                If Trim(PaymentRem) <> "" Then
                    ' A last reminder dated in the future switches to days until DisDate and drops
                    ' the user frequency.
                    If BlockPeriod < 0 Then
                        BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(DisDate)))
                        UserfreqPeriod = 0
                    End If

                    ' BLOCK: the gap between the last reminder and DisDate decides the dialog,
                    ' with a zero or equal gap forced to -1 and the combo cleared.
                    If PinMsgTitle = "BLOCK" Then
                        If PaymentRem = DisDate Then
                            BlockPeriod = -1
                        Else
                            BlockPeriod = DateDiff(DateInterval.Day, CDate(VB6.Format(PaymentRem, "dd-mmm-yyyy")), CDate(datevalidity(DisDate)))
                            If BlockPeriod = 0 Then
                                BlockPeriod = -1
                            End If
                        End If
                        Avoidformloadforvarref = 1
                        FrmReminder.CmbFreqPeriod = 0
                        Avoidformloadforvarref = 0
                    End If
                End If
                ' The dialog is due when the days since the last reminder reach the user
                ' frequency, or under the same first-time or new-PC conditions.
                If BlockPeriod >= Val(UserfreqPeriod) Or Trim(PaymentRem) = "" Or (cp And InStr(1, MsgPcNames, "|") > 0) Then
                    ' Today's date, the frequency and the PC list are stored before the dialog
                    ' opens.
                    Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PaymentRem", VB6.Format(Today, "dd-mmm-yyyy"), freq, Collection1)

                    Avoidformloadforvarref = 1
                    FrmReminder.MessageToShow = MessageToShow
                    FrmReminder.LableMsg = LableMsg
                    FrmReminder.LabelDiscount = DateMsgStr
                    If UCase(CustType) = "UNKNOWN" Then
                        FrmReminder.UnknownType = True
                    End If
                    Avoidformloadforvarref = 0
                    ' The dialog opens only in visible mode and outside automatic continuation;
                    ' lblHurry.Tag carries the HURRY and HIDE markers.
                    If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
                        FrmReminder.lblHurry.Tag = "#HURRY$" & PreSalesMsgStr & "|#HIDE$ " & mflag & "|"
                        FrmReminder.ShowDialog()
                        If Not IsFormLoaded("FrmReminder", "") Then Disposeforms(FrmReminder)
                    End If


                    ' The extension counter and window are saved with the year tag only when the
                    ' PC list was unchanged or holds a single name.
                    If cp = False Or (cp And InStr(1, MsgPcNames, "|") = 0) Then
                        If Val(RegProcess) > 0 Then
                            If Val(IterateArray) > 0 And Trim(PayBlockPeriod) <> "" Then
                                Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "ExtendPayBlock", IterateArray & "|2024-2025", PayBlockPeriod)
                                Call saveDailyMsgCount(IterateArray & "|2024-2025")
                            End If
                        End If
                    End If

                End If

            End If

        End If

        ' Restored again for the paths that reached the dialog logic.
        caniE = caniEbackup

        Array.Clear(MessageArray, 0, MessageArray.Length)
        DiscountDates = Nothing
        FSOMsgDates = Nothing

        Exit Sub

' Also reached from conversion errors on the date strings.
errHandler:
        Avoidformloadforvarref = 0

        caniE = caniEbackup

        errormsg = Err.Description & Space(10) & "ShowMessage"
        Call msglog(errormsg, False, True)


        If intfreeFile <> 0 Then
            FileClose(intfreeFile)
        End If


    End Sub


End Class
