' Decides, for one source row, whether a matching row in a destination table should give way to
' it, and deletes destination rows that lose. MergeMisFromSourceTodest looks the row up first by
' ASSESSEEKEY and, when nothing matches, by the module-level PrimaryKey column. The winner is the
' higher MISPriority text and, on a tie, the later Date_time. The function reuses the caller's
' rsdest and connection and leaves rsdest open on the rows it looked up. CanGiveFormulaMsg
' separately writes "GIVE" into one row of the frmmain.msfg1 grid when that row's column 6 is
' empty and the year and mode flags allow.
Partial Module ModFilter

    ''' <summary>
    ''' Returns 1 when the source row should prevail: a destination row was deleted, or no
    ''' destination row has this key. It returns 0 when the existing row stays, and also after any
    ''' error, because the result is set to 0 before any work starts.
    ''' </summary>
    Public Function MergeMisFromSourceTodest(ByRef rsSrc As ADODB.Recordset, ByRef rsdest As ADODB.Recordset, ByVal DestTblName As String, ByRef conDestDb As ADODB.Connection) As Byte
        On Error GoTo err
        Dim tmpstr As String = ""
        Dim rstemp As ADODB.Recordset
        Dim qrystr As String = ""
        Dim MisPriorityCurRecDest As String = ""
        Dim MisPriorityCurRecSrc As String = ""
        Dim isUpdateTheDstRec As Boolean = False
        MergeMisFromSourceTodest = 0
        Dim IsDeleteTheRec As Byte = 0
        ' rsdest is reopened with a new query, so any rows the caller had open on it are dropped
        ' here.
        If rsdest.State = ADODB.ObjectStateEnum.adStateOpen Then rsdest.Close()
        ' Single quotes are doubled so that a key such as O'Neil stays inside the SQL string
        ' literal.
        tmpstr = tmpstr & "[ASSESSEEKEY] = '" & Replace(rsSrc.Fields("ASSESSEEKEY").Value.ToString, "'", "''") & "'"
        rsdest.Open("select * from " & DestTblName & " where " & tmpstr, conDestDb, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rsdest.EOF = False Then
            IsDeleteTheRec = 0
            ' The row shares both ASSESSEEKEY and primary key, compared trimmed and
            ' case-insensitively, so the contest is decided on this row alone.
            If Not IsDBNull(rsSrc.Fields(PrimaryKey).Value) AndAlso Not IsDBNull(rsdest.Fields(PrimaryKey).Value) AndAlso UCase(Trim(rsSrc.Fields(PrimaryKey).Value)) = UCase(Trim(rsdest.Fields(PrimaryKey).Value)) Then
                If Not IsDBNull(rsdest.Fields("MISPriority").Value) Then
                    MisPriorityCurRecDest = Trim(rsdest.Fields("MISPriority").Value)
                End If
                If Not IsDBNull(rsSrc.Fields("MISPriority").Value) Then
                    MisPriorityCurRecSrc = Trim(rsSrc.Fields("MISPriority").Value)
                End If
                ' MISPriority is compared as trimmed text, not as a number, and a null value
                ' counts as "". For example, source "B" against destination "A" deletes the
                ' destination row and returns 1.
                If MisPriorityCurRecSrc > MisPriorityCurRecDest Then
                    rsdest.Delete(ADODB.AffectEnum.adAffectCurrent)
                    IsDeleteTheRec = 1
                    isUpdateTheDstRec = False
                ElseIf MisPriorityCurRecSrc = MisPriorityCurRecDest Then
                    isUpdateTheDstRec = True

                Else
                    isUpdateTheDstRec = False
                End If
            Else
                ' The primary key differs or is null on one side. Nothing happens unless both rows
                ' carry a Date_time, and the result then stays 0.
                If Not IsDBNull(rsSrc.Fields("Date_time").Value) AndAlso Not IsDBNull(rsdest.Fields("Date_time").Value) Then
                    isUpdateTheDstRec = False
                    MisPriorityCurRecSrc = ""
                    MisPriorityCurRecDest = ""
                    If Not IsDBNull(rsdest.Fields("Date_time").Value) Then
                        MisPriorityCurRecDest = Trim(rsdest.Fields("Date_time").Value)
                    End If
                    If Not IsDBNull(rsSrc.Fields("Date_time").Value) Then
                        MisPriorityCurRecSrc = Trim(rsSrc.Fields("Date_time").Value)
                    End If


                    If MisPriorityCurRecDest <> "" And MisPriorityCurRecSrc <> "" Then
                        ' Each value is parsed, formatted to whole seconds and parsed again, so
                        ' fractions of a second are ignored. The second count runs from
                        ' destination to source, so a positive result means the source is newer: a
                        ' destination of 10:00:00 against a source of 10:00:05 gives 5.
                        If DateDiff(DateInterval.Second, CDate(Format(CDate(MisPriorityCurRecDest), "dd-MMM-yyyy HH:mm:ss")), CDate(Format(CDate(MisPriorityCurRecSrc), "dd-MMM-yyyy HH:mm:ss"))) > 0 Then
                            IsDeleteTheRec = 1
                        End If
                    End If

                    If IsDeleteTheRec = 1 Then
                        ' The flag is cleared because a newer timestamp is not enough on its own.
                        ' Another row that already holds this primary key under a different
                        ' ASSESSEEKEY must also lose.
                        IsDeleteTheRec = 0
                        rstemp = New ADODB.Recordset
                        If rstemp.State = ADODB.ObjectStateEnum.adStateOpen Then rstemp.Close()
                        qrystr = "select * from " & DestTblName & " where " & PrimaryKey & "='" & Replace(rsSrc.Fields(PrimaryKey).Value.ToString, "'", "''") & "' and ASSESSEEKEY<>'" & Replace(rsSrc.Fields("ASSESSEEKEY").Value.ToString, "'", "''") & "'"
                        rstemp.Open(qrystr, conDestDb, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                        ' When no other row holds the primary key, the newer timestamp alone
                        ' decides and the row is deleted.
                        If rstemp.EOF = True Then
                            IsDeleteTheRec = 1
                        Else

                            MisPriorityCurRecSrc = ""
                            MisPriorityCurRecDest = ""
                            If Not IsDBNull(rstemp.Fields("MISPriority").Value) Then
                                MisPriorityCurRecDest = Trim(rstemp.Fields("MISPriority").Value)
                            End If
                            If Not IsDBNull(rsSrc.Fields("MISPriority").Value) Then
                                MisPriorityCurRecSrc = Trim(rsSrc.Fields("MISPriority").Value)
                            End If
                            ' The contest with the other holder follows the same rule: higher
                            ' MISPriority text wins, and on a tie the later Date_time wins.
                            If MisPriorityCurRecSrc > MisPriorityCurRecDest Then
                                IsDeleteTheRec = 1
                                isUpdateTheDstRec = False
                            ElseIf MisPriorityCurRecSrc = MisPriorityCurRecDest Then

                                MisPriorityCurRecSrc = ""
                                MisPriorityCurRecDest = ""
                                If Not IsDBNull(rstemp.Fields("Date_time").Value) Then
                                    MisPriorityCurRecDest = Trim(rstemp.Fields("Date_time").Value)
                                End If
                                If Not IsDBNull(rsSrc.Fields("Date_time").Value) Then
                                    MisPriorityCurRecSrc = Trim(rsSrc.Fields("Date_time").Value)
                                End If


                                If MisPriorityCurRecSrc <> "" And MisPriorityCurRecDest <> "" Then
                                    If DateDiff(DateInterval.Second, CDate(Format(CDate(MisPriorityCurRecDest), "dd-MMM-yyyy HH:mm:ss")), CDate(Format(CDate(MisPriorityCurRecSrc), "dd-MMM-yyyy HH:mm:ss"))) > 0 Then
                                        IsDeleteTheRec = 1
                                    End If
                                End If

                            Else
                                isUpdateTheDstRec = False
                            End If
                        End If
                        ' Both the other holder of the primary key and the row found by
                        ' ASSESSEEKEY are deleted, so the source row can take the key without a
                        ' duplicate.
                        If IsDeleteTheRec = 1 Then
                            If rstemp.EOF = False Then rstemp.Delete(ADODB.AffectEnum.adAffectCurrent)
                            rsdest.Delete(ADODB.AffectEnum.adAffectCurrent)
                        End If
                        rstemp.Close()
                    End If
                Else
                    isUpdateTheDstRec = False
                End If
            End If


        Else
            IsDeleteTheRec = 0
            ' No row matched on ASSESSEEKEY, so the search falls back to the primary key. A null
            ' or blank key leaves the result at 0.
            If Not IsDBNull(rsSrc.Fields(PrimaryKey).Value) Then
                If Trim(rsSrc.Fields(PrimaryKey).Value) <> "" Then
                    If rsdest.State = ADODB.ObjectStateEnum.adStateOpen Then rsdest.Close()
                    rsdest.Open("select * from " & DestTblName & " where " _
                        & PrimaryKey & "='" & Replace(CStr(rsSrc.Fields(PrimaryKey).Value), "'", "''") & "'", conDestDb, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    If rsdest.EOF = True Then

                        ' No destination row has this key, so the source is reported as winning
                        ' even though nothing is deleted.
                        IsDeleteTheRec = 1

                        isUpdateTheDstRec = False
                    Else
                        MisPriorityCurRecSrc = ""
                        MisPriorityCurRecDest = ""
                        If Not IsDBNull(rsdest.Fields("MISPriority").Value) Then
                            MisPriorityCurRecDest = Trim(rsdest.Fields("MISPriority").Value)

                        End If
                        If Not IsDBNull(rsSrc.Fields("MISPriority").Value) Then
                            MisPriorityCurRecSrc = Trim(rsSrc.Fields("MISPriority").Value)

                        End If
                        If MisPriorityCurRecSrc > MisPriorityCurRecDest Then
                            IsDeleteTheRec = 1
                            isUpdateTheDstRec = False
                            ' Errors from this delete are ignored, so the result is still 1 even
                            ' if the delete fails.
                            On Error Resume Next
                            rsdest.Delete(ADODB.AffectEnum.adAffectCurrent)
                            On Error GoTo err


                        ElseIf MisPriorityCurRecSrc = MisPriorityCurRecDest Then

                            isUpdateTheDstRec = True
                        Else

                            isUpdateTheDstRec = False
                        End If
                    End If

                End If

            End If
        End If

        ' Reached only on an exact MISPriority tie. Here the source wins only when its Date_time
        ' is strictly later by at least one second.
        If isUpdateTheDstRec = True Then
            MisPriorityCurRecDest = ""
            MisPriorityCurRecSrc = ""
            If Not IsDBNull(rsdest.Fields("Date_time").Value) Then
                MisPriorityCurRecDest = Trim(rsdest.Fields("Date_time").Value)

            End If
            If Not IsDBNull(rsSrc.Fields("Date_time").Value) Then
                MisPriorityCurRecSrc = Trim(rsSrc.Fields("Date_time").Value)

            End If

            If MisPriorityCurRecDest <> "" And MisPriorityCurRecSrc <> "" Then
                If DateDiff(DateInterval.Second, CDate(Format(CDate(MisPriorityCurRecDest), "dd-MMM-yyyy HH:mm:ss")), CDate(Format(CDate(MisPriorityCurRecSrc), "dd-MMM-yyyy HH:mm:ss"))) > 0 Then
                    IsDeleteTheRec = 1
                End If

            End If


            If IsDeleteTheRec = 1 Then
                ' As in the fallback branch, a failed delete here is ignored and the result stays
                ' 1.
                On Error Resume Next
                rsdest.Delete(ADODB.AffectEnum.adAffectCurrent)
                On Error GoTo err
            End If
        End If

        MergeMisFromSourceTodest = IsDeleteTheRec
        Exit Function
' Errors are logged with the function name, and rstemp is handed to close_recordsetcommon. The
' return value is whatever was set before the error, normally 0.
err:
        msglog(Err.Description & Space(10) & "MergeMisFromSourceTodest", False, True)
        close_recordsetcommon(rstemp, 0, 0, True)

    End Function

    ''' <summary>
    ''' Runs only for years from 2017, and only when neither importall nor ExportDataToTDS is set.
    ''' </summary>
    Public Sub CanGiveFormulaMsg()


        On Error GoTo err

        If ay_First_part >= 2017 Then
            If importall = 0 And ExportDataToTDS = 0 Then
                ' The grid is searched for this fixed code. An index above 0 counts as found, so a
                ' match at index 0 is ignored.
                Dim indexPan As Integer = searchforindex(frmmain.msfg1, "9.55.00.00.00.00", 0, 0, False, 0, "")
                If indexPan > 0 Then
                    ' The cell in column 6 is written only when it is blank, so any value already
                    ' in it is kept.
                    If Trim(frmmain.msfg1.TextMatrix(indexPan, 6)) = "" Then
                        frmmain.msfg1.TextMatrix(indexPan, 6) = "GIVE"
                    End If
                End If

            End If

        End If


        Exit Sub

err:
        msglog(Err.Description & Space(10) & "CanGiveFormulaMsg", False, True)

    End Sub

End Module
