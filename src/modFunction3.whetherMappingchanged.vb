' Decides whether the mapped column values in a session grid differ from a reference grid, and
' returns True if they do. It loads a new grid into the frmmain.MsfgInter control array and fills
' it with the non-empty cells of rows whose session reference matches the import type. That grid
' is then compared with the grid that sat at the array's upper bound before loading, first by row
' count and then by sorted, case-folded values. Both grids are unloaded on every exit path,
' including the error handler.
Option Strict Off
Option Explicit On


Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility

Partial Module modFunction3

    Function whetherMappingchanged(ByVal primindx As Integer, ByVal importType As Byte) As Boolean
        On Error GoTo lstt
        Dim sessionRef As String
        Dim forwhichcolssearced As String
        Dim primindxPrevCol As String
        Dim upp As String
        Dim sessionRowIndex As Integer
        Dim sessionindx As Integer
        Dim tempMsfg As String
        Dim sortedRowIndex As Integer
        Dim MsfgInterIndex As Integer
        whetherMappingchanged = False
        Call getTallyCols(frmblankforms.txtrw.Text, frmblankforms.txtxlpath.Text)
        ' This is read after getTallyCols and before the new grid is loaded, so it indexes the
        ' existing last grid, which is the comparison target.
        sessionindx = frmmain.MsfgInter.UBound
        MsfgInterIndex = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(MsfgInterIndex)
        frmmain.MsfgInter(MsfgInterIndex).Name = getArrayGridname(frmmain.MsfgInter(MsfgInterIndex).Name, MsfgInterIndex)
        frmmain.MsfgInter(MsfgInterIndex).Rows = 0
        frmmain.MsfgInter(MsfgInterIndex).Cols = 1

        sessionRef = ""
        ' Any importType other than 1, 2 or 3 leaves the reference empty, so only rows with a
        ' blank session reference cell would match.
        If importType = 1 Then
            sessionRef = "5.80.05.*.00.00"
        ElseIf importType = 2 Or importType = 3 Then
            sessionRef = "5.82.05.*.00.00"
        End If

        ' If primindx is zero or negative, nothing is collected and the result stays False, but
        ' both grids are still unloaded.
        If primindx > 0 Then
            primindxPrevCol = searchforcategory(frmmain.MSFGsw(primindx), sessionRef, 0, 0, "")
            forwhichcolssearced = "Column in Tally excel"
            upp = Val(getcolnum(forwhichcolssearced, frmmain.MSFGsw(primindx), CDbl(primindxPrevCol) - 1, "", False))
            For sessionRowIndex = CInt(primindxPrevCol) To frmmain.MSFGsw(primindx).Rows - 1
                If sessionRef = Trim(frmmain.MSFGsw(primindx).TextMatrix(sessionRowIndex, TokenSessionReference)) Then
                    If Trim(frmmain.MSFGsw(primindx).TextMatrix(sessionRowIndex, CInt(upp))) <> "" Then
                        frmmain.MsfgInter(MsfgInterIndex).Rows = frmmain.MsfgInter(MsfgInterIndex).Rows + 1
                        frmmain.MsfgInter(MsfgInterIndex).TextMatrix(frmmain.MsfgInter(MsfgInterIndex).Rows - 1, 0) = Trim(frmmain.MSFGsw(primindx).TextMatrix(sessionRowIndex, CInt(upp)))
                    End If

                End If
            Next sessionRowIndex

            ' Different row counts already prove a change, so the sort and the value comparison
            ' are skipped.
            If frmmain.MsfgInter(MsfgInterIndex).Rows <> frmmain.MsfgInter(sessionindx).Rows Then
                whetherMappingchanged = True
                frmmain.MsfgInter.Unload(sessionindx)
                frmmain.MsfgInter.Unload(MsfgInterIndex)
                Exit Function
            Else
                ' Sorting both grids makes the comparison ignore row order. For example, A, B and
                ' b, a compare equal after sorting and UCase.
                frmmain.MsfgInter(MsfgInterIndex).Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending  ' sort the rows
                frmmain.MsfgInter(sessionindx).Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
                For sortedRowIndex = 0 To frmmain.MsfgInter(MsfgInterIndex).Rows - 1
                    If UCase(Trim(frmmain.MsfgInter(MsfgInterIndex).TextMatrix(sortedRowIndex, 0))) <> UCase(Trim(frmmain.MsfgInter(sessionindx).TextMatrix(sortedRowIndex, 0))) Then
                        whetherMappingchanged = True
                    End If
                Next sortedRowIndex
            End If

        End If

        frmmain.MsfgInter.Unload(sessionindx)
        frmmain.MsfgInter.Unload(MsfgInterIndex)
        Exit Function
lstt:
        tempMsfg = Err.Description + Space(TokenStatistics) + "whetherMappingchanged"
        msglog(tempMsfg, False, True)
        ' The bound checks stop the handler from unloading a grid that was never loaded when the
        ' error happens early, while MsfgInterIndex is still zero.
        If MsfgInterIndex > 0 AndAlso MsfgInterIndex <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(MsfgInterIndex)
        If sessionindx > 0 AndAlso sessionindx <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(sessionindx)
    End Function
End Module
