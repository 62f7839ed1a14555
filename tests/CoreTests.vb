Imports System.Reflection

Public Class CoreTests
    Private ReadOnly C As New ClassMatrix

    Private Shared Function Mat(ByVal name As String, ByVal K(,) As Double) As Matrix
        Dim r As New Matrix With {.Name = name, .m = K.GetLength(0)}
        r.SetK(K)
        Return r
    End Function

    Private Shared Function Round12(ByVal K(,) As Double) As Double(,)
        Dim r(K.GetLength(0) - 1, K.GetLength(1) - 1) As Double
        For i As Integer = 0 To K.GetLength(0) - 1
            For j As Integer = 0 To K.GetLength(1) - 1
                r(i, j) = Math.Round(K(i, j), 12) + 0.0
            Next
        Next
        Return r
    End Function

    ' The evaluator behind MatrixExpress, with variables from vars instead of FormNumber.Math1.
    Private Function Eval(ByVal expr As String, ByVal ParamArray vars() As Matrix) As Double(,)
        Dim look As Func(Of String, Matrix) = Function(n) vars.FirstOrDefault(Function(v) v.Name = n)
        Dim mi As MethodInfo = GetType(ClassMatrix).GetMethod("EvalMatrixExpress", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return CType(mi.Invoke(C, New Object() {expr, look}), Double(,))
    End Function

    Private Function At(ByVal f As String, ByVal x As Double) As Double
        Return Eval(f, Mat("x", New Double(,) {{x}}))(0, 0)
    End Function

    <Fact>
    Public Sub MatrixExpressionPrecedenceAndScalarOperators()
        Assert.Equal(50.0, Eval("2+3*4^2")(0, 0))
        Assert.Equal(-4.0, Eval("-2^2")(0, 0))
        Assert.Equal(0.5, Eval("2^-1")(0, 0))
        Assert.Equal(512.0, Eval("2^3^2")(0, 0))
        Assert.Equal(1.0, Eval("7%3")(0, 0))
        Assert.Equal(3.0, Eval("7\2")(0, 0))
        Assert.Equal(-12.0, Eval("(1-5)*3")(0, 0))
        Assert.Equal(2500.0, Eval("2.5e3")(0, 0))
        Assert.Equal(0.0, Eval("sin(3.14159265358979)+rounding(-0.5)+1")(0, 0))
        Assert.True(Double.IsPositiveInfinity(Eval("inf*2")(0, 0)))
    End Sub

    <Fact>
    Public Sub MatrixExpressionMatrixRules()
        Dim a = Mat("a", New Double(,) {{1, 2}, {3, 4}})
        Dim b = Mat("b", New Double(,) {{1, 0, 2}, {0, 1, 3}})
        Assert.Equal(New Double(,) {{1, 2, 8}, {3, 4, 18}}, Eval("a*b", a, b))
        Assert.Equal(New Double(,) {{7, 10}, {15, 22}}, Eval("a^2", a))          ' square: matrix power
        Assert.Equal(New Double(,) {{1, 0, 4}, {0, 1, 9}}, Eval("b^2", b))     ' not square: elementwise
        Assert.Equal(New Double(,) {{3, 4}, {5, 6}}, Eval("a+2", a))
        Assert.Equal(New Double(,) {{1, 3}, {2, 4}}, Eval("a'", a))
        Assert.Equal(New Double(,) {{-1, -2}, {-3, -4}}, Eval("-abs(a)", a))
        Assert.Equal(New Double(,) {{1, 0}, {0, 1}}, Round12(Eval("a/a", a)))
        Assert.Equal(New Double(,) {{-2, 1}, {1.5, -0.5}}, Round12(Eval("a^-1", a)))
        Assert.Equal(New Double(,) {{-2, 1, -1}, {1.5, -0.5, 1.5}}, Round12(Eval("a\b", a, b)))   ' inv(a)*b
        Assert.Equal(New Double(,) {{3, 1}, {2, 3}}, Eval("(a'*2)%3+1", a))
    End Sub

    <Fact>
    Public Sub MatrixExpressionRejectsMalformedOrMismatched()
        Dim a = Mat("a", New Double(,) {{1, 2}, {3, 4}})
        Dim b = Mat("b", New Double(,) {{1, 0, 2}, {0, 1, 3}})
        Dim s = Mat("s", New Double(,) {{1, 2}, {2, 4}})
        Assert.Null(Eval("a+b", a, b))       ' shapes differ
        Assert.Null(Eval("b*b", b))          ' columns <> rows
        Assert.Null(Eval("q+1"))             ' unknown variable
        Assert.Null(Eval("(1+2"))
        Assert.Null(Eval("2*"))
        Assert.Null(Eval("3 4"))
        Assert.Null(Eval("1e999+1"))
        Assert.Null(Eval("foo(a)", a))       ' unknown function
        Assert.Null(Eval("a/s", a, s))       ' singular divisor
        Assert.Null(Eval("s^-1", s))
    End Sub
    <Fact>
    Public Sub SimplefExpandsPolynomialsForTheCoefficientReader()
        Assert.Equal("x^2+2*x+1", C.Simplef("(x+1)^2"))
        Assert.Equal("x^3-6*x^2+11*x-6", C.Simplef("(x-1)*(x-2)*(x-3)"))
        Assert.Equal("-2*x+3", C.Simplef("x*(x-2)+3-x^2"))
        Assert.Equal("0.5*x^2-x", C.Simplef("x^2/2-x*x/x"))
        Assert.Equal("0", C.Simplef("(x+1)^2-(x^2+2*x+1)"))
        Assert.Equal("2*x*y+y^2", C.Simplef("(x+y)^2-x^2"))
        Assert.Equal("", C.Simplef("x+*2"))
        Assert.Equal("", C.Simplef("1/(x-x)"))
    End Sub

    <Fact>
    Public Sub SimplefKeepsNonPolynomialPartsAsFactors()
        Assert.Equal("(2^x)^2+sin(x)^2", C.Simplef("sin(x)*sin(x)+2^x*2^x"))
        Assert.Equal("2/(x+1)", C.Simplef("1/(x+1)+1/(1+x)"))
        Assert.Equal("1/x^2", C.Simplef("x/x^3"))
        Assert.Equal("x+2", C.Simplef("sqrt(4)+x"))
        Assert.Equal("(x+1)^0.5", C.Simplef("(1+x)^0.5"))
        Assert.True(C.SimpleIsOK("sin(x)+2*y^-1"))
        Assert.False(C.SimpleIsOK("sin(x"))
        Assert.False(C.SimpleIsOK("2x"))
        Assert.False(C.SimpleIsOK(""))
    End Sub

    <Fact>
    Public Sub DiffGivesExactFormsAndErrors()
        Assert.Equal("3*x^2+2", C.Diff("x^3+2*x", "x", True))
        Assert.Equal("cos(x)*x+sin(x)", C.Diff("sin(x)*x", "x", False))
        Assert.Equal("2*x*y", C.Diff("y*x^2+y", "x", True))
        Assert.Equal("1/x", C.Diff("ln(x)", "x", True))
        Assert.Equal("2", C.Diff(C.Diff("x^2+5", "x", True), "x", True))
        Assert.Equal("0", C.Diff("2", "x", True))
        Assert.Equal("0", C.Diff("foo(y)", "x", False))
        Assert.Equal("", C.Diff("foo(x)", "x", False))
        Assert.Equal("", C.Diff("x+", "x", True))
    End Sub

    <Fact>
    Public Sub DiffMatchesCentralDifference()
        Dim fs() As String = {"sin(x)^2*exp(-x)", "x^x", "atan(x)/sqrt(1+x^2)", "ln(x)*log10(x)", "tan(x)-cot(x)+sec(x)-csc(x)",
                              "acosh(x+1)+asinh(x)+atanh(x/2)", "asin(x)*acos(x)+acot(x)", "cosh(x)/sinh(x)+tanh(x)-coth(x)",
                              "abs(x-1)*2^x", "exp(x)^3/(1+x)"}
        Dim x As Double = 0.7, h As Double = 0.00001
        For Each f In fs
            Dim num As Double = (At(f, x + h) - At(f, x - h)) / (2 * h)
            Assert.Equal(num, At(C.Diff(f, "x", False), x), 6)
            Assert.Equal(num, At(C.Diff(f, "x", True), x), 6)
        Next
    End Sub

    <Fact>
    Public Sub ShortFunctionExpressCompilesConsoleNames()
        Assert.Equal("Math.Sin(x)+Math.Log(x)-Math.Log10(x)*Math.Sqrt(y)+Math.Cos(z)+mysin(x)+Math.Exp(1)",
                     C.GetShortFunctionExpress("sin(x)+ln(x)-lg(x)*SQRT(y)+Math.Cos(z)+mysin(x)+exp (1)"))
        Assert.Equal("Dim sk_a,sk_b As Double", C.GetShortFunctionExpress("Dim sk_a,sk_b As Double"))
    End Sub

    <Fact>
    Public Sub TrigIsExactAtMultiplesOfHalfPi()
        Dim pi As Double = 3.14159265358979
        Assert.Equal(0.0, C.Sin(pi))
        Assert.Equal(-1.0, C.Sin(-pi / 2))
        Assert.Equal(0.0, C.Cos(3 * pi / 2))
        Assert.Equal(-1.0, C.Cos(-pi))
        Assert.Equal(0.0, C.Tan(2 * pi))
        Assert.Equal(0.0, 1 / C.Tan(pi / 2))
        Assert.Equal(Math.Sin(0.5), C.Sin(0.5))
        Assert.Equal(Math.Tan(1.0), C.Tan(1.0))
        Assert.Equal(3.0, C.Rounding(2.5))
        Assert.Equal(-3.0, C.Rounding(-2.5))
    End Sub

    <Fact>
    Public Sub ArrayHelpers()
        Dim K(,) As Double = {{1, 2, 3}, {4, 5, 6}}
        Assert.Equal(New Double() {1, 2, 3, 4, 5, 6}, C.CopyArry2DTo1D(K))
        Dim t = Mat("t", New Double(,) {{1, 2, 3, 4, 5}, {6, 7, 8, 9, 10}})
        Assert.Equal(New Double(,) {{3, 7}}, C.GetDataByIndex(t, 2, 2, 4))
        Dim R(1, 2) As Integer
        Assert.True(C.DoubleToInteger(New Double(,) {{1.4, -2.5, 3}, {0, 7.6, -1}}, 1, 2, R))
        Assert.Equal(New Integer(,) {{1, -3, 3}, {0, 8, -1}}, R)
        Assert.False(C.DoubleToInteger(New Double(,) {{3000000000.0}}, 0, 0, R))
        Assert.False(C.DoubleToInteger(New Double(,) {{Double.NaN}}, 0, 0, R))
        Assert.Equal(1, C.IsNaN(New Double(,) {{1, Double.NaN}}))
        Assert.Equal(0, C.IsNaN(New Double(,) {{1, Double.PositiveInfinity}}))
        Assert.Equal(1, C.IsInfinity(New Double(,) {{1, Double.NegativeInfinity}}))
        Assert.Equal(0, C.IsInfinity(New Double(,) {{1, Double.NaN}}))
        Assert.Equal("1,2;3,4", C.Trim_(" ;1,2;3,4," & vbCrLf))
    End Sub

    <Fact>
    Public Sub SetDataByConditionEachType()
        Dim A(,) As Double = {{1, 2, 3}}
        Dim expect()() As Double = {New Double() {1, 9, 3}, New Double() {1, 2, 9}, New Double() {9, 2, 3}, Nothing,
                                    New Double() {1, 9, 9}, Nothing, Nothing, Nothing, New Double() {9, 9, 3}}
        For Each t In New Integer() {0, 1, 2, 4, 8}
            Dim K(0, 2) As Double
            C.Math_Matrix_SetDataByCondition(A, K, 2, 9, t)
            Assert.Equal(expect(t), C.CopyArry2DTo1D(K))
        Next
        Assert.Equal(New Double() {1, 2, 3}, C.CopyArry2DTo1D(A))
    End Sub

    <Fact>
    Public Sub ValueMappingWholeRowsAndColumns()
        Dim R(,) As Double = {{0, 5}, {10, 20}}
        C.Math_Matrix_ValueMapping(R, 2, 1, -1)
        Assert.Equal(New Double(,) {{-1, -0.5}, {0, 1}}, R)
        R = New Double(,) {{0, 5}, {10, 20}}
        C.Math_Matrix_ValueMappingRow(R, 2, 10, 0)
        Assert.Equal(New Double(,) {{0, 10}, {0, 10}}, R)
        R = New Double(,) {{0, 5}, {10, 20}, {5, 5}}
        C.Math_Matrix_ValueMappingCol(R, 3, 1, 0)
        Assert.Equal(New Double(,) {{0, 0}, {1, 1}, {0.5, 0}}, R)
        R = New Double(,) {{4, 4}}
        C.Math_Matrix_ValueMapping(R, 1, 3, 1)
        Assert.Equal(New Double(,) {{2, 2}}, R)
    End Sub

    <Fact>
    Public Sub StandardizationModes()
        Dim A(,) As Double = {{1, 2}, {3, 4}}
        Dim sd As Double = Math.Sqrt(5 / 3)
        Dim z = C.Standardization(A, 2)
        Assert.Equal(-1.5 / sd, z(0, 0), 12)
        Assert.Equal(0.5 / sd, z(1, 0), 12)
        Assert.Equal(4 / sd, C.Standardization(A, 3)(1, 1), 12)
        Assert.Equal(2 / Math.Sqrt(30), C.Standardization(A, 1)(0, 1), 12)
        Assert.Equal(New Double(,) {{0, 1 / 3}, {2 / 3, 1}}, C.Standardization(A, 4))
    End Sub

    <Fact>
    Public Sub TempFilePathIsFreshUnderCalculatorTempFile()
        Dim dir As String = My.Computer.FileSystem.GetFileInfo(Windows.Forms.Application.ExecutablePath).DirectoryName & "\Calculator\TempFile\"
        Dim existed As Boolean = IO.Directory.Exists(dir)
        Dim p1 As String = C.GetTempFilePath(), p2 As String = C.GetTempFilePath()
        Assert.StartsWith(dir, p1)
        Assert.NotEqual(p1, p2)
        Assert.False(IO.File.Exists(p1))
        Assert.True(IO.Directory.Exists(dir))
        IO.File.WriteAllText(p1, "x")
        Assert.Equal("x", IO.File.ReadAllText(p1))
        IO.File.Delete(p1)
        If Not existed Then IO.Directory.Delete(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(p1)), True)
    End Sub
End Class
