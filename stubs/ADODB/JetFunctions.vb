' Stand-in for the Jet expression service: the VBA functions the program's SQL calls, added to
' SQLite (a function added here is taken before SQLite's own of the same name). Text is compared
' without regard to case, as Jet compares it.
Imports Mono.Data.Sqlite

Namespace ADODB

    Friend MustInherit Class JetFn
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Try
                Return Calc(args)
            Catch ex As Exception
                Return New Exception("Data type mismatch in criteria expression.")   ' an SQLite error
            End Try
        End Function

        Protected MustOverride Function Calc(a() As Object) As Object

        Protected Shared Function Nul(v As Object) As Boolean
            Return v Is Nothing OrElse IsDBNull(v)
        End Function

        Protected Shared Function Truth(v As Object) As Boolean
            If Nul(v) Then Return False
            If TypeOf v Is String AndAlso Not IsNumeric(v) Then Return CStr(v).Equals("true", StringComparison.OrdinalIgnoreCase)
            Return CDbl(v) <> 0
        End Function

        ' A text, date or number argument as a Date.
        Protected Shared Function AsDate(v As Object) As Date
            If TypeOf v Is String Then
                Dim d As Object = ParseDate(CStr(v))
                If d Is Nothing Then Throw New InvalidCastException()
                Return CDate(d)
            End If
            Return Date.FromOADate(CDbl(v))
        End Function
    End Class

    <SqliteFunction(Name:="ucase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnUcase : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0)).ToUpper()))
        End Function
    End Class

    <SqliteFunction(Name:="lcase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnLcase : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0)).ToLower()))
        End Function
    End Class

    <SqliteFunction(Name:="trim", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnTrim : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0)).Trim(" "c)))
        End Function
    End Class

    <SqliteFunction(Name:="ltrim", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnLtrim : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0)).TrimStart(" "c)))
        End Function
    End Class

    <SqliteFunction(Name:="rtrim", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnRtrim : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0)).TrimEnd(" "c)))
        End Function
    End Class

    <SqliteFunction(Name:="mid", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class FnMid : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            If Nul(a(0)) Then Return DBNull.Value
            Return If(a.Length > 2, Mid(CStr(a(0)), CInt(a(1)), CInt(a(2))), Mid(CStr(a(0)), CInt(a(1))))
        End Function
    End Class

    <SqliteFunction(Name:="jet_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnLeft : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(Strings.Left(CStr(a(0)), CInt(a(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="jet_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FnRight : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(Strings.Right(CStr(a(0)), CInt(a(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnLen : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CLng(CStr(a(0)).Length)))
        End Function
    End Class

    ' InStr([start,] text, sought[, compare]); compare 0 is binary, the default ignores case.
    <SqliteFunction(Name:="instr", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class FnInstr : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Dim o As Integer = If(a.Length > 2, 1, 0)
            If Nul(a(o)) OrElse Nul(a(o + 1)) OrElse (o = 1 AndAlso Nul(a(0))) Then Return DBNull.Value
            Dim cmp As CompareMethod = If(a.Length > 3 AndAlso CInt(a(3)) = 0, CompareMethod.Binary, CompareMethod.Text)
            Return CLng(InStr(If(o = 1, CInt(a(0)), 1), CStr(a(o)), CStr(a(o + 1)), cmp))
        End Function
    End Class

    <SqliteFunction(Name:="iif", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class FnIif : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Truth(a(0)), a(1), a(2))
        End Function
    End Class

    <SqliteFunction(Name:="val", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnVal : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(Conversion.Val(CStr(a(0)))))
        End Function
    End Class

    ' Format(value, style): text that reads as a number or a date is formatted as one.
    <SqliteFunction(Name:="format", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class FnFormat : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            If Nul(a(0)) Then Return DBNull.Value
            Dim v As Object = a(0)
            If TypeOf v Is String Then
                If IsNumeric(v) Then
                    v = CDbl(v)
                ElseIf ParseDate(CStr(v)) IsNot Nothing Then
                    v = ParseDate(CStr(v))
                End If
            End If
            Return If(a.Length > 1, Strings.Format(v, CStr(a(1))), CStr(v))
        End Function
    End Class

    ' Dates are held as 'yyyy-MM-dd HH:mm:ss' text, which compares and sorts in date order.
    <SqliteFunction(Name:="cdate", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnCdate : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(IsoDate(AsDate(a(0)))))
        End Function
    End Class

    <SqliteFunction(Name:="clng", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnClng : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CLng(a(0))))
        End Function
    End Class

    <SqliteFunction(Name:="cint", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnCint : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CLng(CShort(a(0)))))
        End Function
    End Class

    <SqliteFunction(Name:="cdbl", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnCdbl : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CDbl(a(0))))
        End Function
    End Class

    <SqliteFunction(Name:="cstr", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FnCstr : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return If(Nul(a(0)), DBNull.Value, CObj(CStr(a(0))))
        End Function
    End Class

    <SqliteFunction(Name:="nz", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class FnNz : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            If Not Nul(a(0)) Then Return a(0)
            Return If(a.Length > 1, a(1), "")
        End Function
    End Class

    <SqliteFunction(Name:="date", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class FnDate : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return IsoDate(Date.Today)
        End Function
    End Class

    <SqliteFunction(Name:="now", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class FnNow : Inherits JetFn
        Protected Overrides Function Calc(a() As Object) As Object
            Return IsoDate(Date.Now)
        End Function
    End Class

End Namespace
