Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3
	
	Private be As Boolean
	
	Public Sub Returnmenuname(ByVal FormName As String, ByRef mnu1 As Object)
		On Error GoTo ErrHandler
		
		
		If Trim(FormName) = "1" Then
			mnu1 = frmmain.mnuGSTR1ereturnArr
		ElseIf Trim(FormName) = "2" Then 
			mnu1 = frmmain.mnuGSTR2ereturnArr
		ElseIf Trim(FormName) = "3" Then 
			mnu1 = frmmain.mnuGSTR3ereturnArr
		ElseIf Trim(FormName) = "4" Then 
			If filemodule.ay_First_part >= 2019 And filemodule.ay_First_part <= Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", "")) Then
				mnu1 = frmmain.mnusubGSTR4Annual_Arr
			Else
				mnu1 = frmmain.mnuGSTR4ereturnArr
			End If
		ElseIf Trim(FormName) = "5" Then 
			mnu1 = frmmain.mnuGSTR5ereturnArr
		ElseIf Trim(FormName) = "6" Then 
			mnu1 = frmmain.mnuGSTR6ereturnArr
		ElseIf Trim(FormName) = "7" Then 
			mnu1 = frmmain.mnuGSTR7ereturnArr
		ElseIf UCase(Trim(FormName)) = "1A" Then 
			mnu1 = frmmain.mnuGSTR_1A_ereturnArr
			
		ElseIf UCase(Trim(FormName)) = "3B" Then 
			mnu1 = frmmain.mnuGST3B_Web
			
		ElseIf UCase(Trim(FormName)) = "1E" Then 
			mnu1 = frmmain.mnusubGstForms
			
		ElseIf UCase(Trim(FormName)) = "9" Or UCase(Trim(FormName)) = "9A" Then 
			mnu1 = frmmain.mnusubGSTR9
			
		ElseIf UCase(Trim(FormName)) = "9C" Then 
			mnu1 = frmmain.mnusubGSTR9C
			
		ElseIf UCase(Trim(FormName)) = "CMP1" Then 
			mnu1 = frmmain.mnusubcmpAprJun
			
		ElseIf UCase(Trim(FormName)) = "CMP2" Then 
			mnu1 = frmmain.mnusubcmpJulSep
			
		ElseIf UCase(Trim(FormName)) = "CMP3" Then 
			mnu1 = frmmain.mnusubcmpOctDec
			
		ElseIf UCase(Trim(FormName)) = "CMP4" Then 
			mnu1 = frmmain.mnusubcmpJanMar
			
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "Returnmenuname", False, True)
	End Sub
	Public Function GetOS_version_ProductName() As String
		On Error GoTo ErrHandler
		Return RegGetValue2(&H80000002, "SOFTWARE\Microsoft\Windows NT\CurrentVersion", "ProductName")
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "GetOS_version_ProductName", False, True)
	End Function
	Public Function isemptycheck(ByVal myDocument As Object, Optional ByVal ElementID As String = "") As Boolean
		On Error GoTo ErrHandler
		If Not isnothingcheck(myDocument, ElementID) Then
			If Trim(myDocument.GetElementByID(True, ElementID).value) = "" Then
				isemptycheck = True
			End If
		End If
		Exit Function
ErrHandler: 
		isemptycheck = True
	End Function
	Public Function isnothingcheck(ByVal myDocument As Object, Optional ByVal ElementID As String = "") As Boolean
		On Error GoTo ErrHandler
		If myDocument.GetElementByID(True, ElementID) Is Nothing Then
			isnothingcheck = True
		End If
		Exit Function
ErrHandler: 
		isnothingcheck = True
	End Function
	
	Public Function CryptRC4(ByRef sText As String, ByRef skey As String) As String
		Dim sBuff As String
		Dim bMap(0 To 255) As Byte
		Dim bKey(0 To 255) As Byte
		Dim I As Integer
		Dim J As Integer
		Dim N As Integer
		Dim bSwap As Byte
		On Error GoTo ErrHandler
		
		sBuff = ""
		For I = 0 To 255
			bMap(I) = I
			bKey(I) = Asc(Mid(skey, 1 + (I Mod Len(skey)), 1))
		Next I
		For I = 0 To 255
			J = (J + bMap(I) + bKey(I)) Mod 256
			bSwap = bMap(I)
			bMap(I) = bMap(J)
			bMap(J) = bSwap
		Next I
		I = 0
		J = 0
		
		For N = 1 To Len(sText)
			I = (I + 1) Mod 256
			J = (J + bMap(I)) Mod 256
			bSwap = bMap(I)
			bMap(I) = bMap(J)
			bMap(J) = bSwap
			
			sBuff = sBuff & Chr(pvCryptXor(bMap((bMap(I) + bMap(J)) Mod 256), Asc(Mid(sText, N, 1))))
		Next N
		CryptRC4 = sBuff
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "CryptRC4", False, True)
	End Function
	
	Private Function pvCryptXor(ByVal lI As Integer, ByVal lJ As Integer) As Integer
		On Error GoTo ErrHandler
		If lI = lJ Then
			pvCryptXor = lJ
		Else
			pvCryptXor = lI Xor lJ
		End If
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "pvCryptXor", False, True)
	End Function
	Public Function ToHexDump(ByRef sText As String) As String
		Dim I As Integer
		Dim sBuff As String
		On Error GoTo ErrHandler
		sBuff = ""
		For I = 1 To Len(sText)
			sBuff = sBuff & Right("0" & Hex(Asc(Mid(sText, I, 1))), 2)
		Next I
		ToHexDump = sBuff
		Exit Function
ErrHandler: 
		
		msglog(Err.Description & Space(TokenStatistics) & "ToHexDump", False, True)
	End Function
	
	Public Function FromHexDump(ByRef sText As String) As String
		Dim I As Integer
		Dim sBuff As String
		On Error GoTo ErrHandler
		sBuff = ""
		For I = 1 To Len(sText) Step 2
			sBuff = sBuff & Chr(CInt("&H" & Mid(sText, I, 2)))
		Next I
		FromHexDump = sBuff
		Exit Function
ErrHandler: 
		
		msglog(Err.Description & Space(TokenStatistics) & "FromHexDump", False, True)
	End Function
	
	Public Sub encrypt_pw_in_file(Optional ByRef ver_con_save As Byte = 0)
		On Error GoTo ErrHandler
		Dim ch_pw As String
		
		If GST_Software = eGST_Software.eIndirectTax Then
			ch_pw = frmmain.msfg1.TextMatrix(1, 17)
			
			If Trim(ch_pw) <> "" Then
				frmmain.msfg1.TextMatrix(1, 17) = password_encryption(ch_pw, 0)
				
				ver_con_save = 1
			End If
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "encrypt_pw_in_file", False, True)
	End Sub
	
	Public Function password_encryption(ByRef password As String, ByRef enc0_dec1 As Byte) As String
		Dim gc_pw_enc_key As String
		On Error GoTo ErrHandler
		password_encryption = ""
		If Trim(password) = "" Then
			Exit Function
		End If
		
		If enc0_dec1 = 0 Then
			password_encryption = ToHexDump(CryptRC4(password, GetGlobalConstantValue("GC_password_enc_key", "")))
		ElseIf enc0_dec1 = 1 Then 
			gc_pw_enc_key = FromHexDump(password)
			
			password_encryption = CryptRC4(gc_pw_enc_key, GetGlobalConstantValue("GC_password_enc_key", ""))
		End If
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "password_encryption", False, True)
	End Function
	Public Function get_password_from_db(ByRef rs As ADODB.Recordset, ByVal primarycolvalue As String, Optional ByRef got_error As Boolean = False) As String
		On Error GoTo ErrHandler
		Dim tablename As String
		Dim ColumnName As String
		tablename = ""
		ColumnName = ""
		
		get_password_from_db = ""
		
		If GST_Software = eGST_Software.eIndirectTax Then
			tablename = "static_MIS"
			ColumnName = "pass_word"
		ElseIf GST_Software = eGST_Software.eDirectTax Then 
			tablename = "LoginDetails"
			ColumnName = "password"
		End If
		
		If Not IsDBNull(rs.Fields("password_enc").Value) Then
			get_password_from_db = password_encryption((rs.Fields("password_enc").Value), 1)
			Exit Function
			
		ElseIf Not IsDBNull(rs.Fields(ColumnName).Value) Then 
			If Trim(rs.Fields(ColumnName).Value) <> "" Then
				
				get_password_from_db = rs.Fields(ColumnName).Value
				rs.Fields("password_enc").Value = password_encryption(rs.Fields(ColumnName).Value, 0)
				If Trim("" & rs.Fields("password_enc").Value) <> "" Then rs.Fields(ColumnName).Value = ""
				rs.Update()
				If Not (DatabaseType And 1) = 1 Then
					SaveMisUpdationINUpdationLog(tablename, Trim(Replace(primarycolvalue, " ", "")), "UPDATE", ColumnName & "|password_enc", False, False)
				End If
			End If
		End If
		
		Exit Function
ErrHandler: 
		If got_error = False And InStr(1, Err.Description, "Item cannot be found in the collection corresponding to the requested name or ordinal", CompareMethod.Text) > 0 Then
			msglog(Err.Description & Space(TokenStatistics) & "get_password_from_db", False, True)
			frmmain.mnuToolsOthers_Click(menu_index(MDIItax.mnuToolsOthers, "UPDATMIS"), True)
			got_error = True
		Else
			msglog(Err.Description & Space(TokenStatistics) & "get_password_from_db", False, True)
		End If
	End Function
	Public Sub set_ADvanceTaxAYLst(ByRef cmbastyear As System.Windows.Forms.ComboBox, Optional ByVal get_ay As Boolean = False, Optional ByRef req_ay As String = "")
		Dim Ass_Year_min As Integer
		Dim Tdy As Date
		On Error GoTo ErrHandler
		Tdy = Today
		If get_ay = False Then
			cmbastyear.Items.Clear()
			cmbastyear.ResetText()
		End If
		Ass_Year_min = CInt(Val(Mid("2024-2025", 1, 4)))
		
		If Tdy >= "1-apr-" & Ass_Year_min Then
			If Tdy > "31-mar-" & Mid("2024-2025", 6, 4) Then
				'this block is done so that user can see the previous FY data in October 2017 then onwards the previous check 30 sep 2017 is changed
				If get_ay = False Then
					cmbastyear.Items.Add(Ass_Year_min + 1 & "-" & Ass_Year_min + 2)
					cmbastyear.Text = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
				Else
					req_ay = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
				End If
			ElseIf Tdy >= "1 - apr -" & Year(Tdy) And Tdy <= "5 - apr -" & Year(Tdy) Then 
				'before 5 april 2023 user is not able to see the latest FY data so we need this check
				If get_ay = False Then
					cmbastyear.Items.Add(Year(Tdy) & "-" & CStr(Year(Tdy)) + 1)
					cmbastyear.Text = Year(Tdy) & "-" & CStr(Year(Tdy)) + 1
				Else
					req_ay = Year(Tdy) & "-" & CStr(Year(Tdy)) + 1
				End If
				
			Else
				If get_ay = False Then
					cmbastyear.Items.Add(Ass_Year_min + 1 & "-" & Ass_Year_min + 2)
					cmbastyear.Text = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
				Else
					req_ay = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
				End If
				
			End If
		Else
			If get_ay = False Then
				cmbastyear.Items.Add(Ass_Year_min + 1 & "-" & Ass_Year_min + 2)
				cmbastyear.Text = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
			Else
				req_ay = Ass_Year_min + 1 & "-" & Ass_Year_min + 2
			End If
		End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "set_ADvanceTaxAYLst", False, True)
	End Sub
	
End Module
