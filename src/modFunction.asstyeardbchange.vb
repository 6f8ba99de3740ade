' Switches the program to the assessment year in AssYear. It closes and reopens the two Access
' connections: con for the year's main file and ConOtherAY for its Others_ file. Each is taken
' either from the local application-data folder or from the program's dbmain folder, and converter
' codes are then loaded from the Others_ file. The menus on MDIItax and frmmain are then reshaped
' in one of two ways. When GST_Software is 1, income-tax items are hidden and others are
' relabelled for GST; otherwise each income-tax item's visibility, enablement and year-stamped
' caption is set from ay_First_part and AssYear. Both paths reload permanent information into
' MDIItax.MSFG_Pinfo near their end, and any runtime error jumps to a handler that logs it and
' skips whatever setup remains.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction
    ''' <summary>
    ''' Expects AssYear in the "YYYY-YYYY" form compared in the Select Case below, because every
    ''' file name and caption is cut from fixed character positions of it, and expects ay_First_part
    ''' to hold the year's first part for the numeric comparisons.
    ''' </summary>
    Public Sub asstyeardbchange()
        Dim dbname As String
        Dim fso As Scripting.FileSystemObject
        ' Any runtime error from here on, such as a failed database open or a menu key that does
        ' not resolve, jumps to ERR1. Every step after the failing one is then skipped, so menus
        ' can be left half set for the new year.
        On Error GoTo ERR1
        ' Flag with values 0 or 1 that picks the folder both database files are read from; it is
        ' also passed on to each open call.
        Dim ayStartinDbMain As Byte
        ' All three are Strings. Later they are reused as scratch holders for two-digit year
        ' parts, and arithmetic on them relies on Option Strict Off converting between text and
        ' numbers.
        Dim partdbmain2, dbothers, LstAy1 As String
        Dim chktext As String = ""
        ' The FileSystemObject is used only to test whether the year's data folder exists.
        fso = New Scripting.FileSystemObject
        ayStartinDbMain = 0
        SetMisConnection("")
        ' The local application-data folder is used only when dbmainInLocalAppdata is set and the
        ' year is recent enough relative to the fixed year text below; otherwise the flag stays 0
        ' and the dbmain folder is used.
        If dbmainInLocalAppdata = True Then
            partdbmain2 = "2024-2025" 'Set from frmyear.activeform
            ' The first four characters give 2024, so with the flag set, any ay_First_part of 2022
            ' or later selects the local folder, and 2021 or earlier keeps the dbmain folder.
            If ay_First_part >= Val(Mid(partdbmain2, 1, 4)) - 2 Then
                ayStartinDbMain = 1
            End If
        End If
        ' Creates the data folder for the new year through datapathsetting, but only when
        ' data_folder_path has no subfolder named after AssYear.
        If fso.FolderExists(data_folder_path & "\" & AssYear) = False Then Call datapathsetting(data_folder_path, AssYear, True)
        ' con is a shared connection that still points at the previous year's file. A State of 1
        ' is ADODB's open state, so it is closed before being reopened on the new file.
        If con.State = 1 Then con.Close()
        If ayStartinDbMain = 1 Then
            ' For AssYear "2020-2021", Mid(AssYear, 3, 2) is "20" and Mid(AssYear, 8) is "21", so
            ' the file is main2021.mdb in the local folder.
            dbname = LocalAppdataFolderPath & "\main" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".mdb" 'change 2017-18 dbname
        Else
            dbname = curdir1 & "\dbmain\" & "main" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".mdb" 'change 2017-18 dbname
        End If
        If (GST_Software = 1) And 0 Then
            If Mid(AssYear, 3, 2) & Mid(AssYear, 8) = "1617" Then
                dbname = Replace(dbname, "1617", "1718")
            End If
        End If
        ' Opens con on the chosen main file. The last argument carries the folder flag, so the
        ' open routine knows which location the path came from.
        OpenCon_ReadonlyMdb(con, dbname, False, True, 1, False, False, ayStartinDbMain)


        If ayStartinDbMain = 1 Then
            ' Built the same way as the main file name, so "2020-2021" gives Others_2021.mdb.
            dbothers = LocalAppdataFolderPath & "\" & "Others_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".mdb" 'change 2017-18 dbothers
        Else
            dbothers = curdir1 & "\dbmain\" & "Others_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".mdb" 'change 2017-18 dbothers
        End If
        If (GST_Software = 1) And 0 Then
            If Mid(AssYear, 3, 2) & Mid(AssYear, 8) = "1617" Then
                dbothers = Replace(dbothers, "1617", "1718")
            End If
        End If

        ' ConOtherAY is closed and reopened for the same reason as con, and it must be open before
        ' the converter codes are read from the same file below.
        If ConOtherAY.State = 1 Then ConOtherAY.Close()
        OpenCon_ReadonlyMdb(ConOtherAY, dbothers, False, True, 3, False, False, ayStartinDbMain)


        ' Before the main form has finished loading, the _Thread variant is called instead of the
        ' direct one. Both receive the Others_ file path just opened.
        If Frmmain_Loaded = True Then
            AddXMLConverterCodeToDictnryOledb(dbothers)
        Else
            AddXMLConverterCodeToDictnryOledb_Thread(dbothers)
        End If
        ereturnsatge_icons_hide()

        ' The e-invoice item is hidden and disabled here for both GST and income-tax mode, since
        ' neither branch below turns it back on.
        MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Visible = False
        MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Enabled = False


        ' GST mode. Items are found by key through menu_index, or by their underscored control
        ' names where no key is used. This branch mostly hides income-tax items and renames shared
        ' ones with GST wording. Nothing here restores the income-tax menus, which is why the Else
        ' branch sets them explicitly.
        If GST_Software = 1 Then
            MDIItax._mnusubviews_40.Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "AISPDF_MAIN")).Visible = False
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "ANOTHER_CAERP")).Text = "Open another GST software (copy)"
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "LASTAY_FILE")).Text = "                - Last FY file"

            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILETEMPLATE")).Visible = False
            frmmain.mnurevisedreturn.Visible = False
            frmmain.mnuRectificationReturn.Visible = False
            frmmain.mnuRectificationDefective.Visible = False
            frmmain.mnuprint.Visible = False
            frmmain.mnufileline4.Visible = False
            frmmain.mnuexporttoexcelsave.Visible = False
            frmmain.mnuonepage.Visible = False ' OnePagesummary
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "TRIAL0")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "TRIAL1")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "WEALTH")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FBT")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_DETAILS")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "PREVIOUSYEAR")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_EXTRA_DET")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADV_MIS")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ITRMISDATA")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "AGRI_INCOME")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "234C_INTEREST_CALC")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "Interhead setoff")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVCURYEAR")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "Index List")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "CITY_PIN_WARD")).Visible = False

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FINALISEDFILETRACKCHANGES")).Visible = False

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "EFILING_REPORT")).Text = "e-Return filed / not filed report"
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FORM3CDREPORT")).Visible = False

            ' Underscored controls such as _mnusubviews_6 are single elements of a control array
            ' addressed by their fixed position, so they move if the array is reordered.
            MDIItax._mnusubviews_6.Visible = False 'Backup History
            MDIItax._mnusubviews_10.Visible = False 'Financial Year
            MDIItax._mnusubviews_26.Visible = False 'Trail Balance

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "USER_LIST")).Visible = False
            MDIItax._mnusubviews_33.Visible = False 'Online services
            MDIItax._mnusubviews_19.Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "BILL DETAILS")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "VIEW BILLS")).Visible = False

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ASSESSEE")).Text = "Home" 'Assessee Details
            MDIItax._mnusubviews_30.Visible = False

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MISDATAFAST")).Visible = False

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MISDATA")).Visible = True

            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IO_CONVERSION")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_IMPORTFROMXML")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_3CD_IMPORTFROMJSON")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "EXPORTTOTDS")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "XMLIMPORT")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "CHANGE_DATES")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "COMPUTATION OPTIONS")).Visible = False

            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "STATUS_ASSTYEAR")).Text = "Change Financial Year"
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "LOCK")).Text = "Lock the file"
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "ADD_TO_LIST")).Text = "Add to User List"
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "ADD_TO_LIST")).Visible = False

            ' The LOCK item is renamed first and then hidden a few lines below, so in GST mode
            ' only its caption changes for later code that shows it again.
            MDIItax._mnusubtools_22.Visible = False  ' submit block deactivate
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "PERIODIC_BACKUP")).Visible = False

            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "LOCK")).Visible = False

            ' UNREGISTER is hidden only when both the current and previous-year GST registration
            ' options read from CommonObj are 0; otherwise it keeps whatever visibility it had.
            If GST_Software = 1 And CommonObj.GST_reg_option_fromDll = 0 And CommonObj.PrevYearGST_reg_option_fromDll = 0 Then
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "UNREGISTER")).Visible = False
            End If

            MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "CLARIFICATION")).Visible = False
            MDIItax.mnuOtherArray(menu_index(MDIItax.mnuOtherArray, "TIP")).Visible = False

            MDIItax.mnuOtherArray(menu_index(MDIItax.mnuOtherArray, "KEYBOARD")).Visible = False


            frmmain.mnuheadingdataentry.Visible = False
            frmmain.mnuItrFilled.Visible = False
            frmmain.mnuItrRecommended.Visible = False
            ' Each ITR form entry in mnuItrdata is looked up by its form key and hidden in turn.
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "1")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "2A")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "2")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "3")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "4S")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "4")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "5")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "6")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "7")).Visible = False
            frmmain.mnuItrdata(menu_index(frmmain.mnuItrdata, "8")).Visible = False
            frmmain.mnuotherItrdata.Visible = False
            frmmain.mnuItrEReturn.Visible = False
            frmmain.mnuItrPaperReturn.Visible = False
            frmmain.mnuallEReturns.Visible = False
            frmmain.mnuallPaperReturns.Visible = False


            frmmain._mnuformlineITR_0.Visible = False

            frmmain.mnuformlineITR(menu_index(frmmain.mnuformlineITR, "TAXAUDITDATAENTRY")).Visible = False

            frmmain.mnuform3CDdetails.Visible = False
            frmmain.mnuform3CDeR.Visible = False

            frmmain.mnuform3CDshow.Visible = False

            frmmain.mnuformline33.Visible = False
            frmmain.mnuchalan00211.Visible = False
            frmmain.mnuselfupline.Visible = False
            frmmain.mnuform30.Visible = False
            frmmain.mnuform10b.Visible = False
            frmmain.mnuform10bb.Visible = False
            frmmain.mnuform10E.Visible = False
            frmmain.mnuform16.Visible = False
            frmmain.mnuform16aa.Visible = False
            frmmain.mnuform10IE.Visible = False
            frmmain.mnuform29b.Visible = False

            frmmain.mnuformBA.Visible = False
            frmmain.mnuformline(menu_index(frmmain.mnuformline, "3CEB")).Visible = False
            frmmain.mnuformline(menu_index(frmmain.mnuformline, "61A")).Visible = False
            frmmain.mnuformline(menu_index(frmmain.mnuformline, "OTHER_FORM_ONLINE")).Visible = False
            frmmain.mnuformline(menu_index(frmmain.mnuformline, "OTHER_FORM_DEPT")).Visible = False
            frmmain.mnuItrInstructions.Visible = False
            frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-DIVTAX")).Visible = False
            frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-WELTAX")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTFORMMONTH")).Visible = True
            frmmain.mnuOnlineChallan.Visible = False
            frmmain.mnublkforms.Visible = False
            frmmain.mnuGStRinstructions.Visible = True

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "FORM26")).Visible = False

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ERETURN_PROCESS")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "INTIMATION")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "REFUNDSTATUS")).Visible = False
            MDIItax._mnuOnlineArray_5.Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "PANREGISTRATION")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "E_FILLPSWD")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "UPDATECERTIFICATE")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ITRV")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "DWNLD_ERETURN")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "RECTIFICATIONSTATUSCHECK")).Visible = False

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "COMPLIANE_SUBMIT")).Visible = False
            MDIItax._mnuOnlineArray_14.Visible = False

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ERI_SUBMIT")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ERI_Status")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "CA_REGISTRATION")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "IT_ACT")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "IT_RULES")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "VERFCATNITR")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "LINK_AADHAAR")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "AADHAAR_REPORT")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "OTHERS")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ITWEBSITELOGIN")).Text = "Login to GST site"

            MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "LOGIN")).Text = "Login to GST site"
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTTOOL")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "CHROME")).Visible = False
            MDIItax._mnuOnlineArray_47.Visible = False

            ' Toolbar item 6 on toolbar 2 is enabled and shown by fixed position rather than by
            ' key.
            frmmain.Toolbar(2).Items(6).Enabled = True
            frmmain.Toolbar(2).Items(6).Visible = True

            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "MISDATA")).Visible = False
            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "IMAGETOPDF")).Visible = False
            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "MASSPAN")).Visible = False
            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "SIGNXML")).Visible = False
            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "COPYXML")).Visible = False

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "COPY_TTRV_PASSWORD")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ADDREG_REP")).Visible = False
            MDIItax._mnuOnlineArray_20.Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTNEWUSER")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ERETURNSUBMIT")).Visible = False

            ' Years 2016 and 2017 pass True so the turnover check boxes are hidden; every other
            ' year passes False.
            If ay_First_part <> 2017 And ay_First_part <> 2016 Then
                frmmain.HideTurnoverInGST(False)
            Else
                frmmain.HideTurnoverInGST(True) ''hide two checkbox in picTurnoverinGst
            End If
            ' In 2017 the April, May and June GST month items are hidden, and so is the
            ' previous-year import. Later years show that import and caption it with the year
            ' range.
            If ay_First_part = 2017 Then
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_APR")).Visible = False
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAY")).Visible = False
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JUN")).Visible = False

                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "LASTAY_FILE")).Visible = False
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEOLDPYIMPORT")).Visible = False
                frmmain._mnusubfile_11.Visible = False
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEPYIMPORT")).Visible = False


            Else
                ' Both branches hide the same three file items; they differ only in the
                ' FILEPYIMPORT item and the GST months.
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "LASTAY_FILE")).Visible = False
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEOLDPYIMPORT")).Visible = False
                frmmain._mnusubfile_11.Visible = False
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEPYIMPORT")).Visible = True

                ' LstAy1 is a String, so Val("20") - 1 = 19 is stored as "19". Unlike the
                ' income-tax branch, no leading zero is added here.
                LstAy1 = Val(Mid(AssYear, 3, 2)) - 1 'Convert AY to FY
                ' For AssYear "2020-2021" this gives "Import 19-20 fi&les". The & marks the access
                ' key letter in the caption.
                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEPYIMPORT")).Text = "Import " & LstAy1 & "-" & Mid(LTrim(AssYear), 3, 2) & " fi&les"
            End If


            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EPAYMENTS")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "OTHERREG")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "SERVICES")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "SERVICESWITHOUTLOGIN")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "MYPROFILE")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "REG_DSC_WEB")).Visible = True
            MDIItax._mnuOnlineArray_32.Visible = True 'e-Filling
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "SERACHTAXPAY")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GST_LEDGERS")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTPASSWRDMNU")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GST_ERET_FILED_STATUS")).Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GST_E_WAY")).Visible = True

            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "ITC_FILEONLINE")).Visible = False
            ' For AssYear "2019-2020", Val("19") - 1 = 18 and Val("20") - 1 = 19, so the caption
            ' reads "Import 18-19 data".
            If ay_First_part >= 2018 Then
                frmmain.mnusubGSTR9C(menu_index(frmmain.mnusubGSTR9C, "IMPORT_PY_9C_JSON")).Text = "Import " & Val(Mid(AssYear, 3, 2)) - 1 & "-" & Val(Mid(AssYear, 8, 2)) - 1 & " data"
            End If

            ' After the menus are set, permanent information is re-enabled and reloaded for the
            ' new year, then the GSTR menus, the quarter check boxes, the customer goods list item
            ' and the QRMP controls are refreshed.
            Enable_permanentInfo()
            MDIItax.MSFG_Pinfo.Tag = ""  'To save all informattion to the table permanent information-MSFG_Pinfo.tag is a key to save it in MasterDb 
            Call get_Permanent_info(MDIItax.MSFG_Pinfo)
            GSTR_mnuVISIBLITY(True, Nothing)
            frmmain.Quarter_chkboxVsblty()  'show interest calc form only  

            hide_unhide_customer_goods_list() 'To hide mnusubtools(menu_index(MDIItax.mnusubtools, "CUST_GOODS_LIST")) menu
            set_qrmp_controls_visibility()

        Else ''Auto clear these menus when GST_Software=0 because it will not clear itself
            ' ay_First_part is compared with text here, which Option Strict Off converts. The
            ' updated-return item is shown and enabled for 2020 through 2023 inclusive, and hidden
            ' and disabled outside that range.
            If ay_First_part >= "2020" And ay_First_part <= "2023" Then
                frmmain.mnuupdatedReturn.Visible = True
                frmmain.mnuupdatedReturn.Enabled = True
            Else
                frmmain.mnuupdatedReturn.Visible = False
                frmmain.mnuupdatedReturn.Enabled = False
            End If
            ' The sixth online other-forms item is shown only from 2023 on.
            If ay_First_part >= 2023 Then
                frmmain._mnuOtherFormsOnline_6.Visible = True
            Else
                frmmain._mnuOtherFormsOnline_6.Visible = False
            End If

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTTOOL")).Visible = False

            ' The notification button is hidden first as the default, so it stays hidden for years
            ' before 2021; the 2021 block below shows it again with a year tooltip.
            frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "NOTIFICATION")).Visible = False

            Call Show_moremnu(False)
            StateTextboxVisible() 'In country change event for state textbox visible modTB107

            ' Combo box 6 on frmmain is shown only from 2020.
            If ay_First_part >= 2020 Then
                frmmain.cmbArray(6).Visible = True
            Else
                frmmain.cmbArray(6).Visible = False
            End If

            ' From 2021 the AIS-to-PDF item and the 3CD JSON import are shown, and the XML import
            ' caption names ITR JSON.
            If ay_First_part >= 2021 Then
                MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "AISPDF_MAIN")).Visible = True 'AIS main file covert to pdf online
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_3CD_IMPORTFROMJSON")).Visible = True
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_IMPORTFROMXML")).Text = "Import from ITR JSON/XML"
                frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "NOTIFICATION")).Visible = True
                ' For AssYear "2021-2022" the tooltip reads "Changes in AY 21-22".
                frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "NOTIFICATION")).ToolTipText = "Changes in AY " & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2)
            Else
                MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "AISPDF_MAIN")).Visible = False
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_3CD_IMPORTFROMJSON")).Visible = False
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IT_IMPORTFROMXML")).Text = "Import from JSON/XML"
            End If


            ' The Form 10BD item and the AIS Excel and offline items appear only from 2022.
            If ay_First_part >= 2022 Then
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM10BD")).Visible = True
                MDIItax.mnuOnlineArrayAis(menu_index(MDIItax.mnuOnlineArrayAis, "AIS_EXCEL")).Visible = True
                MDIItax.mnuOnlineArrayAis(menu_index(MDIItax.mnuOnlineArrayAis, "AIS_OFFLINE")).Visible = True
            Else
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM10BD")).Visible = False
                MDIItax.mnuOnlineArrayAis(menu_index(MDIItax.mnuOnlineArrayAis, "AIS_EXCEL")).Visible = False
                MDIItax.mnuOnlineArrayAis(menu_index(MDIItax.mnuOnlineArrayAis, "AIS_OFFLINE")).Visible = False
            End If


            ' From 2023 two more AIS items are shown and the parent caption becomes "AIS / TIS";
            ' earlier years keep the longer caption.
            If ay_First_part >= 2023 Then
                MDIItax._mnuOnlineArrayAis_4.Visible = True
                MDIItax._mnuOnlineArrayAis_5.Visible = True
                MDIItax._mnuOnlineArray_1.Text = "AIS / TIS"
            Else
                MDIItax._mnuOnlineArray_1.Text = "Annual Information Statement (AIS)"
                MDIItax._mnuOnlineArrayAis_4.Visible = False
                MDIItax._mnuOnlineArrayAis_5.Visible = False
            End If
            ' With a BigFirmLic value above 0, online item 47 is hidden and the manual
            ' share-folders item replaces the automatic one. Without that licence neither item is
            ' touched here.
            If BigFirmLic > 0 Then
                MDIItax._mnuOnlineArray_47.Visible = False
            End If

            If BigFirmLic > 0 Then
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "SHAREFOLDERS")).Visible = False
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "SHAREFOLDERSMANUALLY")).Visible = True 'done for only bigfirm
            End If

            '************Make menu visible automatically ******************
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEOLDPYIMPORT")).Enabled = True
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "Interhead setoff")).Enabled = True
            ' Interhead setoff is enabled but kept hidden, while ADVNEXT is both enabled and
            ' shown. Both settings undo what GST mode may have left.
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "Interhead setoff")).Visible = False 'repeated menu
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Enabled = True
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Visible = True

            ' Mid("2024-2025", 1, 4) is 2024, so the e-advance-tax challan item is shown for
            ' ay_First_part 2023 and later.
            If ay_First_part >= Val(Mid("2024-2025", 1, 4)) - 1 Then
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-ADVTAX")).Visible = True
            Else
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-ADVTAX")).Visible = False
            End If

            ' Challan correction and status check are shown only from 2020.
            If ay_First_part >= 2020 Then
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-CHALLANCORRECTION")).Visible = True
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-CHECKSTATUS")).Visible = True
            Else
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-CHALLANCORRECTION")).Visible = False
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-CHECKSTATUS")).Visible = False
            End If

            ' chktext is passed in and read afterwards. When it is blank the advance-tax challan
            ' item is hidden. Otherwise its first four characters are taken as a year: if they
            ' read 2024, the item is shown only when ay_First_part is 2024 or 2023.
            Call set_ADvanceTaxAYLst(Nothing, True, chktext)
            If Trim(chktext) <> "" Then
                If ay_First_part = Val(Mid(chktext, 1, 4)) Or ay_First_part = Val(Mid(chktext, 1, 4)) - 1 Then
                    frmmain.mnuadvtaxchallan.Visible = True
                Else
                    frmmain.mnuadvtaxchallan.Visible = False
                End If
            Else
                frmmain.mnuadvtaxchallan.Visible = False
            End If
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "CHROME")).Visible = False
            If ay_First_part >= 2020 Then
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "CHANGE_DATES")).Enabled = False 'not to allow user to change asst year dates after 19-20
            Else
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "CHANGE_DATES")).Enabled = True
            End If


            ' Both 3CD items are shown again here because GST mode hides them.
            frmmain.mnuform3CDshow.Visible = True
            frmmain.mnuform3CDdetails.Visible = True

            ' Wealth-tax items (the view, the misc entry and form BA) are shown only for years
            ' before 2016.
            If ay_First_part >= 2016 Then
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "WEALTH")).Visible = False
                frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "WEALTHTAX")).Visible = False
                frmmain.mnuformBA.Visible = False
            Else
                frmmain.mnuformBA.Visible = True
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "WEALTH")).Visible = True
                frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "WEALTHTAX")).Visible = True
            End If

            ' Form 67 appears from 2017 on.
            If ay_First_part < 2017 Then
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM_67")).Visible = False  'Form 67 
            Else
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM_67")).Visible = True  'Form 67 
            End If

            ' The wealth-tax challan items follow the same 2016 cut-off as the wealth-tax forms
            ' above.
            If ay_First_part >= 2016 Then
                frmmain.mnuWealthtaxchallan.Visible = False
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-WELTAX")).Visible = False
            Else
                frmmain.mnuWealthtaxchallan.Visible = True
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-WELTAX")).Visible = True
            End If

            ' Dividend-tax challans stay through 2020. From 2021 they are replaced by form 10-IE,
            ' which is labelled 10-IEA from 2024.
            If ay_First_part <= 2020 Then
                frmmain.mnudivtaxchallan.Visible = True  'Dividendtax
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-DIVTAX")).Visible = True
                frmmain.mnuform10IE.Visible = False
            Else
                frmmain.mnudivtaxchallan.Visible = False
                frmmain.mnuOnlineChallanArray(menu_index(frmmain.mnuOnlineChallanArray, "E-DIVTAX")).Visible = False
                If ay_First_part < 2024 Then
                    frmmain.mnuform10IE.Text = "           10-IE"
                Else
                    frmmain.mnuform10IE.Text = "           10-IEA"
                End If

                frmmain.mnuform10IE.Visible = True
            End If

            ' Form 30 is dropped from 2021, and form 10B loses its indented caption and takes the
            ' "Form:" prefix.
            If ay_First_part >= 2021 Then
                frmmain.mnuform30.Visible = False
                frmmain.mnuform10b.Text = "Form: 10&B"
            Else
                frmmain.mnuform30.Visible = True    'Form30 trust
                frmmain.mnuform10b.Text = "           10&B"
            End If

            ' The UDIN item, the 3CD report view and EVC without login appear from 2019.
            If ay_First_part >= 2019 Then
                MDIItax.mnuOnlineArray_CA(menu_index(MDIItax.mnuOnlineArray_CA, "CA_UDIN")).Visible = True
            Else
                MDIItax.mnuOnlineArray_CA(menu_index(MDIItax.mnuOnlineArray_CA, "CA_UDIN")).Visible = False
            End If

            If ay_First_part >= 2019 Then
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FORM3CDREPORT")).Visible = True
                MDIItax.Mnu_everifyReturn(menu_index(MDIItax.Mnu_everifyReturn, "EVC_WITHOUT_LOGIN")).Visible = True
            Else
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FORM3CDREPORT")).Visible = False
                MDIItax.Mnu_everifyReturn(menu_index(MDIItax.Mnu_everifyReturn, "EVC_WITHOUT_LOGIN")).Visible = False
            End If
            ' Only when bit 1 of DatabaseType is set, each MIS view is shown if its setting reads
            ' "YES" after trimming and upper-casing. Neither view is hidden here when the setting
            ' differs.
            If (DatabaseType And 1) = 1 Then

                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITR_MIS", 0, False, "", False))) = "YES" Then
                    MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADV_MIS")).Visible = True
                End If
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ADV_MIS_ENABLE", 0, False, "", False))) = "YES" Then
                    MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_EXTRA_DET")).Visible = True
                End If
            End If


            Enable_permanentInfo()
            ' For AssYear "2020-2021", Mid(AssYear, 8, 2) is "21" and Val("21") + 1 = 22, giving
            ' "Mass Adv Tax Planner 21-22".
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_DETAILS")).Text = "Mass Adv Tax Planner " & Mid(AssYear, 8, 2) & "-" & Val(Mid(AssYear, 8, 2)) + 1

            frmmain.mnuItrInstructions.Enabled = True 'menu name changed to Income Tax Instructions
            frmmain.mnuOnlineChallan.Enabled = True

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FBT")).Visible = False
            frmmain.mnuFbtSelf.Visible = False
            ' Challan item 2 is hidden by fixed position rather than by key.
            frmmain.mnuOnlineChallanArray(2).Visible = False
            frmmain.mnuform16aa.Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "IO_CONVERSION")).Visible = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "COMPUTATION OPTIONS")).Visible = False

            ' Opposite of GST mode: the previous-year files import is shown and the older
            ' single-file import is hidden, though that item was enabled above.
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEPYIMPORT")).Visible = True
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEOLDPYIMPORT")).Visible = False

            frmmain.picSplBusinessHelp(0).Visible = True
            frmmain.mnuRectificationReturn.Visible = True
            frmmain.mnurevisedreturn.Visible = True


            frmmain.mnuItrInstructions.Visible = True

            frmmain.lblErrWarningButton(1).Visible = True
            ' From 2021 the processing-status menu merges intimations into one item. Item 3 is
            ' hidden, and the sub-items are relabelled with report item 4 shown; earlier years
            ' keep the separate layout.
            If ay_First_part >= 2021 Then
                MDIItax._mnuOnlineArray_3.Visible = False
                MDIItax._mnuOnlineArray_2.Text = "e-Return &Processing status && Intimations"
                MDIItax._mnuProcessingStatusArray_1.Text = "                   - &Current assessee"
                MDIItax._mnuProcessingStatusArray_2.Text = "View Report"
                MDIItax._mnuProcessingStatusArray_4.Visible = True
            Else
                MDIItax._mnuOnlineArray_3.Visible = True
                MDIItax._mnuOnlineArray_2.Text = "e-Return &Processing status"
                MDIItax._mnuProcessingStatusArray_1.Text = "Download - &Current assessee"
                MDIItax._mnuProcessingStatusArray_2.Text = "&Show all assessees Report"
                MDIItax._mnuProcessingStatusArray_4.Visible = False
            End If

            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "INTIMATION")).Text = "IT Dept. Intimations"

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "FINALISEDFILETRACKCHANGES")).Visible = True

            ' In this mode LOCK reads "Finalise the file" and is not hidden, unlike in GST mode.
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "LOCK")).Text = "Fina&lise the file"
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "EFILING_REPORT")).Visible = True
            ' For AssYear "2020-2021" the caption ends with "20-21".
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "EFILING_REPORT")).Text = "e-Return filed / not filed report " & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2)
            frmmain.mnuform29b.Text = "           29B/29C"
            frmmain.mnuform16.Text = "           16 part-B"

            frmmain.mnuform3CDeR.Visible = True
            frmmain.mnuform3CDshow.Text = "          Paper Retur&n"
            frmmain.mnuform29bcpaper.Visible = True
            frmmain.mnuform29bcereturn.Visible = True
            frmmain.mnuform10beReturn.Visible = True
            MDIItax.mnuOnlineArray26AS(1).Visible = True
            frmmain.mnuformline(0).Visible = True

            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "LASTAY_FILE")).Visible = True
            frmmain.PicSeparateWindow(1).Visible = True

            frmmain.mnuformBA_Wtx(menu_index(frmmain.mnuformBA_Wtx, "ERETURN")).Visible = True
            frmmain.mnuformBA.Text = "           BB (Wealth Tax)"
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "ERI_SUBMIT")).Visible = False
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "234C_INTEREST_CALC")).Visible = False 'disable in 234C interest calc form is done

            ' The two ITR-V download items are hidden only when the global constant ERI_ITRV_Block
            ' reads "YES" after trimming; otherwise they are left unchanged.
            If Trim(GetGlobalConstantValue("ERI_ITRV_Block", "")) = "YES" Then 'To get block of E-ITRV downlod in e-return ITR process year code
                MDIItax.mnuITRArray(menu_index(MDIItax.mnuITRArray, "ERI_ITRV_DOWNLOAD")).Visible = False
                MDIItax.mnuITRArray(menu_index(MDIItax.mnuITRArray, "MASS_ITRV_DOWN")).Visible = False
            End If
            MDIItax.mnuItrXMLimport(menu_index(MDIItax.mnuItrXMLimport, "MASS_XML_DOWNLOAD_IMPORT")).Visible = True

            ' partdbmain2 is reused as a scratch year. For AssYear "2020-2021", Val("20") + 1 = 21
            ' is stored as "21", and the next line makes dbothers "22".
            partdbmain2 = Val(Mid(AssYear, 3, 2)) + 1 'AY 20-21 then partdbmain2 21
            dbothers = partdbmain2 + 1
            ' The stored strings are converted back for subtraction, giving "AY 20-21 - Import"
            ' and then "AY 21-22 - View" for the next year.
            MDIItax.mnutbform26asarray(menu_index(MDIItax.mnutbform26asarray, "FORM26AS")).Text = "AY " & partdbmain2 - 1 & "-" & dbothers - 1 & " - Import" 'For next AY '
            MDIItax.mnutbform26asarray(menu_index(MDIItax.mnutbform26asarray, "VIEW_FORM26AS_NXTAY")).Text = "AY " & partdbmain2 & "-" & dbothers & " - View" 'For next AY '

            MDIItax.mnuItrXMLimport(menu_index(MDIItax.mnuItrXMLimport, "DIFF_SNGLE_XML_DWNLOD_IMPRT")).Visible = True
            MDIItax.mnuItrXMLimport(menu_index(MDIItax.mnuItrXMLimport, "CUR_SNGLE_XML_DWNLOD_IMPRT")).Visible = True

            Select Case AssYear
                Case "2024-2025"
                Case "2023-2024"
                Case "2022-2023"
                Case "2021-2022"
                Case "2020-2021"
                Case "2019-2020"
                Case "2018-2019"
                Case "2017-2018"
                Case "2016-2017"
                Case "2015-2016"

            End Select
            ' Compares the year's first two-digit part with 24, taken from the fixed year text.
            ' For "2021-2022" the gap is 24 - 21 = 3, so Form 10E is enabled; for "2020-2021" the
            ' gap is 4, so it is disabled.
            partdbmain2 = Mid(AssYear, 3, 2)
            dbothers = Mid("2024-2025", 3, 2)
            If Val(dbothers) - Val(partdbmain2) < 4 Then
                frmmain.mnuform10E.Enabled = True
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM10E")).Enabled = True
            Else
                frmmain.mnuform10E.Enabled = False
                frmmain.mnuOtherFormsOnline(menu_index(frmmain.mnuOtherFormsOnline, "FORM10E")).Enabled = False
            End If
            ' Recomputed because the Form 10E check above overwrote both variables with plain
            ' two-digit texts.
            partdbmain2 = Val(Mid(AssYear, 3, 2)) + 1
            dbothers = partdbmain2 + 1
            LstAy1 = Val(Mid(AssYear, 3, 2)) - 1 'Convert AY to FY
            ' Pads single digits so captions keep two-digit years. For AssYear "2008-2009" the
            ' values become "09", "10" and "07".
            If Len(partdbmain2) = 1 Then partdbmain2 = "0" & partdbmain2
            If Len(dbothers) = 1 Then dbothers = "0" & dbothers
            If Len(LstAy1) = 1 Then LstAy1 = "0" & LstAy1
            ' For AssYear "2020-2021" this reads "Adv Tax Calculator 21-22".
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Text = "Adv Tax Calculator " & partdbmain2 & "-" & dbothers

            ' Both previous-year import captions read "Import 19-20" for AssYear "2020-2021",
            ' singular for the old import and plural for the new.
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEOLDPYIMPORT")).Text = "Import " & LstAy1 & "-" & Mid(LTrim(AssYear), 3, 2) & " fi&le"
            frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILEPYIMPORT")).Text = "Import " & LstAy1 & "-" & Mid(LTrim(AssYear), 3, 2) & " fi&les"
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVCURYEAR")).Text = "                        &Advance tax" & Space(1) & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2)


            ' The next 26AS item names the following year, for example "Asst. Year 21-22" when
            ' AssYear is "2020-2021".
            MDIItax.mnuOnlineArray26AS(menu_index(MDIItax.mnuOnlineArray26AS, "NEXT_26AS")).Text = "Asst. Year " & partdbmain2 & "-" & dbothers
            MDIItax.MSFG_Pinfo.Tag = ""  'To save all informattion to the table permanent information-MSFG_Pinfo.tag is a key to save it in MasterDb 
            Call get_Permanent_info(MDIItax.MSFG_Pinfo)
            ' Runs last, after all the year-based settings above, so its settings are the ones
            ' that remain.
            Call Menu_Visiblity_Settings() 'modFunction2  'To set menu property for check for Year hide menu option
        End If
        ' Leaves before the handler so a normal run is not logged as an error.
        Exit Sub

ERR1:
        ' Logs the error description tagged with the routine name. The routine then ends with
        ' whatever connections and menus were set before the failure.
        Call msglog(Err.Description & " asstyeardbchange ", False, True)
    End Sub

End Module
