' Two wrappers pass a grid and row, with every optional argument unchanged, to the same-named
' CommonObj methods, and send any runtime error to modTB.SpecialErrorMsgLog with a routine label
' and "Row=" text instead of raising it.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modFunction
    
    Sub processformula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, Optional ByRef only_cur_row_process As Boolean = False, Optional ByRef AvoidShowRowsProcess As Boolean = False, Optional ByRef ForInterITR3cd As Boolean = False, Optional ByRef ForHiderowPF As Boolean = False, Optional ByRef SecondHideReqd As Boolean = False, Optional ByRef seventhindexavoided As Boolean = False, Optional ByVal Flowstopindex As String = "", Optional ByRef Flowstoprow As Integer = 0)
        On Error GoTo TraceError
        Call CommonObj.processformula(msfg1, row, only_cur_row_process, AvoidShowRowsProcess, ForInterITR3cd, ForHiderowPF, SecondHideReqd, seventhindexavoided, Flowstopindex, Flowstoprow)
        ' Exit Sub keeps a successful call from falling through into the error handler.
        Exit Sub
TraceError:
        ' The error is logged, not re-raised, so control returns to the caller normally.
        Call modTB.SpecialErrorMsgLog(Err.Description, "processformula3", "Row=" & row, msfg1, True, False, False, False, -1)
    End Sub


    Sub processformulasub(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, Optional ByRef avoid_rowhide As Boolean = False)
        On Error GoTo TraceError
        Call CommonObj.processformulasub(msfg1, row, avoid_rowhide)
        Exit Sub
TraceError:
        ' The label processformulasub2 sets this wrapper's log entries apart from those of
        ' processformula.
        Call modTB.SpecialErrorMsgLog(Err.Description, "processformulasub2", "Row=" & row, msfg1, True, False, False, False, -1)
    End Sub

End Module
