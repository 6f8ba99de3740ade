' Checks that an encoded import request matches the current assessment year, extracts the import
' key and runs modTB.import_from_excel against the given workbook, then reports the outcome. Cell
' I1 of the INTER sheet carries an error marker between this routine and the import. Afterwards
' the workbook is either saved and left open for review or closed.
Imports AxwingridCAERPV1
Imports TelvaNix.modTB
Imports TelvaNix.filemodule
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction2
Imports TelvaNix.modFunction3

Partial Friend Class frmfbt
  Inherits System.Windows.Forms.Form

  Private Sub GST_ImportFromExcelMain(ByRef idamount As String, ByVal XlFlexImport As Boolean, ByRef xlWB As Object, Optional ByRef OverWrite As Boolean = False)
    On Error GoTo EH
    
    Dim idfybtr_TallyOnline As String, nk As String, ik As String, k As Integer
    Dim sName As String, ChapID As String, chk As Boolean = False
    Dim bAllErr As Boolean
    
    ' sName is the text between the first "«" and the first "â". On a mismatch with AssYear the
    ' routine exits, closing the workbook only when IsTallyImport is 0.
    sName = Mid$(idamount, InStr(1, idamount, "«") + 1, InStr(1, idamount, "â") - InStr(1, idamount, "«") - 1)
    If sName <> AssYear Then
      MsgWelrezo("298", "frmname | Replace", sName & "|" & AssYear, "")
      If IsTallyImport = 0 Then
        close_tempErrorXL(xlWB)
      End If
      Exit Sub
    End If
    
    nk = ""
    k = InStr(1, idamount, "»")
    Do While k > 0
      If InStr(k, idamount, "â") > 0 And InStr(k, idamount, "à") > 0 And InStr(k, idamount, "¥") > 0 Then
        nk = nk & Trim(Mid$(idamount, InStr(k, idamount, "â") + 1, InStr(k, idamount, "à") - InStr(k, idamount, "â") - 1)) & ","
      End If
      k = InStr(k + 1, idamount, "»")
    Loop
    ' If no "»" segment holds all of "â", "à" and "¥", nk stays empty and has no trailing
    ' comma to remove.
    If Len(nk) > 0 Then nk = Mid(nk, 1, Len(nk) - 1)
    
    ChapID = ""
    idfybtr_TallyOnline = Mid$(idamount, InStr(1, idamount, "â") + 1, InStr(1, idamount, "à") - InStr(1, idamount, "â") - 1)
    ' Trace: "»aâbàcd»e" becomes "aâbàcd»e", so ik is "cd»e" and then "cd".
    idamount = Mid$(idamount, InStr(1, idamount, "»") + 1)
    ik = Mid$(idamount, InStr(1, idamount, "à") + 1)
    If InStr(1, ik, "»") > 0 Then
      ik = Mid$(ik, 1, InStr(1, ik, "»") - 1)
    End If
    
    ' Cleared first so a "HASERROR" read afterwards can only come from this import.
    xlWB.Worksheets("INTER").Cells(1, 9).value = ""
    msfg1.Row = 1
    ' flgExcelImport stays 2 only during the import and is reset here and in EH.
    flgExcelImport = 2
      If IsTallyImport = 1 Then
        chk = IsIFF_TallySalesExcelImport(msfg1, "", "")
      End If
      Call modTB.import_from_excel(msfg1, txtinput, pb1, ik, lstsalaryitems, bAllErr, xlWB, OverWrite, IIf(chk, True, False))
      
      flgExcelImport = 0
      ' Because idamount is ByRef, the caller receives the text from the next "»" onward.
      If InStr(1, idamount, "»") > 0 Then
        idamount = Mid$(idamount, InStr(1, idamount, "»"))
      End If
      
      pb1.Visible = False
      ' bAllErr and the INTER marker together pick the message, and chk only matters when neither
      ' reports an error.
      If bAllErr = True Then
        If Trim(xlWB.Worksheets("INTER").Cells(1, 9).value) = "HASERROR" Then
          MsgWelrezo("2066", "", "", "")
        Else
          MsgWelrezo("2064", "", "", "")
        End If
      Else
        If Trim(xlWB.Worksheets("INTER").Cells(1, 9).value) = "HASERROR" Then
          MsgWelrezo("2065", "", "", "")
        Else
          If chk Then
            MsgWelrezo("2559", "", "", "")
          Else
            MsgWelrezo("302", "", "", "")
          End If
        End If
      End If
    
    If IsTallyImport = 0 Then
      ' When errors were found, the workbook is saved with events suppressed and left open at its
      ' first sheet.
      If errorFound_inXL = True Then
        If xlWB.Application.EnableEvents <> False Then
          xlWB.Application.EnableEvents = False
        End If
        xlWB.save
        xlWB.Application.EnableEvents = True
        xlWB.Application.DisplayAlerts = True
        xlWB.Application.ScreenUpdating = True
        xlWB.Worksheets(1).Select
      Else
        close_tempErrorXL(xlWB)
      End If
    End If
    
    Exit Sub
EH:
    ' Restores the import flag and progress bar before logging the error with this routine's name.
    flgExcelImport = 0
    pb1.Visible = False
    msglog(Err.Description & Space(10) & "GST_ImportFromExcelMain", False, True)
  End Sub
  
End Class
