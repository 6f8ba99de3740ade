Option Strict Off
Option Explicit On

' A sum helper of the Form 26AS round-off that the trial balance also calls unqualified.
Partial Module modTB

    ''' <summary>
    ''' First less Second, worked in decimals so that no binary residue is left, and rounded to two
    ''' decimals (halves away from zero): 16.3 less 17 gives -0.7, not -0.6999999999999993.
    ''' </summary>
    Public Function subtract_twoDigitDecimal_double(ByVal First As Double, ByVal Second As Double) As Double
        Return CDbl(Math.Round(CDec(First) - CDec(Second), 2, MidpointRounding.AwayFromZero))
    End Function

End Module
