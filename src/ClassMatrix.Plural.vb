''' <summary>
''' The complex-console evaluator: PluralRunMain works out an expression over the variables in PluralData.
''' </summary>
Partial Public Class ClassMatrix
    '复数变量(按 Name 查找，空项跳过)
    Public PluralData() As Plural
    Private PluralText As String
    Private PluralPos As Integer

    '计算复数表达式；表达式有误时返回 False
    Public Function PluralRunMain(ByVal express As String, ByRef real As Double, ByRef imag As Double) As Boolean
        If express Is Nothing Then Return False
        PluralText = Regex.Replace(express, "\s", "")
        PluralPos = 0
        Try
            Dim z As Plural = PluralSum()
            If PluralPos < PluralText.Length Then Return False
            real = z.Real
            imag = z.Imag
            Return True
        Catch ex As FormatException
            Return False
        Catch ex As OverflowException
            Return False
        End Try
    End Function

    Private Function PluralPeek() As Char
        If PluralPos < PluralText.Length Then Return PluralText(PluralPos)
        Return ChrW(0)
    End Function

    '加减
    Private Function PluralSum() As Plural
        Dim z As Plural = PluralTerm()
        Do
            Dim c As Char = PluralPeek()
            If c = "+"c Then
                PluralPos += 1 : z = z + PluralTerm()
            ElseIf c = "-"c Then
                PluralPos += 1 : z = z - PluralTerm()
            Else
                Return z
            End If
        Loop
    End Function

    '乘除
    Private Function PluralTerm() As Plural
        Dim z As Plural = PluralUnary()
        Do
            Dim c As Char = PluralPeek()
            If c = "*"c Then
                PluralPos += 1 : z = z * PluralUnary()
            ElseIf c = "/"c Then
                PluralPos += 1 : z = z / PluralUnary()
            Else
                Return z
            End If
        Loop
    End Function

    '正负号，-a^b = -(a^b)
    Private Function PluralUnary() As Plural
        Dim c As Char = PluralPeek()
        If c = "-"c Then
            PluralPos += 1 : Return -PluralUnary()
        ElseIf c = "+"c Then
            PluralPos += 1 : Return PluralUnary()
        End If
        Dim z As Plural = PluralPrimary()
        If PluralPeek() = "^"c Then
            PluralPos += 1
            z = z ^ PluralUnary()
        End If
        Return z
    End Function

    '数(可带 i 后缀)、(a)、(a,b)=a+bi、常量 i/e/pi/inf、变量、函数调用
    Private Function PluralPrimary() As Plural
        Dim c As Char = PluralPeek()
        If Char.IsDigit(c) Or c = "."c Then
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(PluralText.Substring(PluralPos), "^(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?")
            If Not m.Success Then Throw New FormatException
            PluralPos += m.Length
            Dim v As Double = Double.Parse(m.Value, Globalization.CultureInfo.InvariantCulture)
            If PluralPeek() = "i"c AndAlso Not PluralIsNameChar(PluralPos + 1) Then
                PluralPos += 1
                Return New Plural(0, v)
            End If
            Return New Plural(v, 0)
        End If
        If c = "("c Then
            PluralPos += 1
            Dim z As Plural = PluralSum()
            If PluralPeek() = ","c Then
                PluralPos += 1
                Dim w As Plural = PluralSum()
                z = New Plural(z.Real - w.Imag, z.Imag + w.Real)
            End If
            PluralExpect(")"c)
            Return z
        End If
        Dim st As Integer = PluralPos
        While PluralIsNameChar(PluralPos)
            PluralPos += 1
        End While
        If PluralPos = st Then Throw New FormatException
        Dim name As String = PluralText.Substring(st, PluralPos - st)
        If PluralPeek() = "("c Then
            PluralPos += 1
            Dim args As New List(Of Plural)
            args.Add(PluralSum())
            While PluralPeek() = ","c
                PluralPos += 1
                args.Add(PluralSum())
            End While
            PluralExpect(")"c)
            Return PluralCall(name, args)
        End If
        If PluralData IsNot Nothing Then
            For Each v As Plural In PluralData
                If v IsNot Nothing AndAlso v.Name = name Then Return New Plural(v.Real, v.Imag)
            Next
        End If
        Select Case name
            Case "i" : Return New Plural(0, 1)
            Case "e" : Return New Plural(Math.E, 0)
            Case "pi" : Return New Plural(Math.PI, 0)
            Case "inf" : Return New Plural(Double.PositiveInfinity, 0)
        End Select
        Throw New FormatException
    End Function

    Private Function PluralIsNameChar(ByVal k As Integer) As Boolean
        If k >= PluralText.Length Then Return False
        Dim c As Char = PluralText(k)
        Return Char.IsLetterOrDigit(c) Or c = "_"c
    End Function

    Private Sub PluralExpect(ByVal c As Char)
        If PluralPeek() <> c Then Throw New FormatException
        PluralPos += 1
    End Sub

    '按 PluralRun 的函数名计算；名字未知或参数个数不符时为表达式错误
    Private Function PluralCall(ByVal name As String, ByVal a As List(Of Plural)) As Plural
        Dim t As New Plural, n As Integer = a.Count, p As Plural = a(0)
        Dim q As Plural = If(n > 1, a(1), Nothing), r As Plural = If(n > 2, a(2), Nothing), s As Plural = If(n > 3, a(3), Nothing)
        Dim one As Boolean = (n = 1), two As Boolean = (n = 2)
        Dim zero As Boolean = (p.Real = 0 And p.Imag = 0)
        Select Case name
            Case "abs" : If one Then Return New Plural(PluralAbs(p), 0)
            Case "arg" : If one Then Return New Plural(Math.Atan2(p.Imag, p.Real), 0)
            Case "conj" : If one Then Return New Plural(p.Real, -p.Imag)
            Case "real" : If one Then Return New Plural(p.Real, 0)
            Case "imag" : If one Then Return New Plural(p.Imag, 0)
            Case "int" : If one Then Return New Plural(Math.Truncate(p.Real), Math.Truncate(p.Imag))
            Case "round" : If one Then Return New Plural(Math.Round(p.Real), Math.Round(p.Imag))
            Case "round2" : If one Then Return New Plural(Math.Floor(p.Real + 0.5), Math.Floor(p.Imag + 0.5))
            Case "zero" : If one Then Return New Plural(Math.Max(p.Real, 0), Math.Max(p.Imag, 0))
            Case "add" : If two Then Return p + q
            Case "sub" : If two Then Return p - q
            Case "mul" : If two Then Return p * q
            Case "div" : If two Then Return p / q
            Case "pow" : If two Then Return p ^ q
            Case "sqrt" : If one Then Return t.PluralSqrt(p)
            Case "exp" : If one Then Return t.PluralExp(p)
            Case "log", "ln" : If one Then Return t.PluralLog(p)
            Case "lg", "log10" : If one Then Return t.PluralLog(p) / Math.Log(10)
            Case "sign" : If one Then Return t.PluralSign(p)
            Case "sin" : If one Then Return t.PluralSin(p)
            Case "cos" : If one Then Return t.PluralCos(p)
            Case "tan" : If one Then Return t.PluralTan(p)
            Case "cot" : If one Then Return 1 / t.PluralTan(p)
            Case "sec" : If one Then Return 1 / t.PluralCos(p)
            Case "csc" : If one Then Return 1 / t.PluralSin(p)
            Case "sinh" : If one Then Return t.PluralSinh(p)
            Case "cosh" : If one Then Return t.PluralCosh(p)
            Case "tanh" : If one Then Return t.PluralTanh(p)
            Case "coth" : If one Then Return 1 / t.PluralTanh(p)
            Case "sech" : If one Then Return 1 / t.PluralCosh(p)
            Case "csch" : If one Then Return 1 / t.PluralSinh(p)
            Case "asin", "asin2" : If one Then Return t.PluralAsin(p, name = "asin")
            Case "acos", "acos2" : If one Then Return t.PluralAcos(p, name = "acos")
            Case "atan", "atan2" : If one Then Return t.PluralAtan(p, name = "atan")
            Case "asinh", "asinh2" : If one Then Return t.PluralAsinh(p, name = "asinh")
            Case "acosh", "acosh2" : If one Then Return t.PluralAcosh(p, name = "acosh")
            Case "atanh", "atanh2" : If one Then Return t.PluralAtanh(p, name = "atanh")
            Case "acot", "acot2"
                If one And zero Then Return New Plural(1.5707963267949, 0)
                If one Then Return t.PluralAtan(1 / p, name = "acot")
            Case "acoth", "acoth2"
                If one And zero Then Return New Plural(If(name = "acoth", 1.5707963267949, -1.5707963267949), 0)
                If one Then Return t.PluralAtanh(1 / p, name = "acoth")
            Case "asec", "asec2" : If one Then Return t.PluralAcos(1 / p, name = "asec")
            Case "acsc", "acsc2" : If one Then Return t.PluralAsin(1 / p, name = "acsc")
            Case "asech", "asech2" : If one Then Return t.PluralAcosh(1 / p, name = "asech")
            Case "acsch", "acsch2" : If one Then Return t.PluralAsinh(1 / p, name = "acsch")
            Case "gudermannian", "gudermannian2"
                If one Then Return 2 * t.PluralAtan(t.PluralExp(p), name = "gudermannian") - Math.PI / 2
            Case "invgudermannian", "invgudermannian2"
                If one Then Return t.PluralAsinh(t.PluralTan(p), name = "invgudermannian")
            Case "inversehaversine", "inversehaversine2"
                If one Then Return 2 * t.PluralAsin(t.PluralSqrt(p), name = "inversehaversine")
            Case "inversegamma" : If two Then Return t.PluralInverseFunction(p, q, Nothing, 1)
            Case "inversebeta" : If n = 3 Then Return t.PluralInverseFunction(p, q, r, 2)
            Case "inverseerf" : If one Then Return t.PluralInverseFunction(p, Nothing, Nothing, 3)
            Case "mullog"
                If one Then Return t.PluralMulLog(p, 1000, 0.0000000001)
                If two Then Return t.PluralMulLog(p, 1000, q.Real)
                If n = 3 Then Return t.PluralMulLog(p, CInt(Math.Abs(r.Real)), q.Real)
            Case "meanarithmeticgeometric", "meangeometryharmonic"
                Dim k As Integer = 1000, eps As Double = 1.0E-16
                If n > 2 Then eps = Math.Abs(r.Real)
                If n = 4 Then k = CInt(Math.Abs(a(3).Real))
                If n >= 2 And n <= 4 Then
                    If name = "meanarithmeticgeometric" Then Return t.PluralArithmeticGeometricMean(p, q, k, eps)
                    Return t.PluralGeometryHarmonicMean(p, q, k, eps)
                End If
            Case "polylaguerre", "polylegendre", "polyeuler", "polybernoulli", "polychebyshevt", "polychebyshevu",
                 "polyhermite", "polylucas", "polypell", "polyrook", "polyspread", "polytouchard"
                Dim kinds() As String = {"laguerre", "legendre", "euler", "bernoulli", "chebyshevt", "chebyshevu",
                    "hermite", "lucas", "pell", "rook", "spread", "touchard"}
                If two Then Return t.PluralPolyGetValue(p, q, Array.IndexOf(kinds, name.Substring(4)) + 1)
            Case "elliptick" : If one Then Return t.PluralEllipticIntegralK(p)
            Case "elliptice"
                If one Then Return t.PluralEllipticIntegralE(p)
                If two Then Return t.PluralEllipticE(p, q)
            Case "ellipticf" : If two Then Return t.PluralIncompleteEllipticIntegralF(p, q)
            Case "ellipticpi"
                If two Then Return t.PluralEllipticIntegralPi(p, 1.5707963267949, q)
                If n = 3 Then Return t.PluralEllipticIntegralPi(p, q, r)
            Case "ellipticrc" : If two Then Return t.PluralEllipticRC(p, q)
            Case "ellipticrd" : If n = 3 Then Return t.PluralEllipticRJ(p, q, r, r)
            Case "ellipticrf" : If n = 3 Then Return t.PluralEllipticRF(p, q, r)
            Case "ellipticrg" : If n = 3 Then Return t.PluralEllipticRG(p, q, r)
            Case "ellipticrj" : If n = 4 Then Return t.PluralEllipticRJ(p, q, r, a(3))
            Case "jacobisn" : If two Then Return t.PluralJacobiSnCnDn(p, q, 1)
            Case "jacobicn" : If two Then Return t.PluralJacobiSnCnDn(p, q, 2)
            Case "jacobidn" : If two Then Return t.PluralJacobiSnCnDn(p, q, 3)
            Case "jacobiamplitude", "jacobiamplitude2"
                If two Then Return t.PluralAsin(t.PluralJacobiSnCnDn(p, q, 1), name = "jacobiamplitude")
            Case "jacobizeta" : If two Then Return t.PluralJacobiZeta(p, q)
            Case "heumanlambda" : If two Then Return t.PluralHeumanLambda(p, q)
            Case "airyai" : If one Then Return t.PluralAiryAi(p)
            Case "airybi" : If one Then Return t.PluralAiryBi(p)
            Case "airyaiderivative" : If one Then Return t.PluralAiryAiDerivative(p)
            Case "airybiderivative" : If one Then Return t.PluralAiryBiDerivative(p)
            Case "angere" : If two Or n = 3 Then Return t.PluralAngerE(p, q, If(two, New Plural(1000, 0), r))
            Case "angerj" : If two Or n = 3 Then Return t.PluralAngerJ(p, q, If(two, New Plural(8000, 0), r))
            Case "besseli" : If two Or n = 3 Then Return t.PluralBesselI(p, q, If(two, New Plural(2000, 0), r))
            Case "besselj" : If two Or n = 3 Then Return t.PluralBesselJ(p, q, If(two, New Plural(2000, 0), r))
            Case "besselk" : If two Or n = 3 Then Return t.PluralBesselK(p, q, If(two, New Plural(2000, 0), r))
            Case "bessely" : If two Or n = 3 Then Return t.PluralBesselY(p, q, If(two, New Plural(2000, 0), r))
            Case "cosineintegral" : If one Then Return t.PluralCi(p)
            Case "coulombwavef" : If n = 3 Or n = 4 Then Return t.PluralCoulombWaveF(p, q, r, s)
            Case "digamma" : If one Then Return t.PluralDiffGamma(p)
            Case "dawsonintegral" : If one Then Return t.PluralDawsonIntegral(p)
            Case "dirichleteta" : If one Then Return t.PluralDirichlet(p, False)
            Case "dirichletlambda" : If one Then Return t.PluralDirichlet(p, True)
            Case "doublefactorial" : If one Then Return t.PluralDoubleFactorial(p)
            Case "dilogarithmintegral" : If one Then Return p.PluralDilogarithmIntegral()
            Case "erf" : If one Then Return t.PluralErf(p)
            Case "erfc" : If one Then Return 1 - t.PluralErf(p)
            Case "erfi" : If one Then p = t.PluralErf(New Plural(-p.Imag, p.Real)) : Return New Plural(p.Imag, -p.Real)
            Case "ei", "exponentialintegral" : If one Then Return t.PluralEi(p)
            Case "erdelyig" : If one Then Return p.PluralErdelyiG
            Case "fresnelcosineintegral" : If one Then Return t.PluralFresnelCosineIntegral(p)
            Case "fresnelsineintegral" : If one Then Return t.PluralFresnelSineIntegral(p)
            Case "gamma" : If one Then Return t.PluralGamma(p)
            Case "gammaincompletelower" : If two Then Return t.PluralGammaLower(p, q)
            Case "gammaincompleteupper" : If two Then Return t.PluralGammaUpper(p, q)
            Case "hankel1" : If two Or n = 3 Then Return p.PluralHankel(p, q, True, r)
            Case "hankel2" : If two Or n = 3 Then Return p.PluralHankel(p, q, False, r)
            Case "harmonischezahlen" : If one Then Return p.PluralHarmonischeZahlen(p)
            Case "hurwitzzeta" : If two Then Return p.PluralHurwitzZeta(p, q)
            Case "hyperfactorial" : If one Then Return p.PluralHyperFactorial(p)
            Case "hyperboliccosineintegral" : If one Then Return p.PluralChi(p)
            Case "hyperbolicsineintegral" : If one Then Return p.PluralShi(p)
            Case "hypergeometric2f1" : If n = 4 Then Return p.Hypergeometric2F1(p, q, r, s, 4000, False)
            Case "hypergeometricm" : If n = 3 Or n = 4 Then Return p.PluralConfluentHypergeometricM(p, q, r, s)
            Case "hypergeometricu" : If n = 3 Or n = 4 Then Return p.PluralConfluentHypergeometricU(p, q, r, s)
            Case "kelvinbei" : If two Or n = 3 Then Return t.PluralKelvinBei(p, q, r)
            Case "kelvinber" : If two Or n = 3 Then Return t.PluralKelvinBer(p, q, r)
            Case "kelvinker" : If two Or n = 3 Then Return t.PluralKelvin_KerOrKei(p, q, r, True)
            Case "kelvinkei" : If two Or n = 3 Then Return t.PluralKelvin_KerOrKei(p, q, r, False)
            Case "lngamma" : If one Then Return t.PluralGammln(p)
            Case "logcosine" : If one Or two Then Return t.PluralLogSine(p, q) / 2
            Case "logsine" : If one Or two Then Return t.PluralLogSine(p, q)
            Case "laguerrel" : If n = 3 Or n = 4 Then Return t.PluralLaguerreL(p, q, r, s)
            Case "lambertw" : If one Then Return t.PluralLambertW(p)
            Case "li", "logarithmicintegral" : If one Then Return t.PluralLogarithmicIntegral(p)
            Case "mittagleffler" : If n = 3 Then Return MittagLeffler(p.Real, q.Real, r, 16)
            Case "polylogarithmli"
                If two Then Return t.PluralPolylogarithmLi(p, q, 1000)
                If n = 3 Then Return t.PluralPolylogarithmLi(p, q, CInt(Math.Abs(r.Real)))
            Case "riemannsiegeltheta" : If one Then Return t.PluralRiemannSiegelTheta(p)
            Case "riemannzeta" : If one Then Return t.PluralZeta(p)
            Case "struveh" : If two Or n = 3 Then Return t.PluralStruveH(p, q, r)
            Case "struvel" : If two Or n = 3 Then Return t.PluralStruveL(p, q, r)
            Case "sphericalbesselj" : If two Or n = 3 Then Return p.PluralSphericalBesselJorY(p, q, 1, r)
            Case "sphericalbessely" : If two Or n = 3 Then Return p.PluralSphericalBesselJorY(p, q, 2, r)
            Case "sphericalhankel1" : If two Or n = 3 Then Return p.PluralSphericalBesselJorY(p, q, 31, r)
            Case "sphericalhankel2" : If two Or n = 3 Then Return p.PluralSphericalBesselJorY(p, q, 32, r)
            Case "whittakerm" : If n = 3 Or n = 4 Then Return t.PluralWhittaker(p, q, r, s, True)
            Case "whittakerw" : If n = 3 Or n = 4 Then Return t.PluralWhittaker(p, q, r, s, False)
        End Select
        Throw New FormatException
    End Function

    Private Shared Function PluralAbs(ByVal z As Plural) As Double
        If z.Imag = 0 Then Return Math.Abs(z.Real)
        If z.Real = 0 Then Return Math.Abs(z.Imag)
        Return Math.Sqrt(z.Real * z.Real + z.Imag * z.Imag)
    End Function
End Class
