' Maintains the trial-balance grids: it tags stock ledgers with reserve-name arguments, edits each
' row's argument string in column 21 (entries shaped "#ID$value|"), converts between group index
' prefixes and natures, and upgrades grids saved by older builds. FillStockArg finds the ledger
' index in column 11 of each stock reserve row (reserve name in column 19), then tags every row
' under those indexes through UpdateTBarg. versionConversionForTB reads the build number after the
' last "/" of the batch history and applies each rename or new default ledger whose threshold that
' build is below. Every routine traps errors, logs them through msglog with its own name, and
' leaves early.
Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Only rows from 8 down are searched for the reserve rows. RowSt..Rowed is the range that gets
	''' tagged. With afterxlimport, any imported name that already carries the "(reserve)" suffix is
	''' stripped first, so the suffix is not doubled.
	''' </summary>
	Public Sub FillStockArg(ByRef msfgtempGrd As AxwingridCAERPV1.Axwingrid, ByVal RowSt As Integer, ByVal Rowed As Integer, Optional ByVal afterxlimport As Boolean = False)
		On Error GoTo L0
		Dim i As Integer
		Dim Found As Boolean
		Dim OpStkLdgr As String
		Dim ClStkLdgr As String
		Dim OpStkManLdgr As String
		Dim ClStkManLdgr As String
		Dim StkLdgr As String
		Dim Flag As String
		Dim srcStr As String
		
		
		srcStr = ""
		OpStkLdgr = ""
		ClStkLdgr = ""
		OpStkManLdgr = ""
		ClStkManLdgr = ""
		
		' Each index gets a trailing "." so that prefix tests match whole segments. If a reserve
		' name appears on several rows, the last one wins.
		For i = 8 To msfgtempGrd.Rows - 1
			If UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) = UCase(Trim(sOpStkresName)) Then
				OpStkLdgr = Trim(msfgtempGrd.TextMatrix(i, 11))
				OpStkLdgr = OpStkLdgr & "."
			ElseIf UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) = UCase(Trim(sClStkResName)) Then 
				ClStkLdgr = Trim(msfgtempGrd.TextMatrix(i, 11))
				ClStkLdgr = ClStkLdgr & "."
            ElseIf UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) = UCase(Trim(sOpStkManuACresName)) Then 
                OpStkManLdgr = Trim(msfgtempGrd.TextMatrix(i, 11))
                OpStkManLdgr = OpStkManLdgr & "."
            ElseIf UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) = UCase(Trim(sClStkManuACResName)) Then 
                ClStkManLdgr = Trim(msfgtempGrd.TextMatrix(i, 11))
                ClStkManLdgr = ClStkManLdgr & "."
			ElseIf UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) = UCase(Trim(sStkResName)) Then 
				StkLdgr = Trim(msfgtempGrd.TextMatrix(i, 11))
				StkLdgr = StkLdgr & "."
			End If
		Next 
		
		'changing reserve name
		For i = RowSt To Rowed
			'find out adjastment required
			Found = False
			' A row belongs to a reserve when its index plus "." starts with the reserve index
			' plus ".". For example, "6.4.2." matches "6.4.", but "6.41." does not. The first
			' matching branch wins, in the order opening stock, closing stock, manufacturing
			' opening, manufacturing closing, stock.
			If InStr(1, Trim(msfgtempGrd.TextMatrix(i, 11)) & ".", OpStkLdgr, CompareMethod.Binary) = 1 And OpStkLdgr <> "" Then
				Flag = Trim(sOpStkresName)
				Found = True
			ElseIf InStr(1, Trim(msfgtempGrd.TextMatrix(i, 11)) & ".", ClStkLdgr, CompareMethod.Binary) = 1 And ClStkLdgr <> "" Then 
				Flag = Trim(sClStkResName)
				Found = True
            ElseIf InStr(1, Trim(msfgtempGrd.TextMatrix(i, 11)) & ".", OpStkManLdgr, CompareMethod.Binary) = 1 And OpStkManLdgr <> "" Then
                Flag = Trim(sOpStkManuACresName)
                Found = True
            ElseIf InStr(1, Trim(msfgtempGrd.TextMatrix(i, 11)) & ".", ClStkManLdgr, CompareMethod.Binary) = 1 And ClStkManLdgr <> "" Then
                Flag = Trim(sClStkManuACResName)
                Found = True
            ElseIf InStr(1, Trim(msfgtempGrd.TextMatrix(i, 11)) & ".", StkLdgr, CompareMethod.Binary) = 1 And StkLdgr <> "" Then
                Flag = Trim(sStkResName)
                Found = True
            End If
			
			If Found = True Then
				' This skips the reserve row itself, whose own column 19 equals Flag.
				If UCase(Flag) <> UCase(Trim(msfgtempGrd.TextMatrix(i, 19))) Then
                    If afterxlimport = True Then
                        ' The suffix counts only when it ends the name. The second test is needed
                        ' because InStrRev returns 0 when the suffix is absent, and 0 also equals
                        ' the computed position when the name is exactly one character shorter
                        ' than the suffix.
                        If InStrRev(msfgtempGrd.TextMatrix(i, 4), "(" & Flag & ")", , CompareMethod.Text) = Len(msfgtempGrd.TextMatrix(i, 4)) - Len("(" & Flag & ")") + 1 And _
                        InStrRev(msfgtempGrd.TextMatrix(i, 4), "(" & Flag & ")", , CompareMethod.Text) > 0 Then
                            ' For example, "Raw Material (Opening Stock)" becomes "Raw Material",
                            ' and column 6 is rebuilt as column 3 & column 4.
                            msfgtempGrd.TextMatrix(i, 4) = Trim(Mid(msfgtempGrd.TextMatrix(i, 4), 1, Len(msfgtempGrd.TextMatrix(i, 4)) - Len("(" & Flag & ")")))
                            msfgtempGrd.TextMatrix(i, 6) = msfgtempGrd.TextMatrix(i, 3) & msfgtempGrd.TextMatrix(i, 4)
                        End If
                    End If
                    ' Passing addFlag True replaces any earlier ALTNAME and ALLOWCUT entries
                    ' rather than adding a second copy.
                    UpdateTBarg(msfgtempGrd, i, "ALTNAME", True, Trim(msfgtempGrd.TextMatrix(i, 4)) & " (" & Flag & ")")
                    UpdateTBarg(msfgtempGrd, i, "ALLOWCUT", True, "NO")
				End If
			End If
		Next 
		Exit Sub
L0: 
		msglog((Err.Description & Space(10) & "FillStockArg"), False, True)
	End Sub
	
	''' <summary>
	''' An existing "#argID$oldvalue|" entry in column 21 is removed first, matched
	''' case-insensitively, first occurrence only. When addFlag is True, the new entry is appended
	''' at the end. For example, "#ALLOWCUT$YES|#X$1|" with ALLOWCUT and NO becomes
	''' "#X$1|#ALLOWCUT$NO|". With addFlag False the call only deletes.
	''' </summary>
	Public Sub UpdateTBarg(ByRef msfgtempGrd As AxwingridCAERPV1.Axwingrid, ByVal iRow As Integer, ByVal argID As String, Optional ByRef addFlag As Boolean = False, Optional ByVal newval As String = "")
		On Error GoTo L0
		If InStr(1, Trim(msfgtempGrd.TextMatrix(iRow, 21)), "#" & argID & "$", VB.CompareMethod.Text) > 0 Then
            msfgtempGrd.TextMatrix(iRow, 21) = Replace(msfgtempGrd.TextMatrix(iRow, 21), "#" & argID & "$" & getArgColVal(argID, Trim(msfgtempGrd.TextMatrix(iRow, 21))) & "|", "", 1, , VB.CompareMethod.Text)
		End If
		If addFlag = True Then
            msfgtempGrd.TextMatrix(iRow, 21) = msfgtempGrd.TextMatrix(iRow, 21) & "#" & argID & "$" & newval & "|"
		End If
		Exit Sub
L0: 
		msglog((Err.Description & Space(10) & "UpdateTBarg"), False, True)
	End Sub
	
	''' <summary>
	''' The nature comes from the index segment before the first dot. "4.2.7" gives "4", which gives
	''' "L". An index without a dot is used whole after Trim. Any first segment other than 3 to 6
	''' returns "".
	''' </summary>
	Private Function getGrpNature(ByVal Index As String) As String
		getGrpNature = ""
		On Error GoTo L0
		Dim dot As String
		If InStr(1, Index, ".", CompareMethod.Binary) > 0 Then
			dot = Mid(Index, 1, InStr(1, Index, ".", CompareMethod.Binary) - 1)
		Else
			dot = Trim(Index)
		End If
		
		Select Case dot
			Case "3"
				getGrpNature = "A"
			Case "4"
				getGrpNature = "L"
			Case "5"
				getGrpNature = "I"
			Case "6"
				getGrpNature = "E"
		End Select
		
		
		Exit Function
L0: 
		msglog((Err.Description & Space(10) & "getGrpNature"), False, True)
	End Function
	
	''' <summary>
	''' This works on MSFgTrialBal. Delete clears columns 22 and 27 and removes the AffectGRP entry,
	''' matched case-sensitively. Otherwise the AffectGRP value is taken from mapping column 3, but
	''' only when mapping nature column 5 is "I" or "E". A blank result removes any AffectGRP entry
	''' already present.
	''' </summary>
	Private Sub delete_put_Final_ac_links(ByRef Tbrow As Integer, ByRef delete As Boolean, Optional ByRef MapRow As Integer = 0)
		On Error GoTo L0
		Dim srcStr As String
		If delete Then
            MSFgTrialBal.TextMatrix(Tbrow, 22) = ""
            MSFgTrialBal.TextMatrix(Tbrow, 27) = ""
            MSFgTrialBal.TextMatrix(Tbrow, 21) = Replace(MSFgTrialBal.TextMatrix(Tbrow, 21), "#" & AffectGRP & "$" & getArgColVal(AffectGRP, MSFgTrialBal.TextMatrix(Tbrow, 21)) & "|", "", 1)
        Else
            If MsfgMappingRes.TextMatrix(MapRow, 5) = "I" Or MsfgMappingRes.TextMatrix(MapRow, 5) = "E" Then
                srcStr = getArgColVal(AffectGRP, MsfgMappingRes.TextMatrix(MapRow, 3))
            End If
            
		
		'Following handling of blank so as to remove affectgrp in case blank.
		If srcStr <> "" Then 
           AddToArgCol(AffectGRP, srcStr, MSFgTrialBal, Tbrow, 21, False)
            Else
                ' This is a plain substring check for AffectGRP anywhere in column 21,
                ' case-insensitive, before the exact entry is removed.
                If InStr(1, MSFgTrialBal.TextMatrix(Tbrow, 21), AffectGRP, VB.CompareMethod.Text) > 0 Then
                    srcStr = getArgColVal(AffectGRP, MSFgTrialBal.TextMatrix(Tbrow, 21))
                    MSFgTrialBal.TextMatrix(Tbrow, 21) = Replace(MSFgTrialBal.TextMatrix(Tbrow, 21), "#" & AffectGRP & "$" & srcStr & "|", "", 1, , VB.CompareMethod.Text)
                End If
		End If
        End If
        Exit Sub
L0: 
        msglog((Err.Description & Space(10) & "delete_put_Final_ac_links"), False, True)
	End Sub
	''' <summary>
	''' Returns True when the total row found by getTotalRowTB has text in column 1 or column 2, the
	''' previous-year Dr and Cr columns. A grid with 8 or fewer rows, or an error, leaves the
	''' default False.
	''' </summary>
	Private Function prevYrFigExist(ByRef msfGrid As Axwingrid) As Boolean
        On Error GoTo L0
        Dim i As Integer
        If msfGrid.Rows > 8 Then
            i = getTotalRowTB(msfGrid)
            If msfGrid.TextMatrix(i, 1) <> "" Or msfGrid.TextMatrix(i, 2) <> "" Then
                Return True
            End If
        End If
        Exit Function
L0:
        msglog((Err.Description & Space(10) & "prevYrFigExist"), False, True)
    End Function
    Private Sub load_msfgDefaultTbt()
        On Error GoTo L0
        Dim str(39) As String
        ' Filtering runs only when FileReadWrite reports success, so a failed read leaves
        ' msfgDefaultTbt unfiltered.
        If FileReadWrite(curdir1 & "\trialBal\Defaulttbt.txt", True, 39, "", "RA", str, "", Me.msfgDefaultTbt, "", "", False, False, "load_msfgDefaultTbt", False, Nothing) = True Then
            'filter row for its applicable status and ay.
            FilterRulesgridBasedOnAY(msfgDefaultTbt, 0, msfgDefaultTbt.Rows - 1)
            removeNonApplicableRows("", getCurBStype(), msfgDefaultTbt)
        End If
        Exit Sub
L0:
        msglog((Err.Description & Space(10) & "load_msfgDefaultTbt"), False, True)
    End Sub
    Private Sub copyColumns(ByRef msfgDest As Axwingrid, ByRef DestRow As Integer, ByRef MsfgSource As Axwingrid, ByRef srourceRow As Integer)
        On Error GoTo L0
        Dim i As Integer
        ' The column count comes from MSFgTrialBal, not from either argument grid, so both grids
        ' need at least that many columns. Otherwise the out-of-range column raises an error,
        ' which is logged, and the copy stops partway.
        For i = 0 To MSFgTrialBal.Cols - 1
            msfgDest.TextMatrix(DestRow, i) = MsfgSource.TextMatrix(srourceRow, i)
        Next
        Exit Sub
L0:
        msglog((Err.Description & Space(10) & "copyColumns"), False, True)
    End Sub
    ''' <summary>
    ''' This is the inverse of getGrpNature. Input is trimmed and upper-cased, so " l" gives "4".
    ''' Unknown natures give "".
    ''' </summary>
    Private Function getIndexForHead(ByRef nature As String) As String
        getIndexForHead = ""
        On Error GoTo L0
        Dim st As String
        st = UCase(Trim(nature))
        Select Case st
            Case "A" : Return "3"
            Case "L" : Return "4"
            Case "I" : Return "5"
            Case "E" : Return "6"
        End Select
        Exit Function
L0:
        msglog((Err.Description & Space(10) & "getIndexForHead"), False, True)
    End Function
    ''' <summary>
    ''' Each step compares the build number against its threshold independently, so an old file
    ''' passes through every step that applies to it. The number is Val of the text after the last
    ''' "/". For "a/b/1150" that is 1150, which with ay_First_part 2020 triggers only the sub-ledger
    ''' step. Without any "/", the whole string is read.
    ''' </summary>
    Private Sub versionConversionForTB(ByVal batchHistory As String, ByVal importHistory As String)
        On Error GoTo L0
        Dim i As Integer
        ' Default mapping is built first when frmmain.msfg1 cell (5,9) is blank.
        If frmmain.msfg1.TextMatrix(5, 9) = "" Then DefaultMaping()
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 484 Then
            MSFgTrialBal.TextMatrix(0, 1) = "Previous Year (Dr)"
            MSFgTrialBal.TextMatrix(0, 2) = "Previous Year (Cr)"
        End If
        ' For 2016 builds below 712 that are not manual TBs: SpecialRowsYRCH runs only when the
        ' "9.1" row's column 9 equals its column 2 plus CalcInterestIndexTot, and previous-year
        ' figures exist.
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 712 And ay_First_part = 2016 Then
            If frmmain.msfg1.TextMatrix(1, 15) <> "#MANUALTB$YES|" Then
                If Val(Me.GetNegetiveAmt(Me.MSFgTrialBal.TextMatrix(Me.getrownum("9.1", 11, Me.MSFgTrialBal, 1), 9), True)) = Val(Me.GetNegetiveAmt(Me.MSFgTrialBal.TextMatrix(Me.getrownum("9.1", 11, Me.MSFgTrialBal, 1), 2), True)) + CalcInterestIndexTot() Then
                    If Me.prevYrFigExist(Me.MSFgTrialBal) Then
                        Me.SpecialRowsYRCH(False, True)
                    End If
                End If
            End If
        End If
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1020 Then
            ' Horizontal layouts only: the opening and closing stock rows are renamed to the
            ' trading-account names, and column 6 is kept equal to column 3 & column 4. The
            ' manufacturing-account stock ledgers are then created.
            If Not IsTBvertical() Then
                i = GetRowWithReservename(sOpStkresName, -1, False)
                If Not i = -1 Then
                    Me.MSFgTrialBal.TextMatrix(i, 4) = sOpStkTradACresName
                    Me.MSFgTrialBal.TextMatrix(i, 6) = Me.MSFgTrialBal.TextMatrix(i, 3) & sOpStkTradACresName
                End If
                i = GetRowWithReservename(sClStkResName, -1, False)
                If Not i = -1 Then
                    Me.MSFgTrialBal.TextMatrix(i, 4) = sClStkTradACResName
                    Me.MSFgTrialBal.TextMatrix(i, 6) = Me.MSFgTrialBal.TextMatrix(i, 3) & sClStkTradACResName
                End If
                createDefaultGroupLedger(sOpStkManuACresName, False, False)
                createDefaultGroupLedger(sClStkManuACResName, False, False)

            End If
        End If
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1020 And ay_First_part = 2019 Then 'fixed Assets renamed as PPE
            ' For vertical 2019 files, the fixed-asset reserve row takes the PPE name in columns
            ' 4, 6 and 27.
            If IsTBvertical() Then
                i = GetRowWithReservename(sFxdAsstResName, -1, False)
                If Not i = -1 Then
                    Me.MSFgTrialBal.TextMatrix(i, 4) = sPropPlantEquipResName
                    Me.MSFgTrialBal.TextMatrix(i, 6) = Me.MSFgTrialBal.TextMatrix(i, 3) & sPropPlantEquipResName
                    Me.MSFgTrialBal.TextMatrix(i, 27) = sPropPlantEquipResName
                End If
            End If
        End If
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1070 And ay_First_part = 2020 Then
            If IsTBvertical() Then
                createDefaultGroupLedger(sPurchasesOfStkInTradResName, False, False)
            End If
        End If
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1152 And ay_First_part = 2020 Then
            If IsTBvertical() Then
                ' For the sundry debtor and creditor groups, any GRPBEHAVELIKESUBLEDGER entry not
                ' already YES is removed and then re-appended as YES. This leaves one entry per
                ' row.
                Dim affectgrpV As String
                i = GetRowWithReservename(sSundryDebtorsResName, -1, False)
                If Not i = -1 Then
                    affectgrpV = getArgColVal(GRPBEHAVELIKESUBLEDGER, MSFgTrialBal.TextMatrix(i, 21))
                    If UCase(affectgrpV) <> "YES" Then
                        MSFgTrialBal.TextMatrix(i, 21) = Replace(MSFgTrialBal.TextMatrix(i, 21), "#" & GRPBEHAVELIKESUBLEDGER & "$" & affectgrpV & "|", "", 1, , CompareMethod.Binary)
                        MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#" & GRPBEHAVELIKESUBLEDGER & "$" & "YES|"
                    End If
                End If
                affectgrpV = ""
                i = GetRowWithReservename(sSundryCreditorsResName, -1, False)
                If Not i = -1 Then
                    affectgrpV = getArgColVal(GRPBEHAVELIKESUBLEDGER, MSFgTrialBal.TextMatrix(i, 21))
                    If UCase(affectgrpV) <> "YES" Then
                        MSFgTrialBal.TextMatrix(i, 21) = Replace(MSFgTrialBal.TextMatrix(i, 21), "#" & GRPBEHAVELIKESUBLEDGER & "$" & affectgrpV & "|", "", 1, , CompareMethod.Binary)
                        MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#" & GRPBEHAVELIKESUBLEDGER & "$" & "YES|"
                    End If

                End If
            End If
        End If

        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1165 And ay_First_part = 2021 Then
            If IsTBvertical() Then
                Me.MoveTradePayables_ToOtherPayables(Me.MSFgTrialBal, True, "")
            End If
        End If
        ' Builds 1165 to 1173 for 2021 only: the PropPlantEquipIntangibleAsset account, searched
        ' among L and A natures, is renamed to the PPE reserve name.
        If Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) >= 1165 And Val(Mid(batchHistory, InStrRev(batchHistory, "/") + 1)) < 1174 And ay_First_part = 2021 Then
            i = GetAcountRow(Me.MSFgTrialBal, PropPlantEquipIntangibleAsset, "L,A", "", False, False)
            If Not i = -1 Then
                Me.MSFgTrialBal.TextMatrix(i, 4) = sPropPlantEquipResName
                Me.MSFgTrialBal.TextMatrix(i, 6) = Me.MSFgTrialBal.TextMatrix(i, 3) & Me.MSFgTrialBal.TextMatrix(i, 4)
                Me.MSFgTrialBal.TextMatrix(i, 27) = sPropPlantEquipResName
            End If
        End If
        Exit Sub
L0:
        msglog((Err.Description & Space(10) & "versionConversionForTB"), False, True)
    End Sub
	
End Class
