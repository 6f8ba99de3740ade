' Builds an XML export request for the accounting server according to a requirement keyword, sends
' it with RequestXML and returns the raw response text. The company name comes from grid cell
' (1,15), and the reporting period comes from the first four characters of frmmain.txtname(2)
' unless the caller passes explicit dates in strArg. The connection values are split out of grid
' cell (1,20). After a MASTER request, a response naming a different current company sets the
' shared flag IsgrpComp and appends that company to cell (1,15), so the grid cell and the flag
' carry state between calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Realated to Trade"
	
	''' <summary>
	''' requirement picks the request and is matched case-insensitively. reservedname_col and
	''' namecol are used only in the LEDGER case, where they are passed to talyCurName. strArg is
	''' read through getArgColVal for the keys ShowTransact, FRMDT, TODT, GrpName and LedName. An
	''' unrecognised requirement leaves TlyCatch empty, and that empty request is still sent.
	''' </summary>
	Private Function TlyRead(ByRef requirement As String, Optional ByRef reservedname_col As Integer = 0, Optional ByRef namecol As Integer = 0, Optional ByRef strArg As String = "") As String
		' Any runtime error jumps to err, which logs it and returns whatever Tlyresponse held at
		' that point; that is an empty value if the failure came before the request was sent.
		On Error GoTo err
		Dim TlyCatch As String
		Dim prg As String
		Dim Tlyresponse As String
		Dim prg_rec As String
        Dim sSVCC As String
        Dim sSVCE As String
		
		TlyCatch = ""
		' Cell (1,15) can hold several company names joined by <SEPG>, because this function
		' appends to it further down. Only the first name is used for the request: for "A<SEPG>B",
		' InStr returns 2 and Mid keeps "A".
		sSVCC = frmmain.msfg1.TextMatrix(1, 15)
		If InStr(1, sSVCC, "<SEPG>", CompareMethod.Text) > 0 Then sSVCC = Mid(sSVCC, 1, InStr(1, sSVCC, "<SEPG>", CompareMethod.Binary) - 1)
		' The name is placed inside XML elements, so it is converted in "normal to xml" mode here;
		' the reverse mode is applied to the name read back from the response before it is stored
		' in the grid.
		sSVCC = Replace_str(sSVCC, "normal to xml", True) '27.10.08
		' Requirements are compared in upper case, so "trialbal" and "TrialBal" reach the same
		' branch. The child-company key contains a space, "GETCHILD COMPANY".
		Select Case UCase(requirement)
			Case "COMPANYLIST"
                ' The company list request carries no company or period, so sSVCC is unused in
                ' this branch.
                TlyCatch = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY>"
                TlyCatch = TlyCatch & "<EXPORTDATA><REQUESTDESC><REPORTNAME>List of Companies</REPORTNAME><STATICVARIABLES>"
                TlyCatch = TlyCatch & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></REQUESTDESC>"
                TlyCatch = TlyCatch & "</EXPORTDATA></BODY></ENVELOPE>"
			Case "TRIALBAL"
                TlyCatch = "<!--THIS WILL FETCH TRIAL BALANCE DETAILS PROGRAMMATICALLY-->"
                TlyCatch = TlyCatch & "<!--WHICH IS EQUIVALENT TO USING THE FOLLOWING OPTION MANUALLY IN TALLY-->"
                TlyCatch = TlyCatch & "<!--OPTION:-->"
                TlyCatch = TlyCatch & "<!--Gateway of Tally @Display @Trial Balance @Alt+F1-->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA>"
				TlyCatch = TlyCatch & "<REQUESTDESC><!--Specify the Report Name here-->"
				TlyCatch = TlyCatch & "<REPORTNAME>Trial Balance</REPORTNAME>"
				TlyCatch = TlyCatch & "<STATICVARIABLES><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>"
				TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
				' ShowTransact is upper-cased before comparing, so any casing of "yes" adds the
				' show-transactions flag.
				If UCase(getArgColVal("ShowTransact", strArg)) = "YES" Then
					TlyCatch = TlyCatch & "<DSPSHOWTRANS>YES</DSPSHOWTRANS>"
				End If
				' The period is April 1 of the previous year through March 31 of the year taken
				' from txtname(2). For text starting "2024", Val gives 2024, producing 20230401 to
				' 20240331. If the text is empty or not numeric, Val gives 0 and the dates become
				' -10401 and 00331.
				TlyCatch = TlyCatch & "<!--Specify the Period here-->" & "<SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>" & "<SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>" & "<!--This will fetch detailed TB-->"
				TlyCatch = TlyCatch & "<EXPLODEALLLEVELS>YES</EXPLODEALLLEVELS>" & "<EXPLODEFLAG>YES</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>"
				TlyCatch = TlyCatch & "</STATICVARIABLES>"
				TlyCatch = TlyCatch & "</REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
			Case "MASTER"
                TlyCatch = "<!--XML Tags to fetch Master Data from Tally-->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><REPORTNAME>List of Accounts</REPORTNAME><STATICVARIABLES>"
				TlyCatch = TlyCatch & "<SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>"
				TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
				TlyCatch = TlyCatch & "<!--Specify the Period here-->" & "<SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>" & "<SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
				TlyCatch = TlyCatch & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><!--Other possible values for SVEXPORTFORMAT tag are given below-->"
                TlyCatch = TlyCatch & "<!--$$SysName:HTML--><!--$$SysName:SDF--></STATICVARIABLES></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
			Case "MASTERGROUP"
                ' This branch uses an inline collection definition instead of a named report, and
                ' only the listed group fields are fetched. The From and To dates carry
                ' TYPE="Date" attributes and always use the derived financial year.
                TlyCatch = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>TestLedgerList</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> <!-- * Supports only xml format --><SVFROMDATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE><SVTODATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME='TestLedgerList' ISMODIFY='NO'><TYPE>Group</TYPE ><FETCH>Name,IsSubLedger,AffectsGrossProfit,IsRevenue,IsDeemedPositive,Parent</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Case "MASTERLEDGER"
                ' Same collection form as MASTERGROUP but with its own collection ID and the
                ' Ledger type, fetching opening balance, closing values and parent.
                TlyCatch = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>TestLedgerList2</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> <!-- * Supports only xml format --><SVFROMDATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE><SVTODATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME='TestLedgerList2' ISMODIFY='NO'><TYPE>Ledger</TYPE ><FETCH>Name,OpeningBalance,LEDGERCLOSINGVALUES.LIST,Parent</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
			Case "GRPSUMMARY"
                TlyCatch = "<!--This XML document contains tags to fetch Group Summary from Tally-->"
                TlyCatch = TlyCatch & "<!--It is equivalent to using the following option in Tally Software manually-->"
                TlyCatch = TlyCatch & "<!--Option: Gateway of Tally @Display @Account Books @Group Summary  -->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES>"
				TlyCatch = TlyCatch & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>"
				TlyCatch = TlyCatch & "<SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>"
                TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
                TlyCatch = TlyCatch & "<!--Specify the Period here-->"
                ' An FRMDT value in strArg replaces the derived start date and is inserted as
                ' given, with no format check or XML conversion. An empty result falls back to the
                ' financial-year default. TODT below follows the same rule for the end date.
                If getArgColVal("FRMDT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
				Else
					TlyCatch = TlyCatch & "<SVFROMDATE>" & getArgColVal("FRMDT", strArg) & "</SVFROMDATE>"
				End If
				If getArgColVal("TODT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
				Else
					TlyCatch = TlyCatch & "<SVTODATE>" & getArgColVal("TODT", strArg) & "</SVTODATE>"
				End If
                TlyCatch = TlyCatch & "<EXPLODEALLLEVELS>YES</EXPLODEALLLEVELS>" & "<EXPLODEFLAG>YES</EXPLODEFLAG>"
                TlyCatch = TlyCatch & "<!--Specify the GroupName here-->"
                ' GrpName is converted for XML before insertion; if it is absent, the GROUPNAME
                ' element is sent empty.
                TlyCatch = TlyCatch & "<GROUPNAME>" & Replace_str(getArgColVal("GrpName", strArg), "NORMAL TO XML", True) & "</GROUPNAME>"
                TlyCatch = TlyCatch & "</STATICVARIABLES>"
                TlyCatch = TlyCatch & "<!--Report Name--><REPORTNAME>Group Summary</REPORTNAME>"
                TlyCatch = TlyCatch & "</REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

			Case "LEDGER"
                TlyCatch = "<!--Objective:- To programmatically fetch Ledger Vouchers.Notes:-1) Equivalent to using the following option manually in Tally   'Gateway of Tally @Display @Account Books @Ledger'-->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY>"
                TlyCatch = TlyCatch & "<EXPORTDATA><REQUESTDESC><STATICVARIABLES><!--Specify the FROM DATE here--><SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
				' The name-style element is left out of ledger requests when IsTallyPrime is true.
				If Not IsTallyPrime Then
					TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
				End If
				' LEDGER has no FRMDT or TODT override; both dates always come from txtname(2).
				TlyCatch = TlyCatch & "<!--Specify the TO DATE here--><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY><SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
                TlyCatch = TlyCatch & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><!--Specify the LedgerName here-->"
                ' The ledger name from strArg first goes through talyCurName with the two column
                ' arguments, and only that result is converted for XML.
                TlyCatch = TlyCatch & "<LEDGERNAME>" & Replace_str(talyCurName(getArgColVal("LedName", strArg), reservedname_col, namecol), "normal to xml", True) & "</LEDGERNAME>"
				TlyCatch = TlyCatch & "<EXPLODEALLLEVELS>YES</EXPLODEALLLEVELS>" & "<EXPLODEFLAG>YES</EXPLODEFLAG>" & "</STATICVARIABLES>"
                TlyCatch = TlyCatch & "<!--Report Name--><REPORTNAME>Ledger Vouchers</REPORTNAME>"
                TlyCatch = TlyCatch & "</REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

			Case "MASTERINVENTORY"
				TlyCatch = "<!--XML Tags to fetch Master with inventory Data from Tally-->"
				TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER>"
				TlyCatch = TlyCatch & "<BODY><EXPORTDATA><REQUESTDESC><REPORTNAME>List of Accounts</REPORTNAME>"
				TlyCatch = TlyCatch & "<!--Specify the company  Name here-->"
				TlyCatch = TlyCatch & "<STATICVARIABLES><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>"
				TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
				TlyCatch = TlyCatch & "<DSPINVNAMESTYLE>$$SYSNAME:NAMEONLY</DSPINVNAMESTYLE>"
				TlyCatch = TlyCatch & "<!--Specify the Period here-->"
				If getArgColVal("FRMDT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
				Else
					TlyCatch = TlyCatch & "<SVFROMDATE>" & getArgColVal("FRMDT", strArg) & "</SVFROMDATE>"
				End If
				If getArgColVal("TODT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
				Else
					TlyCatch = TlyCatch & "<SVTODATE>" & getArgColVal("TODT", strArg) & "</SVTODATE>"
				End If
				TlyCatch = TlyCatch & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>"
				TlyCatch = TlyCatch & "<!--Other possible values for SVEXPORTFORMAT tag are given below-->"
				TlyCatch = TlyCatch & "<!--$$SysName:HTML--><!--$$SysName:SDF-->"
				' The account type is fixed to Stock Items; the comments that follow inside the
				' request list alternatives but are not read by this code.
				TlyCatch = TlyCatch & "<ACCOUNTTYPE>Stock Items</ACCOUNTTYPE><!--Other possible values for ACCOUNTTYPE tag are given below-->"
				TlyCatch = TlyCatch & "<!--All Masters, All Acctg. Masters, All Inventory Masters,All Statutory Masters--><!--Ledgers,Groups,Cost Categories,Cost Centres-->"
				TlyCatch = TlyCatch & "<!--Units,Godowns,Stock Items,Stock Groups,Stock Categories--><!--Voucher types,Currencies,Employees,Budgets & Scenarios-->"
				TlyCatch = TlyCatch & "</STATICVARIABLES></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

			Case "MASTERINVENTORYGROUP"
                TlyCatch = "<!--XML Tags to fetch Master-Group with inventory Data from Tally-->"
                ' This header reuses the collection ID TestLedgerList from MASTERGROUP, while the
                ' collection type set at the end of the branch differs.
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>TestLedgerList</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> <!-- * Supports only xml format -->"
                TlyCatch = TlyCatch & "<!--Specify the Period here-->"
                If getArgColVal("FRMDT", strArg) = "" Then
                    TlyCatch = TlyCatch & "<SVFROMDATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
                Else
                    TlyCatch = TlyCatch & "<SVFROMDATE TYPE=""Date"">" & getArgColVal("FRMDT", strArg) & "</SVFROMDATE>"
                End If
                If getArgColVal("TODT", strArg) = "" Then
                    TlyCatch = TlyCatch & "<SVTODATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
                Else
                    TlyCatch = TlyCatch & "<SVTODATE TYPE=""Date"">" & getArgColVal("TODT", strArg) & "</SVTODATE>"
                End If
                ' FETCH * asks for every field of each stock group; the company element is added
                ' after the date elements here, unlike the other collection requests.
                TlyCatch = TlyCatch & "<SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME='TestLedgerList' ISMODIFY='NO'><TYPE>STOCKGROUP</TYPE ><FETCH>*</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
			Case "MASTERINVENTORYLEDGER"
                TlyCatch = "<!--XML Tags to fetch Master-Ledger with inventory Data from Tally-->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>TestLedgerList</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> <!-- * Supports only xml format -->"
                TlyCatch = TlyCatch & "<!--Specify the Period here-->"
                If getArgColVal("FRMDT", strArg) = "" Then
                    TlyCatch = TlyCatch & "<SVFROMDATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
                Else
                    TlyCatch = TlyCatch & "<SVFROMDATE TYPE=""Date"">" & getArgColVal("FRMDT", strArg) & "</SVFROMDATE>"
                End If
                If getArgColVal("TODT", strArg) = "" Then
                    TlyCatch = TlyCatch & "<SVTODATE TYPE=""Date"">" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
                Else
                    TlyCatch = TlyCatch & "<SVTODATE TYPE=""Date"">" & getArgColVal("TODT", strArg) & "</SVTODATE>"
                End If
                ' Identical to MASTERINVENTORYGROUP except that the collection type is STOCKITEM.
                TlyCatch = TlyCatch & "<SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME='TestLedgerList' ISMODIFY='NO'><TYPE>STOCKITEM</TYPE ><FETCH>*</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
			Case "GRPSUMMARYINVENTORY"
                TlyCatch = "<!--This XML document contains tags to fetch Stock Group Summary from Tally-->"
                TlyCatch = TlyCatch & "<!--It is equivalent to using the following option in Tally Software manually-->"
                TlyCatch = TlyCatch & "<!--Option: Gateway of Tally @Display @Inventory books @Group Summary-->"
                TlyCatch = TlyCatch & "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC>"
				TlyCatch = TlyCatch & "<!--Specify the company  Name here-->"
				TlyCatch = TlyCatch & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>"
				TlyCatch = TlyCatch & "<DSPNAMESTYLE>$$SYSNAME:NAMEONLY</DSPNAMESTYLE>"
				TlyCatch = TlyCatch & "<DSPINVNAMESTYLE>$$SYSNAME:NAMEONLY</DSPINVNAMESTYLE>"
				TlyCatch = TlyCatch & "<!--Specify the Period here-->"
				If getArgColVal("FRMDT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVFROMDATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401</SVFROMDATE>"
				Else
					TlyCatch = TlyCatch & "<SVFROMDATE>" & getArgColVal("FRMDT", strArg) & "</SVFROMDATE>"
				End If
				If getArgColVal("TODT", strArg) = "" Then
					TlyCatch = TlyCatch & "<SVTODATE>" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0331</SVTODATE>"
				Else
					TlyCatch = TlyCatch & "<SVTODATE>" & getArgColVal("TODT", strArg) & "</SVTODATE>"
				End If
                TlyCatch = TlyCatch & "<!--Specify the StockGroup Name here-->"
                ' Both branches add EXPLODEALLLEVELS; the only difference is whether
                ' STOCKGROUPNAME is empty or holds the converted GrpName.
                If getArgColVal("GrpName", strArg) = "" Then
                    TlyCatch = TlyCatch & "<STOCKGROUPNAME></STOCKGROUPNAME>"
                    TlyCatch = TlyCatch & "<EXPLODEALLLEVELS>YES</EXPLODEALLLEVELS>"
                Else
                    TlyCatch = TlyCatch & "<STOCKGROUPNAME>" & Replace_str(getArgColVal("GrpName", strArg), "NORMAL TO XML", True) & "</STOCKGROUPNAME>"
                    TlyCatch = TlyCatch & "<EXPLODEALLLEVELS>YES</EXPLODEALLLEVELS>"
                End If
                TlyCatch = TlyCatch & "<EXPLODEFLAG>YES</EXPLODEFLAG></STATICVARIABLES>"
				TlyCatch = TlyCatch & "<!--Specify the Report Name here-->"
				' The report name is placed after STATICVARIABLES here, while several other
				' branches put it before.
				TlyCatch = TlyCatch & "<REPORTNAME>STOCKSUMMARY</REPORTNAME>"
				TlyCatch = TlyCatch & "</REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
			Case "GETCHILD COMPANY"
                TlyCatch = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Companies</ID></HEADER>"
                TlyCatch = TlyCatch & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Companies"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><FORMS>List of Companies</FORMS></REPORT>"
                TlyCatch = TlyCatch & "<FORM NAME=""List of Companies"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">"
                TlyCatch = TlyCatch & "<TOPPARTS>List of Companies</TOPPARTS><XMLTAG>""List of Companies""</XMLTAG></FORM>"
                TlyCatch = TlyCatch & "<PART NAME=""List of Companies"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">"
                TlyCatch = TlyCatch & "<TOPLINES>List of Companies</TOPLINES><REPEAT>List of Companies : Collection of Companies</REPEAT><SCROLLED>Vertical</SCROLLED></PART>"
                TlyCatch = TlyCatch & "<LINE NAME=""List of Companies"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><LEFTFIELDS>Name</LEFTFIELDS></LINE>"
                TlyCatch = TlyCatch & "<FIELD NAME=""Name"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><SET>$Name</SET><XMLTAG>""NAME""</XMLTAG></FIELD>"
                TlyCatch = TlyCatch & "<COLLECTION NAME=""Collection of Companies"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">"
                ' Child companies are requested for sSVCC, which is the first name in cell (1,15),
                ' not any name appended later.
                TlyCatch = TlyCatch & "<TYPE>Member List : Company</TYPE> <Childof>" & sSVCC & "</Childof></COLLECTION>"
                TlyCatch = TlyCatch & "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        End Select
			' Cell (1,20) is expected to hold three parts separated by "?". Everything up to the
			' first "?" is discarded.
			sSVCE = frmmain.msfg1.TextMatrix(1, 20)
            ' For "a?b?c", sSVCE becomes "b?c".
            sSVCE = Mid(sSVCE, InStr(1, sSVCE, "?", CompareMethod.Binary) + 1)
            ' prg takes the text up to the next "?" ("b" in the example). If no second "?" exists,
            ' InStr returns 0, Mid receives length -1 and raises an error that is handled at err.
            prg = Mid(sSVCE, 1, InStr(1, sSVCE, "?", CompareMethod.Binary) - 1)
            ' prg_rec is everything after the second "?" ("c" in the example).
            prg_rec = Mid(sSVCE, InStr(1, sSVCE, "?", CompareMethod.Binary) + 1)
            ' The request goes out with the upper-cased requirement, so RequestXML sees the same
            ' key regardless of caller casing.
            Tlyresponse = RequestXML(TlyCatch, UCase(requirement), prg_rec, prg, False)
		' A response containing the error marker is returned at once, which also skips the
		' group-company check below.
		If InStr(1, Trim(Tlyresponse), "#±ERROR±#", CompareMethod.Binary) > 0 Then TlyRead = Tlyresponse : Exit Function
		
		' The check runs only while IsgrpComp is still 0, so once it is set to 1, later MASTER
		' calls leave the grid alone.
		If IsgrpComp = 0 And UCase(requirement) = "MASTER" Then
			
			If InStr(1, Tlyresponse, "<SVCURRENTCOMPANY>", CompareMethod.Text) > 0 Then
				' The comparison is case-insensitive. A response whose current company differs
				' from the requested name marks the data as coming from a group company.
				If InStr(1, Tlyresponse, "<SVCURRENTCOMPANY>" & sSVCC & "</SVCURRENTCOMPANY>", CompareMethod.Text) = 0 Then
					IsgrpComp = 1
					' Both the stored list and the candidate are wrapped in <SEPG>, so only whole
					' names match. With a list "A<SEPG>AB", a name "A" is found, while a name "B"
					' is not found inside "AB". This prevents the same company from being appended
					' twice.
					If InStr(1, "<SEPG>" & frmmain.msfg1.TextMatrix(1, 15) & "<SEPG>", "<SEPG>" & Replace_str(GetXmlKeyVal(Tlyresponse, "SVCURRENTCOMPANY"), "xml to normal", False) & "<SEPG>", CompareMethod.Text) = 0 Then
                        ' The new name is appended after the existing ones, so the first-segment
                        ' rule used when building requests keeps sending the original company.
                        frmmain.msfg1.TextMatrix(1, 15) = frmmain.msfg1.TextMatrix(1, 15) & "<SEPG>" & Replace_str(GetXmlKeyVal(Tlyresponse, "SVCURRENTCOMPANY"), "xml to normal", False) '27.10.08
					End If
				End If
			End If
		End If
        ' The response is returned unparsed, and callers extract the values they need.
        TlyRead = Tlyresponse
        Exit Function
err: 
        ' The log entry carries the error description and the tag tlyRead, and execution then
        ' falls through to return the possibly empty Tlyresponse.
        msglog(Err.Description & Space(10) & "tlyRead", False, True)
        TlyRead = Tlyresponse
		
	End Function
#End Region
End Class
