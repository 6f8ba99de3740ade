Module ModQSConstant
    Public Const GC_Bil_Num_Indx = "5.10.01.01.00.00"
    Public Const GC_bil_ST_Indx = "5.25.00.00.00.00"
    Public Const GC_BalSheetFirstIndex = "2.70.00.00.00.00"
    ''' <summary>
    ''' Evaluates to the balance-sheet index 2.70.00.00.00.00 joined by $|$ to a column number. The
    ''' column is 2 when the year's first four characters exceed 2018 and 3 otherwise, so a year
    ''' value of 2019-2020 gives 2.70.00.00.00.00$|$2. The index matches GC_BalSheetFirstIndex, so
    ''' changing one without the other splits them.
    ''' </summary>
    Public Const GC_indx_BS_RegBooks = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.70.00.00.00.00$|$2:2.70.00.00.00.00$|$3]"
    ''' <summary>
    ''' Same shape as GC_indx_BS_RegBooks but built on row 2.80.00.00.00.00, so a year value of
    ''' 2018-2019, which is not above 2018, gives 2.80.00.00.00.00$|$3.
    ''' </summary>
    Public Const GC_indx_AC_RegBooks = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.80.00.00.00.00$|$2:2.80.00.00.00.00$|$3]"
    Public Const GC_Satax_sw_name = "SACHALLAN"
    Public Const GC_Trust_Aliasname = "Trust (ITR 7)"
    Public Const GC_NewBill_indx = "1.05.00.00.00.00"
    ''' <summary>
    ''' MSGETVALF takes the name of a source as its first argument, here B/Flosses, and reads row
    ''' 2.04.00.00.00.00 column 2 from it. GC_Satax_sw_name and the SAChallan formulas follow the
    ''' same pattern.
    ''' </summary>
    Public Const GC_BFLoss = "[MSGETVALF(B/Flosses,@2.04.00.00.00.00IN2)]"
    ''' <summary>
    ''' Builds a list of the codes 2, 5, 3 and 4, in that order, keeping each code whose GETSLT
    ''' lookup on the gratuityrelief source is above zero. REPLACE then turns each ",," into ",",
    ''' and $Y drops a leading comma. For year values above 2020 a trailing comma is also cut off.
    ''' For example, joined text of 2,,3, becomes 2,3, and then 2,3. Years up to 2020 skip the list
    ''' entirely and read row 1.01.05.00.00.00 column 7 of gratuityrelief.
    ''' </summary>
    Public Const GC_GratuityRelief = "S#$X={[REPLACE([CONCATSTR(««[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,2,@1.01.05.00.00.00IN7)]>0)?2:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,5,@1.01.05.00.00.00IN7)]>0)?5:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,3,@1.01.05.00.00.00IN7)]>0)?3:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,4,@1.01.05.00.00.00IN7)]>0)?4:]»»)]|&|,,|&|,)]},$Y={[IF([MID($X,1,1)]=,)?[MID($X,2,F)]:[MID($X,1,F)]]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2020)?[IF([MID($Y,[GETSTR(LEN,$Y)],[GETSTR(LEN,$Y)])]=,)?[MID($Y,1,[ADD([GETSTR(LEN,$Y)],-1)])]:$Y]:[MSGETVALF(gratuityrelief,@1.01.05.00.00.00IN7)]]"
    ''' <summary>
    ''' ADD takes any number of arguments (GC_LotteryWin passes three). Here it sums column 2 of
    ''' relief89 at rows 1.01.05.00.00.00 and 1.02.00.00.00.00.
    ''' </summary>
    Public Const GC_Relief89 = "[ADD([MSGETVALF(relief89,@1.01.05.00.00.00IN2)],[MSGETVALF(relief89,@1.02.00.00.00.00IN2)])]"
    Public Const GC_SAtax_pending = "[GETVALF(@9.05.00.00.00.00IN5)]"
    Public Const GC_Bill_ST_Applicable = "[PINFOVAL(@5.25.00.00.00.00IN4)]"
    ''' <summary>
    ''' The four fixed lookups that follow read FORM1 values without any year test. The 1213B pair
    ''' uses column 2 of rows 1.00.01 and 1.00.02, and the 1516B pair uses column 4 of rows 1.00.06
    ''' and 1.00.07.
    ''' </summary>
    Public Const GC_ITR7_returnType_1213B = "[FORM1GETVALF(@1.00.01.00.00.00IN2)]"
    Public Const GC_ITR7_DOF_orgReturn_1213B = "[FORM1GETVALF(@1.00.02.00.00.00IN2)]"
    Public Const GC_ITR_returnType_1516B = "[FORM1GETVALF(@1.00.06.00.00.00IN4)]"
    Public Const GC_ITR_DOF_orgReturn_1516B = "[FORM1GETVALF(@1.00.07.00.00.00IN4)]"
    ''' <summary>
    ''' Returns an address triple "row,column,part" rather than a value, in the same form as
    ''' GC_ITR_UpdatedreturnType. A 139(8A) updated return picks 1.04.01. Otherwise, years above
    ''' 2018 pick 1.04.04. Years 2017 and 2018 pick 1.05.01 with a third part of 2 when
    ''' GETSTR(ITRDET,CURITR) is 5 or 7. Earlier years give 2 only for 5. For example, year 2017
    ''' with 7 gives 1.05.01.00.00.00,2,2, but year 2016 with 7 gives 1.05.01.00.00.00,2,1.
    ''' </summary>
    Public Const GC_ITR_returnType = "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[CONCATSTR(««1.04.01.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.04.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]]]]"
    ''' <summary>
    ''' Follows GC_ITR_returnType's year and ITR branching without the updated-return test. It gives
    ''' 1.04.08 after 2018 and 1.05.03 before that, so year 2017 with ITRDET 5 yields
    ''' 1.05.03.00.00.00,2,2.
    ''' </summary>
    Public Const GC_ITR_DOF_orgReturn = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]"
    ''' <summary>
    ''' Three year bands pick three different FORM1 rows, all column 2. Before 2013 it reads
    ''' 1.00.04. From 2016 on it reads 6.25.05. From 2013 to 2015 it reads 1.00.03.05.
    ''' </summary>
    Public Const GC_EmailId = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.05.00.00.00IN2)]:[FORM1GETVALF(@1.00.03.05.00.00IN2)]]]"

    ''' <summary>
    ''' GC_PYImport_Loss_Msg1415A compares column 16 of this row, read through GETVALFYRCH, against
    ''' fixed date values.
    ''' </summary>
    Public Const GC_DuedateRowIndx = "0.18.00.00.00.00"

    Public Const GC_SplBus_partnershipfirm = "PARTNERSHIP FIRM"
    Public Const GC_SplBus_44AD = "Presumptive profits u/s 44AD:"
    Public Const GC_SplBus_44AE = "Transport business - U/s 44AE"

    Public Const GC_LotteryWin = "[ADD([GETVALF(@8.03.01.03.00.00IN3)],[GETVALF(@8.03.01.07.00.00IN3)],[GETVALF(@8.03.01.08.00.00IN3)])]"
    Public Const GC_HP_CF_loss = "[GETVALF(@7.01.05.00.00.00IN4)]"
    Public Const GC_DefaultBankName = "Bank"
    Public Const GC_STUploadPage_chk_text = "Attach Returns File"
    Public Const GC_STpwdChangepage_Chk_text = "Confirm New Password"
    Public Const GC_STWrongLogin_chk_text = "The login Information is wrong.Please try again"

    Public Const GC_Wealthtax_indx = "9.14.00.00.00.00"

    Public Const GC_FBT_indx = "9.12.00.00.00.00"
    Public Const GC_3CEB_indx = "9.15.00.00.00.00"
    Public Const GC_MATCREDIT_Swname = "MATCREDIT"

    ''' <summary>
    ''' Address part lengths are typed Short and apply to the main address window. The
    ''' separate-window set defined from GC_SepWndDoorLen onward uses 50 for all four parts, where
    ''' this set uses 15 for the flat part and 60 for the building part.
    ''' </summary>
    Public Const GC_FlatDoorLen As Short = 15
    Public Const GC_BulidingLen As Short = 60
    Public Const GC_RoadStreetLen As Short = 50
    Public Const GC_AreaLocalityLen As Short = 50

    Public Const GC_City_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?[IF([FORM1GETVALF(@6.25.07.09.00.00IN2)]=)?[GETVALF(!@0.01.00.00.00.00IN7)]:[FORM1GETVALF(!@6.25.07.09.00.00IN2)]]:[GETVALF(!@0.01.00.00.00.00IN7)]]"
    ''' <summary>
    ''' $X takes the state from column 10 of 0.01 after 2018 and from FORM1 6.25.07 before. From
    ''' 2016 on, $X is returned, except that Chhattisgarh is rewritten to the spelling Chhatisgarh.
    ''' Years up to 2015 ignore $X and apply the same rewrite to FORM1 1.00.04 column 4.
    ''' </summary>
    Public Const GC_State_Formula = "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[GETVALF(@0.01.00.00.00.00IN10)]:[FORM1GETVALF(@6.25.07.00.00.00IN2)]]}E#" &
                                "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF($X=Chhattisgarh)?Chhatisgarh:$X]:" &
                                "[IF([FORM1GETVALF(@1.00.04.00.00.00IN4)]=Chhattisgarh)?Chhatisgarh:[FORM1GETVALF(@1.00.04.00.00.00IN4)]]]"
    Public Const GC_PinCode_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2021)?[IF([GETVALF(@0.01.00.00.00.00IN10)]=State outside India)?[IF([FORM1GETVALF(@6.25.10.00.00.00IN2)]=Yes)?[FORM1GETVALF(@6.25.10.05.00.00IN2)]:XXXXXX]:[REPLACE([GETVALF(!@0.01.00.00.00.00IN21)]|&| |&|)]]:[REPLACE([GETVALF(!@0.01.00.00.00.00IN21)]|&| |&|)]]"
    Public Const GC_FullAddress_Formula = "[GETVALF(!@0.01.00.00.00.00IN5)]"
    ''' <summary>
    ''' Years from 2016 on read FORM1 6.25.03 column 2, and earlier years read FORM1 1.00.01 column
    ''' 4.
    ''' </summary>
    Public Const GC_LandLine_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.03.00.00.00IN2)]:[FORM1GETVALF(@1.00.01.00.00.00IN4)]]"
    ''' <summary>
    ''' The selected FORM1 value, 6.25.01 column 2 from 2016 on and 1.00.02 column 4 before that, is
    ''' passed through MULT by 1. A product of 0 yields an empty result instead of 0. Otherwise the
    ''' product is returned, so leading zeros in the entered text do not survive.
    ''' </summary>
    Public Const GC_STDCode_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]=0)?:[MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]]:[IF([MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]=0)?:[MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]]]"

    Public Const GC_NewUsrReg_SuccessStr = "Thank you for registering with e-Filing. Your Transaction ID is"
    Public Const Gc_RectificationRtrnUpldStr = "Your rectification request has been successfully submitted and the Transaction ID is :"
    Public Const GC_JavaInstallWindowCaption = "Application for Income Tax Computation - Security Warning"
    Public Const GC_JavaInstallCmdLnStr = "ftp://www.winmansoftware.com/files/jre-7u79-windows-i586.exe"

    Public Const GC_RegDigiSignURLStr = "http://portal.incometaxindiaefiling.gov.in/e-Filing/MyAccount/UpdateDscDetailsLink.html"
    Public Const GC_ForgotPwURlStr = "http://www1.incometaxindiaefiling.gov.in/e-FilingGS/ResetPassword/ResetPasswdHomeAction.html"
    Public Const GC_ForgotPwURlStr2 = "http://www1.incometaxindiaefiling.gov.in/e-FilingGS/ResetPassword/UserIDCapturePage.html"
    Public Const GC_ChangeITPasswordURL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/MyAccount/ChangePasswordLink.html"
    Public Const GC_ST_LoginURL = "http://www.aces.gov.in/STASE/switch.do?prefix=/ui/jsp/common&page=/loginpage.do"

    Public Const GC_WinTDS_XML_ChkStr = "<ExportDataToXML><xmlinfo><CreatedBy>Welrezo-TDS"
    Public Const GC_From26ASPartA1Str = "PART A1 - DETAILS OF TAX DEDUCTED AT SOURCE for 15G / 15H"
    Public Const GC_From26ASPartBStr = "PART B - DETAILS OF TAX COLLECTED AT SOURCE"
    Public Const GC_Form26ASBookingColNm = "Date of Booking"

    Public Const GC_ADDCA_SuccessURL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/MyAccount/addFormLinkCA.html"
    Public Const GC_eReturnUpload_URL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/OnlineForms/CommonFormsHomeLinkCA.html"

    Public Const GC_CAREG_SuccessStr = "Thank you for registering with e-Filing."
    Public Const GC_ADDCA_Memno_valStr = "The membership number is not registered with eFiling application"
    Public Const GC_AddCAURL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/MyAccount/addCALink.html"
    ''' <summary>
    ''' Pads a five-character membership number from the 3CD source with one leading 0, so 12345
    ''' becomes 012345. Values of any other length pass through unchanged.
    ''' </summary>
    Public Const GC_3CD_CA_MemNo = "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?" &
                                "[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]" &
                                ":[3CDVAL(@4.01.05.25.00.00IN2)]]"
    Public Const GC_ADDCA_YESNOSuccessURL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/MyAccount/addCAAction.html"
    Public Const GC_ADDCA_SuccessURL_str = "CA has been added successfully to your profile"

    Public Const GC_3CD_ERETURN_UP_SUCCSSSTRING1 = "has been uploaded and the Transaction ID is:"
    Public Const GC_3CD_ERETURN_UP_SUCCSSSTRING2 = "mail has been sent to"

    ''' <summary>
    ''' REPLACE takes value|&amp;|search|&amp;|replacement. Here the search text is one space and
    ''' the replacement is empty, so A B C becomes ABC.
    ''' </summary>
    Public Const GC_PAN_OF_Assesse = "[REPLACE([GETVALF(@0.01.00.00.00.00IN9)]|&| |&|)]" 'To replace the blank spaces if exists.

    ''' <summary>
    ''' The separator in this text is an en dash, not a hyphen, so any text compared against it must
    ''' use the same character.
    ''' </summary>
    Public Const GC_WorkList_Staus = "Uploaded – Pending Approval"
    Public Const GC_rect_comm_ref_no = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[FORM1GETVALF(@1.05.05.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@1.05.09.00.00.00IN2)]:[FORM1GETVALF(@1.00.91.01.00.00IN2)]]]"
    Public Const GC_rect_CPC_Date = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[FORMAT([FORM1GETVALF(@1.05.07.00.00.00IN2)],DD\/MM\/YYYY)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORMAT([FORM1GETVALF(@1.05.11.00.00.00IN2)],DD\/MM\/YYYY)]:[FORMAT([FORM1GETVALF(@1.00.91.01.00.00IN4)],DD\/MM\/YYYY)]]]"
    Public Const GC_defect_eRet_buttonId = "Response to Notice u/s 139(9)"
    Public Const Gc_DefectiveRtrnUpldStr1 = "Your Return in response to Defective Notice has been successfully uploaded and the Acknowledgment Number is"

    ''' <summary>
    ''' Joins characters 1 to 5 of the year value with everything from character 8 on. For 2019-2020
    ''' that is 2019- plus 20, giving 2019-20.
    ''' </summary>
    Public Const GC_AY_FROM_FILE = "[CONCATSTR([MID([GETVALF(@0.01.00.00.00.00IN3)],1,5)],[MID([GETVALF(@0.01.00.00.00.00IN3)],8)])]"

''' <summary>
''' Before 2014 the key columns are AssesseePAN and FormName. Later years add File_type, which
''' matches the text labels that Gc_File_Type produces for those years.
''' </summary>
Public Const GC_OthersEfilingTblPrimary_Key = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2014)?AssesseePAN|FormName:AssesseePAN|FormName|File_type]"

    Public Const GC_ApproveWorklist_SuccessURL1 = "has been uploaded and the Transaction ID is :"
    Public Const GC_ApproveWorklist_SuccessURL2 = "An e-mail confirming the successful submission of the Form"

    ''' <summary>
    ''' $X, $Y and $Z read the return-kind cells 0.03 column 3, 0.03 column 4 and 0.07 column 9.
    ''' Before 2013 the result is a number: Revised with Rectified gives 3, Revised gives 2,
    ''' Rectified gives 1, and anything else gives 0. Later years return text in priority order:
    ''' Updated Return, then Revised_Defective, Revised_Rectified, Revised, then Defective,
    ''' Rectified, and finally Original. Defective is tested before Rectified, so a return that is
    ''' both is labelled Defective.
    ''' </summary>
    Public Const Gc_File_Type = "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]}," &
                                "$Y={[GETVALF(@0.03.00.00.00.00IN4)]}," &
                                "$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" &
                                     "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" &
                                          "[IF($X=Revised)?" &
                                              "[IF($Y=Rectified)?3:2]" &
                                          ":[IF($Y=Rectified)?1:0]]" &
                                   ":[IF($X=Updated Return)?Updated Return:" &
                                       "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:" &
                                           "[IF($X=Revised)?" &
                                               "[IF($Z=Defective)?" &
                                                   "Revised_Defective:" &
                                                   "[IF($Y=Rectified)?" &
                                                        "Revised_Rectified:" &
                                                     "Revised]" &
                                                "]:" &
                                               "[IF($Z=Defective)?" &
                                                    "Defective:" &
                                                    "[IF($Y=Rectified)?" &
                                                        "Rectified:" &
                                                    "Original]" &
                                                "]" &
                                           "]" &
                                       "]" &
                                   "]" &
                               "]"
    Public Const Gc_AYColNameinWEb = "A.Y."
    Public Const Gc_ITRrowIdentityinWEb = "ITR-"
    ''' <summary>
    ''' The angle brackets are part of the text, so a search of page markup matches only where the
    ''' words sit directly between two tags.
    ''' </summary>
    Public Const Gc_FiledByIdentityinWEb = ">Filed By<"
    Public Const Gc_MyReturnsForm_ButtonCaptionInWeb = "e-Filed Returns/Forms"
    ''' <summary>
    ''' Every entry is enclosed by pipes, so a search for |FORM10B| cannot match inside |FORM10BB|.
    ''' A new entry must keep a pipe on both sides.
    ''' </summary>
    Public Const GC_eReturnUpload_FormNamesInWeb = "|FORM3CA|FORM3CB|FORM29B|FORM10B|FORM3CEB|FORM10BB|FORM29C|"
    Public Const Gc_29BMembershipNum = "[IF([GETSTR(LEN,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]=5)?" &
                         "[CONCATSTR(0,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]" &
                         ":[MSGETVALF(mat,@6.01.05.25.00.00IN3)]]"
    Public Const GC_From26ASPartA2Str = "PART A2 - DETAILS OF TAX DEDUCTED AT SOURCE ON SALE OF IMMOVABLE PROPERTY U/S 194IA(FOR SELLER OF PROPERTY)"
    ''' <summary>
    ''' Twelve comma-separated column names with no spaces around the commas, so a plain split on
    ''' the comma yields exact names.
    ''' </summary>
    Public Const GC_BillTblColNms = "SignatoryName,SignatoryDesignation,Remarks,ReceiptAmount,ReceiptNo,ReceiptDate,ReceiptRelatedBillNo,BalanceDue,CashDiscount,TDS,MISrecordNo,MergedValues"

    Public Const Gc_10BMembershipNum = "S#$X={[FORM1GETVALF(@4.97.09.05.00.00IN2)]}" &
                                            "E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"
    Public Const Gc_ListOfCA_ActveStaus_str = "Active"

    Public Const GC_Search_str_in_WebPage1 = "Income tax"
    Public Const GC_Search_str_in_WebPage2 = "ACES"
    Public Const GC_Search_str_in_WebPage3 = "e-Tax Payment"

    Public Const strID_ITRExport = "BalanceSheet,ProfitAndLossAccount"
    ''' <summary>
    ''' Despite the name, the result is the label Original or Revised. It is Original when
    ''' GETSTR(ARGVAL,FORM29B,...) on column 13 of 0.06 returns empty, and Revised otherwise.
    ''' </summary>
    Public Const GC_29B_uploadedDate = "[IF([GETSTR(ARGVAL,FORM29B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"
    ''' <summary>
    ''' Applies the same Original or Revised test with the FORM29C key, but only for years above
    ''' 2016. Earlier years return empty.
    ''' </summary>
    Public Const GC_29C_uploadedDate = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" &
                                            "[IF([GETSTR(ARGVAL,FORM29C,[GETVALF(@0.06.00.00.00.00IN13)])]=)?" &
                                            "Original:Revised]:]"
    ''' <summary>
    ''' After 2022 it passes through FORM1 4.95.08 column 2 only when that value is exactly Original
    ''' or Revised, and returns empty for any other value. Earlier years use the ARGVAL test on
    ''' FORM10B.
    ''' </summary>
    Public Const GC_10B_uploadedDate = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?" &
                                            "[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Original)?" &
                                            "Original:[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Revised)?" &
                                            "Revised:]]:[IF([GETSTR(ARGVAL,FORM10B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?" &
                                            "Original:Revised]]"

    Public Const ServiceTaxGRdFormula = "[CURSHTGRD()]"
    Public Const ServiceTaxGridName = "shdataEntry"

    Public Const GC_Form26asFirstRowstr = "FORM 26AS"
    Public Const GC_Form26asFirstRowstr2 = "ANNUAL TAX STATEMENT"

    Public Const GC_XML_PDF_Down_3CA_FormName = "Form 3CA"
    Public Const GC_XML_PDF_Down_3CB_FormName = "Form 3CB"

    Public Const GC_DecesasedAssesse = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                            "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?" &
                                            "Y:N]:[GETSTR(CHECKBOX,4,[FORM1GETVALF(@1.00.17.12.00.00IN20)])]]"

    Public Const GC_RepresentativeAsseseName = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                            "[FORM1GETVALF(@6.55.01.00.00.00IN2)]" &
                                            ":[FORM1GETVALF(@1.00.17.03.00.00IN4)]]"
    Public Const GC_RepresentativeAssesePAN = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                            "[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]" &
                                            ":[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]"

    Public Const Gc_DefaultFormulaProcess_index = "7.00.00.00.00.00"

    Public Const GC_MISExtraTables = "MISAddlData"


    Public Const Gc_3CEBMembershipNum = "[IF([GETSTR(LEN,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]=5)?" &
                                         "[CONCATSTR(0,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]" &
                                         ":[MSGETVALF(92E,@4.01.05.25.00.00IN2)]]"
    ''' <summary>
    ''' Uses the same Original or Revised test as GC_29B_uploadedDate, with FORM3CEB as the ARGVAL
    ''' key.
    ''' </summary>
    Public Const GC_3CEB_uploadedDate = "[IF([GETSTR(ARGVAL,FORM3CEB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"


    ''' <summary>
    ''' Pipe-enclosed file names. Entries mix .KTS and .kts, so a case-sensitive search has to use
    ''' the casing written here, and each new name needs pipes on both sides.
    ''' </summary>
    Public Const GC_RTF_FileNameForTblDelTrue = "|FORM_3CEB_1516.KTS|FORM_3CEB_1617.KTS|FORM_3CEB_1718.KTS|FORM_3CEB_1819.KTS|FORM_10BB_1516.KTS|FORM_10BB_1617.KTS|FORM_10BB_1718.KTS|FORM_10BB_1819.KTS|FORM_29C_1415.KTS|FORM_29C_1516.KTS|FORM_29C_1617.KTS|FORM_29C_1718.KTS|FORM_29C_1819.KTS|FORM_29B_1415.KTS|FORM_29B_1516.KTS|FORM_29B_1617.KTS|FORM_29B_1718.KTS|FORM_29B_1819.KTS|PRINTORDER.KTS|PROINV.KTS|PAYAMOUNT.KTS|FORM_BILL.KTS|FORM_10B_1516.KTS|FORM_10B_1617.KTS|FORM_10B_1718.KTS|FORM_10B_1819.KTS|Form_GSTRReturnStatus_1718.kts|Form_GSTR2ReturnStatus_1718.kts|Form_GSTR4ReturnStatus_1718.kts|Form_GSTRReturnStatus_1819.kts|Form_GSTR2ReturnStatus_1819.kts|Form_GSTR4ReturnStatus_1819.kts|FORM_3CEB_1920.KTS|FORM_10BB_1920.KTS|FORM_29C_1920.KTS|FORM_29B_1920.KTS|FORM_10B_1920.KTS|Form_GSTRReturnStatus_1920.kts|Form_GSTR2ReturnStatus_1920.kts|Form_GSTR4ReturnStatus_1920.kts|Form_GSTR9AReturnStatus_1718.kts|Form_GSTR9ReturnStatus_1718.kts|Form_GSTR9C_1718.kts|Form_GSTRCMPReturnStatus_1920.kts|FORM_3CEB_2021.KTS|FORM_10BB_2021.KTS|FORM_29C_2021.KTS|FORM_29B_2021.KTS|FORM_10B_2021.KTS|Form_GSTR9AReturnStatus_1819.kts|Form_GSTR9ReturnStatus_1819.kts|Form_GSTR9C_1819.kts|Form_GSTRReturnStatus_2021.kts|Form_GSTR2ReturnStatus_2021.kts|Form_GSTR4ReturnStatus_2021.kts|Form_GSTRCMPReturnStatus_2021.kts|FORM_3CEB_2122.KTS|FORM_10BB_2122.KTS|FORM_29C_2122.KTS|FORM_29B_2122.KTS|FORM_10B_2122.KTS|Form_GSTR9AReturnStatus_1920.kts|Form_GSTR9ReturnStatus_1920.kts|Form_GSTR9C_1920.kts|Form_GSTRReturnStatus_2122.kts|Form_GSTR2ReturnStatus_2122.kts|Form_GSTR4ReturnStatus_2122.kts|Form_GSTRCMPReturnStatus_2122.kts|Form_GSTR9ReturnStatus_2021.kts|Form_GSTR9C_2021.kts|FORM_3CEB_2223.KTS|FORM_10BB_2223.KTS|FORM_29C_2223.KTS|FORM_29B_2223.KTS|FORM_10B_2223.KTS|Form_GSTRReturnStatus_2223.kts|Form_GSTR2ReturnStatus_2223.kts|Form_GSTR4ReturnStatus_2223.kts|Form_GSTRCMPReturnStatus_2223.kts|Form_GSTR9ReturnStatus_2122.kts|FORM_3CEB_2324.KTS|FORM_10BB_2324.KTS|FORM_29C_2324.KTS|FORM_29B_2324.KTS|FORM_10B_2324.KTS|Form_GSTRReturnStatus_2324.kts|Form_GSTR4ReturnStatus_2324.kts|Form_GSTRCMPReturnStatus_2324.kts|Form_GSTR9ReturnStatus_2223.kts|FORM_3CEB_2425.KTS|FORM_10BB_2425.KTS|FORM_29C_2425.KTS|FORM_29B_2425.KTS|FORM_10B_2425.KTS|Form_GSTRReturnStatus_2425.kts|Form_GSTR4ReturnStatus_2425.kts|Form_GSTRCMPReturnStatus_2425.kts|Form_GSTR9ReturnStatus_2324.kts|Form_GSTR9ReturnStatus_2425.kts|"
    Public Const GC_RELIEF90ATO91_Swname = "RELIEF90ATO91"
    Public Const GC_HUF_DOB_index1314 = "1.00.03.00.00.00"
    Public Const GC_PYImport_Loss_Msg1415A = "S#$X={[FORM1GETVALFYRCH(@1.05.03.00.00.00IN6)]}," &
                                            "$Y={[IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=31-Oct-2018)?" &
                                                       "[IF([FORM1GETVALFYRCH(@6.25.07.00.00.00IN2)]=Kerala)?" &
                                                       "[IF([DTDIF(01-Mar-2019,[IF($X=)?" &
                                                       "[GETVALFYRCH(@0.01.00.00.00.00IN13)]:$X])]>0)?HIDE:]:]:]" &
                                               "}," &
                                            "$Z={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]=2019)?" &
                                                "[IF([FORM1GETVALFYRCH(@4.81.03.00.00.00IN2)]=Yes)?:" &
                                                                "[IF($Y=HIDE)?:" &
                                                                    "[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]" &
                                           ":[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?" &
                                                    "[IF([IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?" &
                                                    "[IF([FORM1GETVALFYRCH(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?1:]:" &
                                                    "[IF([FORM1GETVALFYRCH(@4.81.03.00.00.00IN2)]=Yes)?1:]]" &
                                                "=1)?:[IF([IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=10-Jan-2021)?" &
                                                        "[IF([GETVALFYRCH(@0.01.00.00.00.00IN13)]=11-Jan-2021)?" &
                                                            "[IF([SUMMSYRCH(234F_Fee,@1.10.32.00.00.00IN4)]>0)?" &
                                                                "[IF([GETVALFYRCH(@9.01.05.00.00.00IN4)]>0)?:1]:]:]" &
                                                    ":[IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=31-Jul-2022)?" &
                                                        "[IF([IF([FORM1GETVALFYRCH(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?" &
                                                            "[IF([FORM1GETVALFYRCH(@7.34.02.00.00.00IN2)]=Yes)?" &
                                                                "[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]" &
                                                                ":[GETVALFYRCH(@0.01.00.00.00.00IN13)]]" &
                                                        ":[IF([FORM1GETVALFYRCH(@1.04.04.00.00.00IN2)]=Revised)?" &
                                                            "[FORM1GETVALFYRCH(@1.04.08.00.00.00IN2)]" &
                                                            ":[IF([GETVALFYRCH(@0.03.00.00.00.00IN4)]=Rectified)?" &
                                                                "[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]" &
                                                                ":[IF([FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]=)?" &
                                                                "[GETVALFYRCH(@0.01.00.00.00.00IN13)]" &
                                                                ":[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]]]]]=01-Aug-2022)?" &
                                                            "[IF([SUMMSYRCH(234F_Fee,@1.10.32.00.00.00IN4)]>0)?" &
                                                                "[IF([GETVALFYRCH(@9.01.05.00.00.00IN4)]>0)?:1]:]:]:]]>0)?:" &
                                                            "[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]" &
                                                   ":[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]}" &
                                    "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" &
                                       "$Z:" &
                                       "[IF([GETVALFYRCH(@9.17.10.02.00.00IN4)]=Yes)?" &
                                            "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2016)?" &
                                                "[IF([DTDIF([IF([GETSTR(ARGVAL,Original,[GETVALFYRCH(@0.06.00.00.00.00IN25)])]=)?" &
                                                            "[IF([GETVALFYRCH(@0.03.00.00.00.00IN3)]=Revised)?" &
                                                                "[GETVALFYRCH(@0.03.00.00.00.00IN11)]" &
                                                                ":[GETVALFYRCH(@0.01.00.00.00.00IN13)]]" &
                                                        ":[GETSTR(ARGVAL,Original,[GETVALFYRCH(@0.06.00.00.00.00IN25)])]]," &
                                                        "[GETVALFYRCH(@0.18.00.00.00.00IN16)])]<>0)?YES:]:$Z]:]]"

    ''' <summary>
    ''' Lists three source names. GC_PYImportYRCH_Windows below lists the same names in the same
    ''' order with _YRCH appended, so the two lists pair by position.
    ''' </summary>
    Public Const GC_PYImport_Windows = "WTX,92E,GST"
    Public Const GC_PYImportYRCH_Windows = "WTX_YRCH,92E_YRCH,GST_YRCH"
    ''' <summary>
    ''' These are the characters that the formula strings in this module use as IF branch separators
    ''' (? and :), variable markers ($) and join separators (^).
    ''' </summary>
    Public Const ProhibitedInputChars As String = ":^$?"


    Public Const GC_NewUserRegAddresFillPageStr_1 = "Password Details"
    Public Const GC_NewUserRegAddresFillPageStr_2 = "Contact Details"

    Public Const GC_LowerApplicableBatch = "1361"



    Public Const XL_ITRBSPL_MaxAmtCols As Short = 10

    Public Const GC_ST_LogoutURL = "http://www.aces.gov.in/STASE/ui/jsp/ret/switch.do?prefix=/ui/jsp/common&page=/logOut.do"
    Public Const GC_WealThTax_Date = "01-Jan-2015"

    Public Const GC_SepWndDoorLen As Short = 50
    Public Const GC_SepWndBldgLen As Short = 50
    Public Const GC_SepWndRoadLen As Short = 50
    Public Const GC_SepWndAreaLen As Short = 50
    Public Const GC_IT_Act_URL = "www.incometaxindia.gov.in/pages/acts/income-tax-act.aspx"
    Public Const GC_IT_Rules_URL = "www.incometaxindia.gov.in/pages/rules/income-tax-rules-1962.aspx"

    ''' <summary>
    ''' Same pipe-enclosed, mixed-case file-name layout as GC_RTF_FileNameForTblDelTrue, but a
    ''' separate list, so a name is listed in one or the other by its own entry.
    ''' </summary>
    Public Const GC_RTF_FileNameForOnlyRwDelTrue = "|FORM_BB_1415.KTS|FORM_BB_1516.KTS|Form_GSTR1_1718.kts|Form_GSTR2_1718.kts|Form_GSTR3_1718.kts|Form_GSTR4_1718.kts|Form_GSTR5_1718.kts|Form_GSTR6_1718.kts|Form_GSTR7_1718.kts|Form_GSTR8_1718.kts|Form_GSTR3B_1718.kts|Form_GSTR1Summary_1718.kts|Form_GSTR2Summary_1718.kts|Form_GSTR1_1819.kts|Form_GSTR4_1819.kts|Form_GSTR1Summary_1819.kts|Form_GSTR3B_1819.kts|Form_GSTR2_1819.kts|Form_GSTR4A_1718.kts|Form_GSTR4A_1819.kts|Form_GSTR9_1718.kts|Form_GSTR1_1920.kts|Form_GSTR4_1920.kts|Form_GSTR1Summary_1920.kts|Form_GSTR3B_1920.kts|Form_GSTR2_1920.kts|Form_GSTR4A_1920.kts|Form_GSTR9AReturnStatus_1718.kts|Form_GSTR9A_1718.kts|Form_GSTR9C_1718.kts|Form_GSTR7_1920.kts|Form_GSTR9CReturnStatus_1718.kts|Form_GSTR9_1819.kts|Form_GSTR9A_1819.kts|Form_GSTR9C_1819.kts|Form_GSTR9AReturnStatus_1819.kts|Form_GSTR9CReturnStatus_1819.kts|Form_GSTR1_2021.kts|Form_GSTR4_2021.kts|Form_GSTR1Summary_2021.kts|Form_GSTR3B_2021.kts|Form_GSTR2_2021.kts|Form_GSTR4A_2021.kts|Form_GSTR7_2021.kts|Form_GSTR9_1920.kts|Form_GSTR9A_1920.kts|Form_GSTR9C_1920.kts|Form_GSTR9AReturnStatus_1920.kts|Form_GSTR9CReturnStatus_1920.kts|Form_GSTR1IFF_2021.kts|Form_GSTR1IFFSummary_2021.kts|Form_GSTR3BSUMMARY_2021.kts|Form_GSTR1_2122.kts|Form_GSTR4_2122.kts|Form_GSTR1Summary_2122.kts|Form_GSTR3B_2122.kts|Form_GSTR2_2122.kts|Form_GSTR4A_2122.kts|Form_GSTR7_2122.kts|Form_GSTR1IFF_2122.kts|Form_GSTR1IFFSummary_2122.kts|Form_GSTR3BSUMMARY_2122.kts|Form_GSTRReturnStatus_2122.kts|Form_GSTR9_2021.kts|Form_GSTR9C_2021.kts|Form_GSTR9CReturnStatus_2021.kts|Form_GSTR1_2223.kts|Form_GSTR4_2223.kts|Form_GSTR1Summary_2223.kts|Form_GSTR3B_2223.kts|Form_GSTR2_2223.kts|Form_GSTR4A_2223.kts|Form_GSTR7_2223.kts|Form_GSTR1IFF_2223.kts|Form_GSTR1IFFSummary_2223.kts|Form_GSTR3BSUMMARY_2223.kts|Form_GSTRReturnStatus_2223.kts|Form_GSTR9_2122.kts|Form_GSTR9C_2122.kts|Form_GSTR9CReturnStatus_2122.kts|Form_GSTR1_2324.kts|Form_GSTR4_2324.kts|Form_GSTR1Summary_2324.kts|Form_GSTR3B_2324.kts|Form_GSTR4A_2324.kts|Form_GSTR7_2324.kts|Form_GSTR1IFF_2324.kts|Form_GSTR1IFFSummary_2324.kts|Form_GSTR3BSUMMARY_2324.kts|Form_GSTRReturnStatus_2324.kts|Form_GSTR9_2223.kts|Form_GSTR9C_2223.kts|Form_GSTR9CReturnStatus_2223.kts|Form_GSTR1_2425.kts|Form_GSTR4_2425.kts|Form_GSTR1Summary_2425.kts|Form_GSTR3B_2425.kts|Form_GSTR4A_2425.kts|Form_GSTR7_2425.kts|Form_GSTR1IFF_2425.kts|Form_GSTR1IFFSummary_2425.kts|Form_GSTR3BSUMMARY_2425.kts|Form_GSTRReturnStatus_2425.kts|Form_GSTR9_2324.kts|Form_GSTR9C_2324.kts|Form_GSTR9CReturnStatus_2324.kts|Form_GSTR9_2425.kts|Form_GSTR9C_2425.kts|Form_GSTR9CReturnStatus_2425.kts|"

    Public Const GC_FORMBB_ERETURN_UP_SUCCSSSTRING1 = "FORMBB has been filed and the Transaction ID is"
    Public Const GC_FORMBB_ERETURN_UP_SUCCSSSTRING2 = "An e-mail confirming the successful submission of your Form along with the Acknowledgement number has been sent to"

    Public Const GC_3CD_Version = "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]}E#[IF($X<2014)?[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?1:[3CDVAL(@1.00.00.05.00.00IN6)]]:[IF($X>2015)?" & "[IF($X>2022)?0:[IF([3CDVAL(@1.00.00.06.00.00IN3)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],19-08-2018)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],19-08-2018)]=0)?:1])]>0)?0:2]:[3CDVAL(@1.00.00.06.00.00IN6)]]]:[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],24-07-2014)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],24-07-2014)]=0)?:1])]>0)?2:1]:[3CDVAL(@1.00.00.05.00.00IN6)]]]]"
    Public Const GC_VerifiersPAN = "S#$X={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                          "[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?" &
                                              "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?" &
                                                 "$X:" &
                                                 "[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                                    "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                                                        "[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?" &
                                                            "[GETVALF(!@0.01.00.00.00.00IN9)]" &
                                                            ":$X]" &
                                                    ":[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?" &
                                                        "[GETVALF(!@0.01.00.00.00.00IN9)]" &
                                                        ":$X]]" &
                                                 ":$X]]" &
                                           ":[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                               "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:" &
                                               "[GETVALF(!@0.01.00.00.00.00IN9)]]" &
                                               ":]]" &
                                           ":[FORM1GETVALF(@1.00.05.02.00.00IN4)]]"

    Public Const GC_Reg_DSC_Error = "Please upload the latest Digital Signature Certificate registered in e-Filing Application."
    Public Const GC_NewDuedateTextIndx = "0.13.00.00.00.00"
    ''' <summary>
    ''' For a Trust, TRUE is returned only up to 2021 and only when FORM1GETSUMCS over the 1.13.02.*
    ''' rows with column 3 equal to 44AB is above 0. For all other statuses, when the ITRwithout3CD
    ''' option is Yes, the 3CD checkbox decides. Otherwise a FORM1 checkbox decides: 1.06.01 from
    ''' 2016 on, and 3.00.10 through CHECKBOX,4 before that. A non-TRUE result there is a single
    ''' space, not empty.
    ''' </summary>
    Public Const GC_TaxAudit_Formula = "[IF([GETVALF(@0.01.00.00.00.00IN14)]=Trust)?" &
                                        "[IF([FORM1GETSUMCS(`EQ`@1.13.02.*.00.00DN3,44AB)]>0)?" &
                                            "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2021)?:TRUE]" &
                                        ":]:" &
                                            "[IF([GETSTR(OPTION,ITRwithout3CD)]=Yes)?" &
                                                "[IF([GETSTR(CHK,[3CDVAL(@1.00.00.01.00.00IN20)]IN3)]=Y)?TRUE:]" &
                                                ":" & "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                                       "[IF([GETSTR(CHK,[FORM1GETVALF(@1.06.01.00.00.00IN20)]IN2)]=Y)?TRUE: ]" &
                                                      ":[IF([GETSTR(CHECKBOX,4,[FORM1GETVALF(@3.00.10.00.00.00IN20)])]=Y)?TRUE: ]" &
                                                  "]" &
                                             "]" &
                                      "]"
    Public Const GC_FourthDuedateTextIndx = "0.15.00.00.00.00"

    Public Const PFirmPANrowIndex = "1.00.01.01.00.00"

    Public Const UserEditChkIndexes = "1.01.01.00.00.00,1.01.02.00.00.00" 'To fine the Data Input Changes in this subtable categories.
    ''' <summary>
    ''' Pipe-separated names without enclosing pipes. Several entries contain spaces, so the list
    ''' has to be split on the pipe only.
    ''' </summary>
    Public Const GC_ListAntiVirus = "avast|AVG|Avira|Bitdefender|Comodo|ESET|Fortinet|G DATA|K7|Kaspersky|McAfee|Microsoft security|Net Protector|Norton|Panda|Quick Heal|Symantec|Titanium|Windows Defender|WardWiz"
    Public Const GC_NoRecoredsInListOfCA = "No records found."

    ''' <summary>
    ''' After 2019, when the AutofillPermInfo option is No, FORM1 6.25.11 column 2 is returned only
    ''' if the IO test on its column 20 gives I, and empty otherwise. Any other option value returns
    ''' it directly. Years 2016 to 2019 read 6.25.11, and earlier years read 1.00.02.
    ''' </summary>
    Public Const GC_SecMobile_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?" &
                                            "[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?" &
                                            "[IF([GETSTR(IO,[FORM1GETVALF(@6.25.11.00.00.00IN20)]IN2)]=I)?" &
                                            "[FORM1GETVALF(@6.25.11.00.00.00IN2)]:]" &
                                            ":[FORM1GETVALF(@6.25.11.00.00.00IN2)]]" &
                                            ":[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                                "[FORM1GETVALF(@6.25.11.00.00.00IN2)]:[FORM1GETVALF(@1.00.02.00.00.00IN2)]]]"

    ''' <summary>
    ''' Mirrors GC_SecMobile_Formula with row 6.25.13 in place of 6.25.11, and 1.00.04 for years
    ''' before 2016.
    ''' </summary>
    Public Const GC_SecEmail_Formula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?" &
                                            "[IF([GETSTR(IO,[FORM1GETVALF(@6.25.13.00.00.00IN20)]IN2)]=I)?" &
                                            "[FORM1GETVALF(@6.25.13.00.00.00IN2)]:]" &
                                            ":[FORM1GETVALF(@6.25.13.00.00.00IN2)]]" &
                                            ":[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                                "[FORM1GETVALF(@6.25.13.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.00.00.00IN2)]]]"
    Public Const GC_NewUserRegAddresFillPageStr_3 = "Personal Details of Principal Contact"

    ''' <summary>
    ''' The text is identical to GC_ITR_DOF_orgReturn, so an edit to one is not picked up by the
    ''' other.
    ''' </summary>
    Public Const GC_ITR_DOF_orgReturn_Rectified = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]"
    Public Const GC_ITR_DOF_orgReturn_Rectified_1516B = "[FORM1GETVALF(@1.00.91.02.00.00IN4)]"

    ''' <summary>
    ''' After 2018 it reads the SAChallan source at 1.02.10 column 38, and otherwise at 1.02.00
    ''' column 41.
    ''' </summary>
    Public Const GC_Input_Interest_SA = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[MSGETVALF(SAChallan,@1.02.10.00.00.00IN38)]:[MSGETVALF(SAChallan,@1.02.00.00.00.00IN41)]]"

    'TDS and TCS labels in Table A
    Public Const GC_LblTds1 = "~3581UR~"
    Public Const GC_LblIT = "~3933R~"
    Public Const GC_LblTds2 = "~3586UR~"
    Public Const GC_LblTCS = "~3591UR~"

    'TDS and TCS labels in Table A for 1415 Year onwards
    Public Const GC_LblTds2_1415 = "~6349UR~"
    Public Const GC_LblTCS_1415 = "~6450UR~"

    'TDS and TCS Range definitions
    Public Const GC_RangeTds1 As Short = 3
    Public Const GC_RangeIT As Short = 5
    Public Const GC_RangeTds2 As Short = 4
    Public Const GC_RangeTCS As Short = 3

    'e-File PG Count
    Public Const GC_PageCount_Form1 As Short = 6
    Public Const GC_PageCount_Form4s As Short = 8

    'Digest Tag in ITR XML related.
    Public Const GC_DigetsTagConst = "<ITRForm:Digest>"
    ''' <summary>
    ''' These tags share the ITRForm: prefix of GC_DigetsTagConst, while the 1819A digest tag that
    ''' follows has no prefix.
    ''' </summary>
    Public Const GC_XMLCreateTagConst = "<ITRForm:XMLCreatedBy>"
    Public Const GC_SWCreateTagConst = "<ITRForm:SWCreatedBy>"

    'Digest Tag in ITR XML related.
    Public Const GC_DigetsTagConst_1819A = "<Digest>"

    Public Const GC_AadhaarNumber = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.17.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.10.00.00IN2)]]"

    Public Const GC_AddPANstatusURL = "https://tin.tin.nsdl.com/pantan/StatusTrack.html"
    Public Const GC_AddKnowPANURL = "https://portal.incometaxindiaefiling.gov.in/e-Filing/Services/KnowYourPanLinkGS.html"

    Public Const GC_26as_txtImport_BlockDate = "10-Aug-2015"

    ''' <summary>
    ''' Same padding as Gc_10BMembershipNum, using FORM1 6.05.03 column 2 as $X.
    ''' </summary>
    Public Const Gc_10BBMembershipNum = "S#$X={[FORM1GETVALF(@6.05.03.00.00.00IN2)]}" &
                                            "E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"

    Public Const GC_10BB_uploadedDate = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?[FORM1GETVALF(@6.03.05.05.00.00IN2)]:[IF([GETSTR(ARGVAL,FORM10BB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]]"

    ''' <summary>
    ''' The entries are pipe-enclosed like the other form lists, so FORMGSTR9 cannot match inside
    ''' FORMGSTR9A or FORMGSTR9C.
    ''' </summary>
    Public Const GC_OtherForms = "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|"

    Public Const GC_ST_PawwordChangeSucessStr = "your password has been changed successfully"

    ''' <summary>
    ''' $Y joins column 41 (before 2024) or column 47 of every 1.01.* row with ^ between them. If $Y
    ''' with every ^ removed is empty, the result is empty, so a list made only of separators such
    ''' as ^^ is dropped. Before 2016 the value comes from PINFOVAL 4.03.01 column 4.
    ''' </summary>
    Public Const GC_PINFO_Formula_EmailList = "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]},$Y={[IF($X<2024)?[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN41,«14»1.01.*.00.00.00)]:[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN47,«14»1.01.*.00.00.00)]]}E#[IF($X<2016)?[PINFOVAL(!@4.03.01.00.00.00IN4)]:[IF([REPLACE($Y|&|^|&|)]=)?:$Y]]"
    Public Const GC_PINFO_Formula_MobileNumList = "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]},$Y={[IF($X<2024)?[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN42,«14»1.01.*.00.00.00)]:[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN48,«14»1.01.*.00.00.00)]]}E#[IF($X<2016)?[MID([PINFOVAL(@4.09.01.01.00.00IN1)],[ADD([INSTR(1,[PINFOVAL(@4.09.01.01.00.00IN1)],:)],1)])]:[IF([REPLACE($Y|&|^|&|)]=)?:$Y]]"
    'Specifes the list of file extensions supported in e-file attachment page.
    Public Const GC_ExtensionSeparator = "docx|xlsx|xlsm|xls|xlt|doc|dot|rtf|csv|pdf|bmp|jpg|ods|odt|txt|xml|tax|fvu"

    Public Const GC_ADDCA_Error_str = "The membership number is not registered with eFiling application"

    Public Const GC_XL_IMPORT_Code_Logic = "1"

    Public Const GC_VerifierPAN_ITR = "S#$X={[FORM1GETVALF(@1.00.05.02.00.00IN4)]}," &
                                            "$Y={[GETVALF(!@0.01.00.00.00.00IN9)]}," &
                                            "$Z={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}" &
                                      "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                            "[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?" &
                                                "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?" &
                                                    "$Z:" &
                                                    "[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                                        "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                                                            "[IF([GETSTR(IO,[FORM1GETVALF(@6.30.01.00.00.00IN20)]IN2)]=O)?" &
                                                                "[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?" &
                                                                "$Y:$Z]:$Z]" &
                                                        ":[IF([INSTR(1,[FORM1GETVALF(@6.30.01.00.00.00IN12)],2)]>0)?" &
                                                            "[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?" &
                                                            "$Y:$Z]:$Z]" &
                                                      "]:$Z]" &
                                             "]:" &
                                             "[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                                 "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?" &
                                                 "$Z:$Y]:$Z]]" &
                                        ":[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                          "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@1.00.17.12.00.00IN20)],,±C±,,±C±,,0)],,^4|,,^,,0)]=1)?" &
                                              "$X:" &
                                              "[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],2)]>0)?" &
                                                  "[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],4)]>0)?" &
                                                  "$Y:$X]:$X]]:$X]]"


    Public Const GC_AuditorName_3CD = "[3CDVAL(@4.01.05.20.00.00IN2)]"
    Public Const GC_AuditorName_29B = "[IF([INSTR(1,[GETVALF(@8.09.10.00.00.00IN17)],+)]>0)?" &
                                                "[MSGETVALF(mat,@6.01.05.20.00.00IN3)]" &
                                                ":[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?" &
                                                "[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?" &
                                                "[PINFOVAL(@1.01.01.00.00.00IN1)]:]" &
                                                ":[3CDVAL(@4.01.05.20.00.00IN2)]]]"
    Public Const GC_AuditorName_10B = "[FORM1GETVALF(@4.97.09.03.00.00IN2)]"
    Public Const GC_AuditorName_10BB = "[FORM1GETVALF(@6.05.01.00.00.00IN2)]"
    Public Const GC_AuditorName_3CEB = "[MSGETVALF(92E,@4.01.05.20.00.00IN2)]"

    'Station Change formula required for city entered old labels while upgrading eFiling Formulas.
    Public Const GC_CellChange = "S#$X={[CODECON(CityNames,$OLDVAL$)]}," &
                                 "$Y={[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]>49)?" &
                                        "[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]<54)?1:" &
                                        "[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]>55)?" &
                                            "[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]<60)?2:]:]]:]}" &
                               "E#[IF($OLDVAL$=Pondicherry)?Puducherry:" &
                                    "[IF($Y=1)?[IF($OLDVAL$=cuddapah)?Kadapa:$OLDVAL$]:" &
                                        "[IF($Y=2)?[IF($X=)?$OLDVAL$:$X]:$OLDVAL$]]]"

    ''' <summary>
    ''' The value holds #Key$Value pairs, each ending in a pipe. GC_Dept15CA and the two
    ''' screen-share constants use the same three keys and differ only in the Identity value.
    ''' </summary>
    Public Const GC_Dept15CB = "#Identity$Hiddendownload15CB|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|"

    Public Const GC_BatchNo_RenewalKey = "1043" 'Upgradation in Renewals

    ''' <summary>
    ''' Returns the raw result of the same checkbox read that GC_TaxAudit_Formula uses for years
    ''' from 2016 on, without turning it into TRUE.
    ''' </summary>
    Public Const GC_TaxAuditApplicableFormula = "[GETSTR(CHK,[FORM1GETVALF(@1.06.01.00.00.00IN20)]IN2)]"

    Public Const GC_Dept15CA = "#Identity$Hiddendownload15CA|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|"

    Public Const InterestIndex2016 = "2.80.09.00.00.00"

    Public Const GC_ItrFixedtbl = "General Info"


    Public Const GC_nameformula = "[GETVALF(@0.01.00.00.00.00IN1)]"
    Public Const GC_panformula = "[GETVALF(@0.01.00.00.00.00IN9)]"


    Public Const GC_ShowDesktopVNC_Kasp = "#Identity$HiddendownloadVNC_Kasp|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|"
    Public Const GC_Msgformula_index = "9.55.00.00.00.00"


    Public Const GC_BussnissHeadSpclIP_indx = "3.01.01.01.00.00|3.01.01.02.01.00"
    Public Const GC_ProfessionHeadSpclIP_indx = "3.02.01.01.00.00|3.02.01.02.01.00"

    Public Const GC_PermInfo1617_index = "1.01.01.00.00.00"
    Public Const GC_PermInfo1617_FinalOutputwhenImport = "2"

    Public Const GC_BussnissHeadSpclIP_Col = "4|3"
    Public Const GC_ProfessionHeadSpclIP_Col = "4|3"

    Public Const GC_RSAtokenNumberStr = "RSA Token No"

    ''' <summary>
    ''' Adds the net block of FixedAssetChart row 1.02 column 45 to row 1.05 column 45. The second
    ''' row is added only when GETSTR(OR,...) finds either Domestic Company status or 1.00 column 6
    ''' equal to 1. Otherwise nothing is added for it.
    ''' </summary>
    Public Const GC_TotalNetBlockFixedAssets = "[ADD([MSGETVALF(FixedAssetChart,@1.02.00.00.00.00IN45)],[IF([GETSTR(OR,[GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company|&|[MSGETVALF(FixedAssetChart,@1.00.00.00.00.00IN6)]=1)]=TRUE)?[MSGETVALF(FixedAssetChart,@1.05.00.00.00.00IN45)]:])]"

    ''' <summary>
    ''' From 2020 on, an empty $X gives empty. Otherwise Domestic Company status (column 14) gets a
    ''' CIN: prefix, and LLP in column 20 gets an LLPIN: prefix. Before 2020 only Domestic Company
    ''' status yields a value.
    ''' </summary>
    Public Const GC_TBCINnumCompanystatus = "S#$X={[MSGETVALF(SignDetails,@1.02.03.00.00.00IN5)]}" & _
                                       "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>=2020)?" & _
                                       "[IF($X=)?:" & _
                                       "[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[CONCATSTR(CIN:,!!,$X)]:" & _
                                       "[IF([GETVALF(@0.01.00.00.00.00IN20)]=LLP)?[CONCATSTR(LLPIN:,!!,$X)]:]]]:" & _
                                       "[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[IF($X=)?:[CONCATSTR(CIN:,!!,$X)]]:]]"

    ''' <summary>
    ''' Adds 8.00 column 5 and, up to 2023, Income&amp;tax 2.08 column 35. A sum above 500000
    ''' returns NO, as does 9.05 or 9.06 column 5 above 100. For example, 400000 plus 150000 gives
    ''' 550000, which returns NO.
    ''' </summary>
    Public Const GC_EVC_Conditions_Satisfied = "[IF([ADD([GETVALF(@8.00.00.00.00.00IN5)],[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?:[MSGETVALF(Income&tax,@2.08.00.00.00.00IN35)]])]>500000)?NO:[IF([GETVALF(@9.05.00.00.00.00IN5)]>100)?NO:[IF([GETVALF(@9.06.00.00.00.00IN5)]>100)?NO:YES]]]"
    Public Const GC_GST_Master_indx = "9.90.05.00.00.00"
    ''' <summary>
    ''' $M$ stands for a two-digit month part; GC_marchmonth_index and GC_april_index show it filled
    ''' as 03 and 04.
    ''' </summary>
    Public Const GC_GST_Mnthly_indx = "9.80.$M$.00.00.00"
    Public Const GC_GST_CLIENTINFO_indx = "9.90.10.00.00.00"
    Public Const GC_GST_HSN_indx = "9.90.15.00.00.00"

    ''' <summary>
    ''' Takes the first two characters of the GSTIN held in 0.08 column 22.
    ''' </summary>
    Public Const GC_GST_state_CD = "[MID([GETVALF(@0.08.00.00.00.00IN22)],1,2)]"
    Public Const GC_GST_gstin = "[GETVALF(@0.08.00.00.00.00IN22)]"
    ''' <summary>
    ''' $X is characters 7 and 8 of MWIND(), and $Y is the year value. $Z takes the second year
    ''' (characters 6 to 9) when $X is below 4 and the first year otherwise. For $X of 02 and $Y of
    ''' 2021-2022 this gives 022022, and $X of 05 gives 052021. After 2021, a $X of 35 becomes 03
    ''' followed by $Z plus 1, so 2022-2023 gives 032024.
    ''' </summary>
    Public Const GC_GST_ret_period = "S#$X={[MID([MWIND()],7,2)]},$Y={[GETVALF(@0.01.00.00.00.00IN3)]},$Z={[IF($X<4)?[MID($Y,6,4)]:[MID($Y,1,4)]]}" & _
                                        "E#[IF([MID($Y,1,4)]>2021)?[IF($X=35)?[CONCATSTR(03,[ADD($Z,1)])]:[CONCATSTR($X,$Z)]]:[CONCATSTR($X,$Z)]]"
    Public Const GC_GST_OtherINFO_indx = "9.90.20.00.00.00"
    Public Const GC_Return_92CD_buttonId = "e-File u/s 119(2)(b)/92CD"

    Public Const GC_GetAadhaar = "[MSGETVALF(GSTOtherInfo,@6.54.22.00.00.00IN3)]" 'Item added on 05/06/2020
    Public Const GC_GetRepresentPAN = "[MSGETVALF(GSTOtherInfo,@6.54.24.00.00.00IN3)]" 'Item added on 05/06/2020
    'GSTR-8 columns
    Public Const GC_OriginCol = "Origin"
    Public Const GC_ActionCol = "Action"
    Public Const GC_DeleteCol = "Delete"
    Public Const GC_supActionCol = "Supplier's Action"
    Public Const GC_ITCCol = "ITC"
    Public Const GC_ModifyCol = "Modified"
    Public Const GC_chksum = "chksum"
    Public Const GC_UploadedCol = "Uploaded"


    'GST supplier info category index
    Public Const GC_GST_MOBILENO = "[GETVALF(@0.01.00.00.00.00IN11)]"
    Public Const GC_GST_SUPPLIERINFO_indx = "9.90.25.00.00.00"
    Public Const GC_TaxRateCol = "Tax Rate(%)"
    Public Const GC_GSTTurnover_MaxDigit As Short = 15

    Public Const GC_DefaultTaxPayerType = "Regular Supplier"
    Public Const GC_CountryFormula = "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[GETVALF(@0.01.00.00.00.00IN10)]:[FORM1GETVALF(@6.25.07.00.00.00IN2)]]}" & _
                                        "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF($X=State outside India)?[FORM1GETVALF(!@6.25.09.00.00.00IN2)]:India]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[IF([FORM1GETVALF(!@1.00.04.00.00.00IN4)]=State outside India)?[FORM1GETVALF(@1.00.04.07.00.00IN4)]:India]:]]"

    Public Const GC_BankAccountNo = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.40.03.01.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[FORM1GETVALF(@1.09.03.01.00.00IN2)]:]]"
    ''' <summary>
    ''' Returns empty after 2016 and before 2015. In between, only the exact values Savings and
    ''' Current pass through, and any other text gives empty.
    ''' </summary>
    Public Const GC_TypeOfBankAccount = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?:" &
                                                "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                                "[IF([FORM1GETVALF(@6.40.03.01.00.00IN4)]=Savings)?Savings:[IF([FORM1GETVALF(@6.40.03.01.00.00IN4)]=Current)?Current:]]:" &
                                                "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[IF([FORM1GETVALF(!@1.09.03.01.00.00IN38)]=Savings)?Savings:[IF([FORM1GETVALF(!@1.09.03.01.00.00IN38)]=Current)?Current:]]:]]]"
    ''' <summary>
    ''' Uses the same year bands as GC_BankAccountNo, reading column 3 for the code and column 1 for
    ''' the name.
    ''' </summary>
    Public Const GC_Bank_IFS_Code = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.40.03.01.00.00IN3)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[FORM1GETVALF(!@1.09.03.01.00.00IN3)]:]]"
    Public Const GC_Bank_Name = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(!@6.40.03.01.00.00IN1)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[FORM1GETVALF(!@1.09.03.01.00.00IN1)]:]]"
    ''' <summary>
    ''' Only Not Ordinarily Resident is rewritten, to Resident. Every other value in 0.01 column 15
    ''' passes through unchanged.
    ''' </summary>
    Public Const GC_ResidentialStatus = "[IF([GETVALF(@0.01.00.00.00.00IN15)]=Not Ordinarily Resident)?Resident:[GETVALF(@0.01.00.00.00.00IN15)]]"
    Public Const Gc_29CMembershipNum = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" &
                                            "[IF([GETSTR(LEN,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]=5)?" &
                                            "[CONCATSTR(0,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]" &
                                            ":[MSGETVALF(AMT,@6.01.05.25.00.00IN3)]]" &
                                        ":[IF([3CDVAL(@4.01.05.25.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?" &
                                        "[PINFOVAL(@1.01.01.00.00.00IN3)]:]" &
                                        ":[3CDVAL(@4.01.05.25.00.00IN2)]]]"


    'Form 29C Auditor Name Formula...
    Public Const GC_AuditorName_29C = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" &
                                                "[IF([INSTR(1,[GETVALF(@8.09.10.00.00.00IN17)],+)]>0)?" &
                                                "[MSGETVALF(AMT,@6.01.05.20.00.00IN3)]" &
                                                ":[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN1)]:]" &
                                                ":[3CDVAL(@4.01.05.20.00.00IN2)]]]" &
                                                ":[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN1)]:]" &
                                                ":[3CDVAL(@4.01.05.20.00.00IN2)]]]"


    ''' <summary>
    ''' $X repeats GC_STDCode_Formula and $Y repeats GC_LandLine_Formula, then the two are joined. A
    ''' zero STD code leaves $X empty, so the result is the landline alone.
    ''' </summary>
    Public Const GC_STDLandlineNo_formula = "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]=0)?:[MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]]:[IF([MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]=0)?:[MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]]]}" & _
                                            ",$Y={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.03.00.00.00IN2)]:[FORM1GETVALF(@1.00.01.00.00.00IN4)]]}" & _
                                            "E#[CONCATSTR($X,$Y)]"
    Public Const GC_InvNumCol = "Invoice No."

    Public Const GC_OnlineFormUpload_URL = "http://portal.incometaxindiaefiling.gov.in/e-Filing/OnlineForms/OnlineFormsLink.html"
    Public Const GC_SlnoCol = "Serial No."

    Public Const GC_SuplierListCategoey = "6.56.02.*.00.00"
    Public Const GC_SuplierListSubtblName = "GSTSupplierInfo"
    Public Const GC_Name = "Name"
    Public Const GC_Gstin = "GSTIN"
    Public Const GC_SupName = "Supplier Name"
    ''' <summary>
    ''' Returns FORM1 6.25.21 column 2 only for Domestic Company status in 0.01 column 20, and empty
    ''' for any other status.
    ''' </summary>
    Public Const GC_CINnumofCompanyFromITR = "[IF([GETVALF(@0.01.00.00.00.00IN20)]=Domestic Company)?[FORM1GETVALF(@6.25.21.00.00.00IN2)]:]"

    Public Const GC_SelectedSubwindow = "JSONSPL"

    Public Const GC_From26ASPartA2Str_New = "PART A2 - Details of Tax Deducted at Source on Sale of Immovable Property u/s 194IA/ TDS on Rent of Property u/s 194IB / TDS on payment to resident " & _
                                            "contractors and professionals u/s 194M (For Seller/Landlord of Property/Payee of resident contractors and professionals)"


    Public Const GC_CustName = "Customer Name"
    Public Const GC_CustomerlistSubtblName = "GSTClintlist"
    Public Const GC_CustmrListCategoey = "6.50.04.*.00.00"

    Public Const GC_Turnover_Quarter As Integer = 15000000
    Public Const GC_SessionExpired_Str1 = ">Session has expired"
    Public Const GC_SessionExpired_Str2 = "please try again after clearing"
    Public Const GC_SessionExpired_Str3 = "the Temporary Files"

    ''' <summary>
    ''' Tax Deductor maps to D and Tax Collector to C. Every other taxpayer type gives empty.
    ''' </summary>
    Public Const GC_TaxPayerTypeBasedGSTIN14THChr = "[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Deductor)?D:[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Collector)?C:]]"
    Public Const GC_TDSXML_MINBATCH = "254"


    ''' <summary>
    ''' Prefers the YRCH value, and reads the current FORM1 6.25.04 only when the YRCH value is
    ''' empty.
    ''' </summary>
    Public Const GC_countrycode_mobilenum = "[IF([FORM1GETVALFYRCH(@6.25.04.00.00.00IN2)]=)?" &
                                                    "[FORM1GETVALF(@6.25.04.00.00.00IN2)]" &
                                                    ":[FORM1GETVALFYRCH(@6.25.04.00.00.00IN2)]] "

    ''' <summary>
    ''' Only a value of exactly 1 at FORM1 2.69.50 column 6 gives Yes. Empty or any other value
    ''' gives No.
    ''' </summary>
    Public Const GC_EXPORTTOITRBLOCK = "[IF([FORM1GETVALF(@2.69.50.00.00.00IN6)]=1)?Yes:No]"

    ''' <summary>
    ''' After 2016 the 3CD value at 4.01.05.10.05 is returned. For 2016, a non-empty 0.07 column 6
    ''' gives Revised. When it is empty, FORM1 1.06.03 column 2 decides: empty gives Original and
    ''' anything else gives Revised. Up to 2015, 0.07 column 6 alone decides, empty meaning
    ''' Original.
    ''' </summary>
    Public Const GC_filingtype_Audit = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" &
                                            "[3CDVAL(@4.01.05.10.05.00IN2)]:" &
                                        "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                            "[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?" &
                                            "[IF([IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                                                    "[IF([FORM1GETVALF(@6.99.47.00.00.00IN3)]=)?" &
                                                    "[IF([FORM1GETVALF(@6.99.48.00.00.00IN3)]=)?" &
                                                    ":1]" &
                                        ":1]" &
                                        ":[FORM1GETVALF(@1.06.03.00.00.00IN2)]]=)?" &
                                                    "Original:" &
                                                    "Revised]" &
                                                ":Revised]" &
                                        ":" &
                                        "[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?Original:Revised]]]"


    ''' <summary>
    ''' Only the exact 3CD value 3CA selects the 3CA-3CD text. Any other value, including empty,
    ''' selects the 3CB-3CD text.
    ''' </summary>
    Public Const GC_FormNametoUpload_Audit = "[IF([3CDVAL(@4.01.05.10.00.00IN2)]=3CA)?" &
                                                "[CONCATSTR(FORM NO.3CA-3CD - Audit report u/s 44AB `SS`Audited under any other law`SE`)]:" &
                                        "[CONCATSTR(FORM NO.3CB-3CD - Audit report u/s 44AB `SS`Audited under Income Tax Act`SE`)]]"


    ''' <summary>
    ''' Pipe-enclosed step names, so each name can be matched as a whole entry.
    ''' </summary>
    Public Const GC_fill_gstr4questionaire = "|GSTR4_EDITINVOICE|GSTR4_SUMMARY|GSTR4_FILE|GSTR4_VIEW_PAY_AMT|GSTR4_CREATECHALLAN|"

    Public Const GC_gst_annualreturn = "9.90.35.00.00.00"

    Public Const GC_WingridOcxver = "1.0.0.0"

    ''' <summary>
    ''' Applies only to the year 2019. It takes the text after the last / in 0.02 column 29 and
    ''' returns empty when that number is below 908 or above 956. Inside that range it returns
    ''' 1929,1930 when 9.60 column 6 is above 0. For example, a/b/930 falls inside the range.
    ''' </summary>
    Public Const GC_ImportNextAYError = "S#$X={[GETVALF(@0.02.00.00.00.00IN29)]}" &
                                            "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]=2019)?" &
                                            "[IF([MID($X,[ADD([INSTRREV(-1,$X,/)],1)],F)]<908)?" & ":" & "[IF([MID($X,[ADD([INSTRREV(-1,$X,/)],1)],F)]>956)?" & ":" & "[IF([GETVALF(@9.60.00.00.00.00IN6)]>0)?1929,1930:]]]:]"

    Public Const GC_ShowDesktopZoho = "#Identity$HiddendownloadZoho|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|" 'Zoho_Screen_Share

    ''' <summary>
    ''' Before 2013, ITR 7 reads FORM1 1.00.04 and others read 1.00.01. From 2013 to 2015 it reads
    ''' 1.00.01, from 2016 to 2018 it reads 1.03.05, and later years read 1.04.01 with the value
    ''' 139(1) seventh proviso shortened to 139.
    ''' </summary>
    Public Const GC_GETFILINGSECTION = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF([GETSTR(ITRDET,CURITR)]=7)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[FORM1GETVALF(@1.00.01.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2016)?[FORM1GETVALF(@1.00.01.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2019)?[FORM1GETVALF(@1.03.05.00.00.00IN2)]:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(1) seventh proviso)?139:[FORM1GETVALF(@1.04.01.00.00.00IN2)]]]]]"

    Public Const GC_GETODERNUMBER1192B = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?[FORM1GETVALF(@1.05.05.00.00.00IN2)]:]:]"
    ''' <summary>
    ''' After 2018, the date at FORM1 1.05.07 is returned for a 119(2)(b) or 92CD section, and empty
    ''' for any other section. The order number above covers only 119(2)(b).
    ''' </summary>
    Public Const GC_GETDATEOFORDER1192B = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?[FORM1GETVALF(@1.05.07.00.00.00IN2)]:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=92CD)?[FORM1GETVALF(@1.05.07.00.00.00IN2)]:]]:]"


    Public Const GC_GSTSUPPLIER_TAXABLE = "9.90.40.00.00.00"

    ''' <summary>
    ''' The value holds #file$batch pairs, each ending in a pipe, so a lookup can take the text
    ''' between # and $ as the file and the text up to the pipe as its batch.
    ''' </summary>
    Public Const GC_mdb_Filebatches = "#others_1920.mdb$1449|#others_1718.mdb$1449|#main1920.mdb$1445|#others.mdb$1450|#others_1819.mdb$1449|#main1819.mdb$1445|#main1718.mdb$1445|#main2021.mdb$1445|#others_2021.mdb$1449|#converted.mdb$1449|#main2122.mdb$1445|#main2425.mdb$1450|#others_2425.mdb$1450|#main2324.mdb$1449|#others_2324.mdb$1449|#main2223.mdb$1445|#others_2223.mdb$1449|#others_2122.mdb$1449|"
    Public Const GC_dummycodechange_forbatchnoincrease = "10-Apr-2024"

    Public Const GC_GST_TALLYMAPPING_INDX = "9.90.45.00.00.00"
    Public Const GC_GST_TALLYMAP_CATEGORY = "5.80.05.*.00.00"

    Public Const GC_GST_TALLYMAPPING_COL1 = "Column in Tally excel"
    Public Const GC_GST_TALLYMAPPING_COL2 = "Column in software"
    Public Const GC_GST_TALLYMAPPING_COL3 = "Tax Rate (%)^"


    Public Const GC_GST_SWTAXABLEVAL = "Taxable value"
    Public Const GC_CENTRALTAX_TALLY = "CENTRAL TAX"
    Public Const GC_STATETAX_TALLY = "STATE TAX"
    Public Const GC_IGSTTAX_TALLY = "IGST"
    Public Const GC_ROUNDOFFCOL_TALLY = "Round off (adjust in Taxable value)"
    Public Const GC_CESSCOL_TALLY = "CESS"
    Public Const GC_INVVALCOL_TALLY = "INVOICE VALUE"

    Public Const GC_GSTR1Category = "1.05.*.00.00.00"
    Public Const gc_liableforgstr9c_rowindex = "3.50.06.00.00.00"
    Public Const GC_ProfitLossEntered = "[IF([FORM1GETVALF(@2.80.12.09.00.00IN6)]=1)?TRUE:FALSE]"
    Public Const GC_TaxationColName = "Taxation_us_115BAC"
    Public Const GC_DEBTORSmappingIndex = "2.77.25.11.03.00"

    Public Const GC_Advancetax_Index = "9.10.00.00.00.00"
    Public Const GC_Gstr4A_B2B_postive_cols_name = "GSTIN|Tax Rate(%)|Reverse Charge"

    Public Const GC_GTI_From_File = "[HIGHER([ADD([GETVALF(@7.05.00.00.00.00IN5)],[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?:[MSGETVALF(Income&tax,@2.08.00.00.00.00IN35)]])],[MSGETVALF(Previousyear,@1.00.08.01.00.00IN3)])]"

    Public Const GC_3CEBEXCELEXPORTOPTIONBATCHNO = "1110"

    Public Const GC_GST_TALLYMAPPINGPURCHASE_INDX = "9.90.50.00.00.00"
    Public Const GC_GST_TALLYMAPPURCHASE_CATEGORY = "5.82.05.*.00.00"
    Public Const GC_3CD_UDIN_VAL = "[3CDVAL(@4.01.05.12.00.00IN2)]"  '2021A
    ''' <summary>
    ''' Looks at the sixth character of the spaces-removed GSTIN and returns TRUE only when it is C.
    ''' </summary>
    Public Const GC_IS_COMPANY_GSTIN = "[IF([MID([REPLACE([GETVALF(@0.08.00.00.00.00IN22)]|&| |&|)],6,1)]=C)?TRUE:FALSE]" 'Apply this formula when gstin field is blank in input table

    Public Const GC_GSTR2ACategory = "1.10.*.00.00.00"
    Public Const GC_GSTR2A_Annual_Category = "3.80.*.00.00.00"
    ''' <summary>
    ''' The * marks the varying group: here it sits in the fourth group, under the 3.80.* category
    ''' above, and in the main-header category below it moves to the fifth group.
    ''' </summary>
    Public Const GC_GSTR2B_Annual_Category = "3.80.31.*.00.00"
    Public Const GC_GSTR1MainHeaderRowCategory = "1.05.00.*.00.00"
    Public Const GC_GSTR2AMainHeaderRowCategory = "1.10.00.*.00.00"
    Public Const GC_GSTR2A_Annual_MainHeaderRowCategory = "3.80.00.*.00.00"
    Public Const GC_GSTR2B_Annual_MainHeaderRowCategory = "3.80.31.01.*.00"
    ''' <summary>
    ''' For the year value 2020-2021, the result is Quarterly when 0.09 column 23 is 1 and
    ''' characters 7 and 8 of MWIND() equal 3. For other years, the current window's 1.01.10 column
    ''' 40 must be 1 and column 41 above 0. All other cases return empty.
    ''' </summary>
    Public Const GC_IS_GSTR3B_MONTHLY_OR_QUARTERLY = "[IF([GETVALF(@0.01.00.00.00.00IN3)]=2020-2021)?" & "[IF([GETVALF(@0.09.00.00.00.00IN23)]=1)?" & "[IF([MID([MWIND()],7,2)]=3)?Quarterly:]:]:" & "[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN40)]=1)?" & "[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN41)]>0)?Quarterly:]:]]"

    ''' <summary>
    ''' Returns true as soon as one of five checks holds, all read through CHILDVALF from the
    ''' current window's 1.03.25 table. The first check passes when column 37 of rows 7.56.53, 55
    ''' and 57 sums above 0. The other four compare row sums with row 7.56.21 in columns 3, 4, 5 and
    ''' 36, and each column uses its own set of rows, for example 31 and 33 for column 36. If none
    ''' holds, the result is empty.
    ''' </summary>
    Public Const GC_Shortfall_Excesspay = "[IF([ADD([CHILDVALF([MWIND()],@7.56.53.00.00.00IN37,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.55.00.00.00IN37,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.57.00.00.00IN37,1.03.25.00.00.00)])]>0)?true:[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.27.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.29.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN3,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN3,1.03.25.00.00.00)])?true:[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.27.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN4,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN4,1.03.25.00.00.00)])?true:[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.29.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN5,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN5,1.03.25.00.00.00)])?true:[IF([ADD([CHILDVALF([MWIND()],@7.56.31.00.00.00IN36,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN36,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN36,1.03.25.00.00.00)])?true:]]]]]"
    ''' <summary>
    ''' VB doubles quotes inside a string, so the value is the text "Digest":" with its quotes, as
    ''' it appears in JSON.
    ''' </summary>
    Public Const GC_DigetsTagConst_2122A = """Digest"":"""

    ''' <summary>
    ''' Twenty pipe-separated entries, each a single number or a start-end range. They run without
    ''' gaps from 11 to 85, each starting one above the previous end.
    ''' </summary>
    Public Const GC_PincodeTblList = "11-17|18-21|22|23-24|25-27|28-32|33-38|39-42|43-45|46-48|49-50|51-56|57-60|61-63|64-72|73-75|76-77|78-79|80-82|83-85"
    Public Const GC_marchmonth_index = "9.80.03.00.00.00"
    Public Const GC_april_index = "9.80.04.00.00.00"
    ''' <summary>
    ''' The year test compares the whole year value with 2023-2024 as text, so 2024-2025 takes the
    ''' newer columns and labels. A Yes for 115BAD wins first. Otherwise 8.03.20 column 3 picks the
    ''' section, and its 15% case is refined by 8.03.10 into 115BAE or 115BAB. Unmatched values give
    ''' -.
    ''' </summary>
    Public Const GC_opted_tax_section = "[IF([IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?[GETVALF(@8.03.10.00.00.00IN2)]:[GETVALF(@8.03.10.00.00.00IN3)]]=Yes)?Opted Tax u/s 115BAD:[IF([GETVALF(@8.03.20.00.00.00IN3)]=Yes)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax u/s 115BAC:Opted Tax u/s 115BAC]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=No)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax under Old Regime:-]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=15% - 115BAB case)?[IF([GETVALF(@8.03.10.00.00.00IN3)]=15% - 115BAE case)?Opted Tax u/s 115BAE:Opted Tax u/s 115BAB]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=22% - 115BAA case)?Opted Tax u/s 115BAA:[IF([GETVALF(@8.03.20.00.00.00IN3)]=25% - 115BA case)?Opted Tax u/s 115BA:-]]]]]]"

    ''' <summary>
    ''' The value holds pipe-separated pairs of the form index^category. Each pair links a 1.10 row
    ''' to a category that uses a * wildcard, and two of the rows share the category 7.05.01.*.
    ''' </summary>
    Public Const GC_GSTR2A_MW_INDEX_SW_CATEGORY = "1.10.10.00.00.00^7.05.01.*.00.00|1.10.12.00.00.00^7.05.01.*.00.00|1.10.14.00.00.00^7.06.01.*.00.00|1.10.30.00.00.00^7.07.01.*.00.00|1.10.32.00.00.00^6.30.03.*.00.00|1.10.34.00.00.00^6.12.03.*.00.00|1.10.36.00.00.00^6.13.03.*.00.00"
    Public Const GC_PINCODE_ENABL_YR = "2050"
    Public Const GC_ROUNDOFF_ENABL_YR = "2022"
    ''' <summary>
    ''' Backslash-separated path steps in which &lt;{&gt; segments alternate with named tags. The
    ''' two late-fee tags below differ only in their last step.
    ''' </summary>
    Public Const GC_GST_HSN_JSON_TAG = "<{>\<hsn>\<{>\<data>\<{>\<desc>"
    Public Const GC_gstin_status = "GSTIN Status"
    Public Const GC_gstin_from_web = "GSTINfromWEB"     'For 2024B

    ''' <summary>
    ''' Entries take the form #year$subtable^month, with several subtables separated by commas, and
    ''' each entry ends in a pipe.
    ''' </summary>
    Public Const GC_GSTSummaryDesignMonth = "#2020$GSTR1_CRDR_NonRecon^Aug,GSTR1_CRDR^Aug|#2021$GSTR1_HSN^May|" 'changes in GSTR9

    ''' <summary>
    ''' A single entry with the fields year, month, subtable, category and column, separated by $
    ''' and ^ and ending in a pipe.
    ''' </summary>
    Public Const GC_GSTSummaryAvoidCols = "#2021$Apr^GSTR1_HSN^5.23.01.*.00.00^5|"

    Public Const GC_GSTR3B_Category = "1.03.*.00.00.00"
    Public Const GC_GSTR3B_SetoffTaxpaidtable_Index = "1.03.25.00.00.00"
    ''' <summary>
    ''' When the Relief90Ato91 checkbox at 1.08 column 20 is Y, YES is returned only if 1.03 column
    ''' 35 is above 0. When it is not Y, YES is always returned.
    ''' </summary>
    Public Const GC_FORM67_STOPAUTOMATION = "[IF([GETSTR(CHK,[MSGETVALF(Relief90Ato91,@1.08.00.00.00.00IN20)]IN3)]=Y)?" & _
                                             "[IF([MSGETVALF(Relief90Ato91,@1.03.00.00.00.00IN35)]>0)?YES:]:YES]"
    Public Const GC_GST_latefee_camt_JSON_TAG = "<{>\<intr_ltfee>\<{>\<ltfee_details>\<{>\<camt>"  'NEW
    Public Const GC_GST_latefee_samt_JSON_TAG = "<{>\<intr_ltfee>\<{>\<ltfee_details>\<{>\<samt>"  'NEW
    Public Const gc_setoffsubtable_rowindex = "1.03.25.00.00.00"
    Public Const gc_latefeepayable_rowindex = "7.56.47.00.00.00"
    ''' <summary>
    ''' Columns 5 and 4 pair with the samt and camt JSON tags above, both in row
    ''' gc_latefeepayable_rowindex.
    ''' </summary>
    Public Const gc_latefeepayable_samt_col As Short = 5
    Public Const gc_latefeepayable_camt_col As Short = 4
    Public Const GC_10B_UDIN_VAL = "[FORM1GETVALF(@4.97.09.01.00.00IN2)]" '2023A
    Public Const GC_29C_UDIN_VAL = "[MSGETVALF(AMT,@6.01.04.00.01.00IN3)] " '2023A 29C
    Public Const GC_29B_UDIN_VAL = "[MSGETVALF(MAT,@6.01.04.00.01.00IN3)] " '2023A 29B
    Public Const GC_10BB_UDIN_VAL = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2021)?[FORM1GETVALF(@6.05.00.14.00.00IN2)]:[FORM1GETVALF(@6.05.00.00.00.00IN2)]]"
    Public Const GC_3CEB_UDIN_VAL = "[MSGETVALF(92E,@4.01.05.13.00.00IN2)]" '2021 3CEB Udin changes
    Public Const GC_LowerApplicableBatch_GST = "1361" 'To avoid unwanted retrieval by AI()...
    ''' <summary>
    ''' The value is four characters: a slash, a space, a backslash and a hyphen.
    ''' </summary>
    Public Const GC_IgnorableChars_Reconcile_InvMatch = "/ \-" 'Characters to be ignored during value comparison in Reconcile with Invoice match.
    Public Const GC_MismatchReasonCol = "Mismatch Reason"
    Public Const GC_ITCAvailabilityCol = "ITC Availability"
    Public Const GC_RemarksCol = "Remarks"

    'Pan,Assessment Year and Part Tags in 3CD JSON
    Public Const GC_PanTagConst_3CD = "PAN"
    Public Const GC_AYTagConst_3CD = "AssessmentYear"
    Public Const GC_MainTagConst_3CD = "PartA"

    'Invoice Number Intercall(Trimmed column to get unique entry) in 2A.
    Public Const GC_InvNumInterCol = "InvoiceNumInter"
    ''' <summary>
    ''' The years are pipe-enclosed, so a lookup for |2024| matches only that whole year.
    ''' </summary>
    Public Const GC_3CDjson_EnabledAY = "|2017|2018|2019|2020|2021|2022|2023|2024|" 'Pipe(|)separated list of enabled assessment years for 3CD Json upload option
    ''' <summary>
    ''' The same triple as the first branch of GC_ITR_returnType, so the two stay in step only if
    ''' both are edited together.
    ''' </summary>
    Public Const GC_ITR_UpdatedreturnType = "1.04.01.00.00.00,2,1"  ' To check Updated return in ITR
    Public Const GC_Dat_FileNames_which_has_Specail_TAG = "Form_GSTR2B_2223.DAT|Form_GSTR2B_2324.DAT"
    Public Const GC_GST_UploadInvoiceIFF_CellAddress = "1.04.05.00.00.00|3"
    Public Const GC_MaxEnabledyear_updated_return = "2023"
    ''' <summary>
    ''' The doubled quote is VB's escape for one quote character, so the set is / \ : ? * " &lt;
    ''' &gt; | [ ].
    ''' </summary>
    Public Const AssesseeallowedChars = "/\:?*""<>|[]" 'Disallowed Chars in Assessee name

    Public Const GC_emailregex = "^([a-zA-Z0-9]+)(?:[\._]*[a-zA-Z\-0-9]*)+([^<>!#$%\^&*_\-~`\/=+()\[\]\\.,;:\s@""'?{}|]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}])|(([a-zA-Z\-0-9]+\.)+[a-zA-Z]{2,}))$" 'valid email address
    Public Const GC_Challanbanklist = "Punjab & Sind Bank ,Others"
    Public Const GC_SarlSupportdllVersion = "1.1.0.0"
    Public Const GC_MaxYearFor2DigEntry As Short = 9 'Year field can be entered as 2 digits in AY column upto this Maximum year

    Public Const GC_Form26ASPartII_starting_Str_2023A = "PART-II - Details of Tax Deducted at Source for 15G / 15H"
    Public Const GC_Form26ASPartII_ending_Str_2023A = "PART-III - Details of Transactions under Proviso to section 194B/First Proviso to sub-section (1) of section 194R/ Proviso to sub-section(1) of section 194S"
    ''' <summary>
    ''' Gives Yes only when the return is not Revised, not Defective and not Rectified, and the
    ''' FORM1 section is 139 or 139(1) seventh proviso. Every other case returns empty.
    ''' </summary>
    Public Const GC_EVerifyNote1 = "S#$X={[FORM1GETVALF(@1.04.01.00.00.00IN2)]}E#[IF([GETVALF(@0.03.00.00.00.00IN3)]=Revised)?:" & _
                "[IF([GETVALF(@0.07.00.00.00.00IN9)]=Defective)?:" & _
                "[IF([GETVALF(@0.03.00.00.00.00IN4)]=Rectified)?:" & _
                "[IF(139=$X)?Yes:" & _
                "[IF($X=139(1) seventh proviso)?Yes:]" & _
                "]]]]"
    ''' <summary>
    ''' The opposite case of GC_EVerifyNote1: Yes only for a Revised return that is neither
    ''' Defective nor Rectified, whose 0.09 column 28 is empty, and whose section is 139 or 139(1)
    ''' seventh proviso.
    ''' </summary>
    Public Const GC_EVerifyNote2 = "S#$X={[FORM1GETVALF(@1.04.01.00.00.00IN2)]}E#[IF([GETVALF(@0.03.00.00.00.00IN3)]=Revised)?" & _
                "[IF([GETVALF(@0.07.00.00.00.00IN9)]=Defective)?:" & _
                "[IF([GETVALF(@0.03.00.00.00.00IN4)]=Rectified)?:" & _
                "[IF([GETVALF(@0.09.00.00.00.00IN28)]=)?" & _
                "[IF(139=$X)?Yes:" & _
                "[IF($X=139(1) seventh proviso)?Yes" & _
                ":]" & _
                "]:]]]" & _
                ":]"
    ''' <summary>
    ''' Comma-separated display names. Some names contain commas only inside this list's separators
    ''' and contain &amp; or spaces inside names, so a split must be on the comma alone.
    ''' </summary>
    Public Const GC_RegionalSettingsAllowList = "English (United States),English (India),English (United Kingdom),English (World)"
    Public Const GC_RegionalSettingsChangeList = "English (Australia),English (British Indian Ocean Territory),English (Barbados),English (American Samoa),English (Ireland)," & _
                                "English (United Arab Emirates),English (Anguilla),English (Canada),English (British Virgin Islands),English (Bahamas)," & _
                                "English (Europe),English (Zimbabwe),English (Antigua & Barbuda),English (New Zealand),English (Vanuatu),English (Singapore)"
    Public Const GC_mw_index_of_advance_Tax_sub_table = "8.12.03.00.00.00"
    Public Const GC_mw_index_of_Self_Assessment_Tax_sub_table = "9.04.00.00.00.00"

    Public Const GC_Taxation_under_OldRegime_ColName = "Taxation_under_Old_regime"      'FY2023-24
    Public Const GC_HideCols_InvoiceOnly_2A = "ITCavailability|igstitc|centralitc|stateitc|cessitc|Remarks|Reason" 'FY2023-24

    'Maximum Number of Rows to be included in CSV Attachment in Onlineforms page
    Public Const GC_CSVAttachmentRowLimit As Short = 500
    ''' <summary>
    ''' Prefix of a data URI for base64-encoded CSV. In that scheme the encoded content follows
    ''' after a comma, which the constant does not include.
    ''' </summary>
    Public Const GC_CSVAttachment_Base64EncID = "data:text/csv;base64"
    Public Const GC_CSVAttachment_ApplicableAY As Short = 2023 'Options to attach file from csv will be enabled for the relevant AY and Form
    Public Const GC_CSVAttachment_ApplicableForms = "10B" 'Pipe separated list of FormNames..

    ''' <summary>
    ''' Pipe-enclosed pairs of the form index,category. The comma separates the index from the
    ''' category inside each pair, unlike the ^ used in GC_GSTR2A_MW_INDEX_SW_CATEGORY.
    ''' </summary>
    Public Const GC_2b_del_books_indx_catg = "|1.10.10.00.00.00,7.05.01.*.00.00|1.10.12.00.00.00,7.05.01.*.00.00|1.10.30.00.00.00,7.07.01.*.00.00|" 'For Interst,IncomefromHP and Miscellaneous Incomes
    ''' <summary>
    ''' Returns 1 when SGETSTRCS over the 2.01.* rows of SAChallan finds any text, and empty
    ''' otherwise.
    ''' </summary>
    Public Const GC_26AS_Regular_assess_details_exist = "[IF([SGETSTRCS(`JS``JS`@2.01.*.00.00.00DN1,«14»2.01.*.00.00.00,SAChallan)]=)?:1]"
    ''' <summary>
    ''' Returns 1 only for values above 1 in SAChallan 1.02.15 column 6. A value of exactly 1 gives
    ''' empty.
    ''' </summary>
    Public Const GC_26AS_SA_tax_details_exist = "[IF([MSGETVALF(SAChallan,@1.02.15.00.00.00IN6)]>1)?1:]"
    Public Const GC_MinSupported_DMExe_Version = "1.0.11"

    ''' <summary>
    ''' The two label lists hold four codes each, while the subtable and category lists below hold
    ''' two entries each. GSTR1_B2B sits in the same position as 5.05.01.*.00.00, and
    ''' GSTR1_Export_NonRecon in the same position as 5.09.06.*.00.00.
    ''' </summary>
    Public Const GC_B2BCOUNT_RTLbls = "~1104R~,~1380R~,~2108R~,~2150R~"
    Public Const GC_B2BCOUNT_inumLbls_Del = "~1152R~,~1386R~,~3122R~,~2289R~"
    Public Const GC_B2BCOUNT_Subtables = "GSTR1_B2B,GSTR1_Export_NonRecon"
    Public Const GC_B2BCOUNT_Categories = "5.05.01.*.00.00,5.09.06.*.00.00" 'FORMULA USED IN index
    Public Const GC_DefrdTaxCal = "incometaxindia.gov.in/Pages/tools/deferred-tax-calculator.aspx"
    Public Const GC_locality_ENABL_YR = "2024"
    ''' <summary>
    ''' Two tag paths joined by $%SEP$%, so splitting on that marker yields the B2CS path and the
    ''' B2CSA path.
    ''' </summary>
    Public Const GC_GSTR1_chk_tags_in_json = "<{>\<b2cs>\<{>\<typ>$%SEP$%<{>\<b2csa>\<{>\<typ>" 'Added sep to get count for B2CS and B2CSA in GSTR1
End Module
