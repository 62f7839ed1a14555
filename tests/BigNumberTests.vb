Imports System.Numerics

Public Class BigNumberTests
    Private ReadOnly Fn As New ClassMatrix

    ' |a - b| < 10^-k, by the big-number subtraction itself.
    Private Sub Near(ByVal a As String, ByVal b As String, ByVal k As Integer)
        Dim d As String = Fn.BigNumberRun(a, b, 0, 2).TrimStart("-"c)
        Assert.True(d = "0" OrElse d.StartsWith("0." & New String("0"c, k)), a & " vs " & b)
    End Sub

    Private Function Limbs(ByVal s As String) As Long()
        Dim x() As Long = Nothing
        Fn.BigNumberGetArry(s, x)
        Return x
    End Function

    Private Const Pi50 As String = "3.14159265358979323846264338327950288419716939937510"

    <Fact>
    Public Sub ParsingAndLimbLayout()
        Dim ip As String = "", dp As String = "", pos As Boolean
        Assert.True(Fn.BigNumberGet(" -007.5000 ", ip, dp, pos))
        Assert.Equal({"7", "5"}, {ip, dp})
        Assert.False(pos)
        Assert.True(Fn.BigNumberGet("-0.0", ip, dp, pos))
        Assert.True(pos)
        Assert.False(Fn.BigNumberGet("1e5", ip, dp, pos))
        Assert.False(Fn.BigNumberGet("-.", ip, dp, pos))
        Assert.Equal(New Long() {5, 12}, Limbs("12000000005"))
        Assert.Equal(New Long() {0}, Limbs("000"))
        Assert.Equal("12000000005", Fn.BigNumberToString(New Long() {5, 12}))
    End Sub

    <Fact>
    Public Sub RunArithmeticCodes()
        Assert.Equal("0.3", Fn.BigNumberRun("0.1", "0.2", 0, 1))
        Assert.Equal("-0.5", Fn.BigNumberRun("1", "1.5", 0, 2))
        Assert.Equal("999999999999999999999999999999999999999999999999999999999999",
                     Fn.BigNumberRun("1000000000000000000000000000001", "999999999999999999999999999999", 0, 3))
        Assert.Equal("-3", Fn.BigNumberRun("-1.5", "2", 0, 3))
        Assert.Equal("0.33333", Fn.BigNumberRun("1", "3", 5, 4))
        Assert.Equal("-0.667", Fn.BigNumberRun("-2", "3", 3, 4))
        Assert.Equal("", Fn.BigNumberRun("1", "0", 5, 4))
        Assert.Equal("", Fn.BigNumberRun("x", "1", 5, 1))
        Assert.Equal("3.375", Fn.BigNumberRun("1.5", "3", 0, 5))
        Assert.Equal("0.25", Fn.BigNumberRun("2", "-2", 4, 5))
        Assert.Equal("", Fn.BigNumberRun("2", "0.5", 4, 5))
        Assert.Equal("-3", Fn.BigNumberRun("-7", "2", 0, 6))
        Assert.Equal("-1", Fn.BigNumberRun("-7", "2", 0, 7))
        Assert.Equal("1.5", Fn.BigNumberRun("7.5", "2", 0, 7))
        Assert.Equal("1.41421356237309504880168872420969807856967187537695", Fn.BigNumberRun("2", "", 50, 0))
        Assert.Equal("", Fn.BigNumberRun("-4", "", 5, 0))
        Assert.Equal("-3", Fn.BigNumberRun("-27", "3", 10, 8))
        Assert.Equal("1.122", Fn.BigNumberRun("2", "6", 3, 8))
        Assert.Equal("", Fn.BigNumberRun("2", "3", 3, 9))
    End Sub

    <Fact>
    Public Sub Log10ByDividingByLn10()
        ' The caller divides ln x by the ln 10 digits in MyLog10 at 300 places.
        Dim r As String = Fn.BigNumberRun(Fn.BigNumberLog("1000"), Fn.BigNumberLog("10"), 300, 4)
        Assert.Equal("3", Fn.BigNumberRun(r, "1", 290, 4))
        Assert.Equal("", Fn.BigNumberLog("0"))
        Assert.Equal("", Fn.BigNumberLog("-2"))
        Assert.StartsWith("0.69314718055994530941723212145817656807550013436025", Fn.BigNumberLog("2"))
        Assert.StartsWith("-921.03403719761827360719658187374568304044059545150919", Fn.BigNumberLog("0." & New String("0"c, 399) & "1"))
    End Sub

    <Fact>
    Public Sub BaseConversions()
        Assert.Equal("11.625", Fn.Cov_2_10_16("1011.101", 10, 1))
        Assert.Equal("1011.101", Fn.Cov_2_10_16("11.625", 10, 2))
        Assert.Equal("0.00011001", Fn.Cov_2_10_16("0.1", 8, 2))
        Assert.Equal("-255", Fn.Cov_2_10_16("-ff", 0, 3))
        Assert.Equal("FF", Fn.Cov_2_10_16("255", 0, 4))
        Assert.Equal("F", Fn.Cov_2_10_16("1111", 0, 5))
        Assert.Equal("1010.1", Fn.Cov_2_10_16("A.8", 5, 6))
        Assert.Equal("", Fn.Cov_2_10_16("102", 0, 1))
        Assert.Equal("", Fn.Cov_2_10_16("1", 0, 7))
    End Sub

    <Fact>
    Public Sub PiAndETruncated()
        Assert.Equal(Pi50, Fn.BigNumberGetPi(50))
        Assert.Equal("2.71828182845904523536028747135266249775724709369995", Fn.BigNumberGetE(50))
        Assert.Equal("3.1", Fn.BigNumberGetPi(1))
        Assert.Equal("", Fn.BigNumberGetPi(0))
    End Sub

    <Fact>
    Public Sub InverseTrigIdentities()
        Dim pi As String = Fn.BigNumberGetPi(299)
        Near(Fn.BigNumberRun(Fn.BigNumberArctan("1"), "4", 0, 3), pi, 295)
        Near(Fn.BigNumberRun(Fn.BigNumberArccot("-1"), "4", 0, 3), Fn.BigNumberRun(pi, "3", 0, 3), 295)
        Near(Fn.BigNumberRun(Fn.BigNumberArcsin("1"), "2", 0, 3), pi, 295)
        Near(Fn.BigNumberRun(Fn.BigNumberArccos("0.5"), "3", 0, 3), pi, 295)
        Near(Fn.BigNumberArctan("-1000000"), Fn.BigNumberRun(Fn.BigNumberArctan("0.000001"), Fn.BigNumberRun(pi, "2", 305, 4), 0, 2), 295)
        Assert.Equal("0", Fn.BigNumberArcsin("0"))
        Assert.Equal("", Fn.BigNumberArcsin("1.0001"))
        Assert.Equal("", Fn.BigNumberArccos("-2"))
        Assert.StartsWith("1.570796326763273842629637898319761189", Fn.BigNumberArcsin("0.9999999999999999999995"))
    End Sub

    <Fact>
    Public Sub ExpAndTrigValues()
        Near(Fn.BigNumberExp("1"), Fn.BigNumberGetE(299), 295)
        Near(Fn.BigNumberExp(Fn.BigNumberLog("2")), "2", 295)
        Assert.StartsWith("26881171418161354484126255515800135873611118.7737419224", Fn.BigNumberExp("100"))
        Assert.Equal("0", Fn.BigNumberExp("-1000"))
        Assert.Equal("", Fn.BigNumberExp("2400"))
        Assert.StartsWith("0.84147098480789650665250232163029899962256306079837", Fn.BigNumberTriCal("1", 0))
        Assert.StartsWith("1.55740772465490223050697480745836017308725077238152", Fn.BigNumberTriCal("1", 2))
        Assert.StartsWith("-0.85220084976718880177", Fn.BigNumberTriCal("10000000000000000000000", 0))
        Assert.Equal("-1", Fn.BigNumberTriCal(Fn.BigNumberGetPi(320), 1))
        Dim s As String = Fn.BigNumberTriCal("10", 0), c As String = Fn.BigNumberTriCal("10", 1)
        Near(Fn.BigNumberRun(Fn.BigNumberRun(s, s, 0, 3), Fn.BigNumberRun(c, c, 0, 3), 0, 1), "1", 295)
        Near(Fn.BigNumberTriCal("0.5", 3), Fn.BigNumberRun("1", Fn.BigNumberTriCal("0.5", 2), 300, 4), 290)
        Near(Fn.BigNumberTriCal("0.5", 4), Fn.BigNumberRun("1", Fn.BigNumberTriCal("0.5", 1), 300, 4), 290)
        Assert.Equal("", Fn.BigNumberTriCal("0", 3))
        Assert.Equal("", Fn.BigNumberTriCal("1", 5))
    End Sub

    <Fact>
    Public Sub HyperbolicAndInverses()
        Assert.StartsWith("1.17520119364380145688238185059560081515571798133409", Fn.BigNumberHyperbolic("1", 1))
        Assert.StartsWith("1.54308063481524377847790562075706168260152911236586", Fn.BigNumberHyperbolic("1", 2))
        Assert.StartsWith("-0.7615941559557648881194582826047935904127685972579365", Fn.BigNumberHyperbolic("-1", 4))
        Near(Fn.BigNumberHyperbolic("1", 8), Fn.BigNumberRun("1", Fn.BigNumberHyperbolic("1", 4), 300, 4), 290)
        Assert.Equal("1", Fn.BigNumberHyperbolic("1000", 4))
        Assert.Equal("", Fn.BigNumberHyperbolic("0", 8))
        Assert.StartsWith("0.88137358701954302523260932497979230902816032826163", Fn.BigNumberHyperbolic("1", -1))
        Assert.StartsWith("-0.88137358701954302523260932497979230902816032826163", Fn.BigNumberHyperbolic("-1", -1))
        Assert.Equal("0", Fn.BigNumberHyperbolic("1", -2))
        Assert.Equal("", Fn.BigNumberHyperbolic("0.5", -2))
        Dim half As String = Fn.BigNumberRun(Fn.BigNumberLog("3"), "2", 300, 4)
        Near(Fn.BigNumberHyperbolic("0.5", -4), half, 295)
        Near(Fn.BigNumberHyperbolic("-2", -8), "-" & half, 295)
        Assert.Equal("", Fn.BigNumberHyperbolic("1", -4))
        Assert.Equal("", Fn.BigNumberHyperbolic("1", -8))
    End Sub

    <Fact>
    Public Sub GammaValuesAndPoles()
        Dim f As BigInteger = 1
        For i As Integer = 2 To 100 : f *= i : Next
        Assert.Equal(f.ToString, Fn.BigNumberGamma("101"))
        Dim rootPi As String = Fn.BigNumberRun(Fn.BigNumberGetPi(310), "", 300, 0)
        Near(Fn.BigNumberGamma("0.5"), rootPi, 295)
        Near(Fn.BigNumberGamma("-0.5"), Fn.BigNumberRun("-2", rootPi, 0, 3), 295)
        Near(Fn.BigNumberGamma("-2.5"), Fn.BigNumberRun(Fn.BigNumberRun("-8", rootPi, 0, 3), "15", 310, 4), 295)
        Assert.Equal("", Fn.BigNumberGamma("0"))
        Assert.Equal("", Fn.BigNumberGamma("-3"))
        Assert.Equal("", Fn.BigNumberGamma("1000"))
    End Sub

    <Fact>
    Public Sub ExactFractionsProductsAndPowers()
        Assert.Equal("3/4", Fn.BigNumberToFraction("0.75"))
        Assert.Equal("-5/2", Fn.BigNumberToFraction("-2.50"))
        Assert.Equal("3", Fn.BigNumberToFraction("3.0"))
        Assert.Equal("120", Fn.BigNumberContinueMul("1", 1, 5))
        Assert.Equal("1.875", Fn.BigNumberContinueMul("0.5", 1, 3))
        Assert.Equal("0", Fn.BigNumberContinueMul("3", -1, 4))
        Assert.Equal("1", Fn.BigNumberContinueMul("7", 2, 0))
        Assert.Equal("1.331", Fn.BigNumberPow6("1.1", "3"))
        Assert.Equal("1267650600228229401496703205376", Fn.BigNumberPow6("2", "100"))
        Assert.Equal("", Fn.BigNumberPow6("2", "-1"))
        Assert.Equal("100891344545564193334812497256", Fn.BigNumberToString(Fn.BigNumberCombination(100, 50)))
        Assert.Equal(New Long() {10}, Fn.BigNumberCombination(5, 3))
        Assert.Null(Fn.BigNumberCombination(3, 5))
        Assert.Equal(New Long() {2378}, Fn.BigNumberGetPellNumber(10))
        Assert.Equal(New Long() {0}, Fn.BigNumberGetPellNumber(0))
    End Sub

    <Fact>
    Public Sub DivisionAndModularPower()
        Dim q() As Long = Nothing, r() As Long = Nothing
        Assert.True(Fn.BigNumberDiv_(New Long() {5, 12}, New Long() {1000}, q, r))
        Assert.Equal(New Long() {12000000}, q)
        Assert.Equal(New Long() {5}, r)
        Assert.False(Fn.BigNumberDiv_(New Long() {5}, New Long() {0}, q, r))
        Assert.Equal(New Long() {24}, Fn.BigNumberModAll(New Long() {2}, New Long() {10}, New Long() {1000}))
        ' Fermat: a^(p-1) = 1 mod the prime p = 1000000007.
        Assert.Equal(New Long() {1}, Fn.BigNumberModAll(Limbs("123456789123456789"), Limbs("1000000006"), Limbs("1000000007")))
    End Sub

    <Fact>
    Public Sub GcdAndLinearDiophantine()
        Dim P() As Long = Nothing, n() As Long = Nothing, Q() As Long = Nothing, bl, bl0 As Boolean
        Fn.BigNumberExtendGCD(Limbs("240"), Limbs("46"), P, n, Q, bl, bl0)
        Dim u As BigInteger = If(bl, 1, -1) * New BigInteger(P(0)), v As BigInteger = If(bl0, 1, -1) * New BigInteger(n(0))
        Assert.Equal(New Long() {2}, Q)
        Assert.Equal(New BigInteger(2), 240 * u + 46 * v)
        Assert.Equal(1, Fn.BigNumberIndeterminateEquation21(Limbs("6"), Limbs("9"), Limbs("21"), True, True, True, P, n, bl, bl0))
        Assert.Equal({2L, 1L}, {P(0), n(0)})
        Assert.True(bl And bl0)
        Assert.Equal(1, Fn.BigNumberIndeterminateEquation21(Limbs("6"), Limbs("9"), Limbs("21"), False, True, True, P, n, bl, bl0))
        Assert.Equal({1L, 3L}, {P(0), n(0)})
        Assert.Equal(1, Fn.BigNumberIndeterminateEquation21(Limbs("4"), Limbs("0"), Limbs("8"), True, True, False, P, n, bl, bl0))
        Assert.Equal(2L, P(0))
        Assert.False(bl)
        Assert.Equal(0, Fn.BigNumberIndeterminateEquation21(Limbs("6"), Limbs("9"), Limbs("20"), True, True, True, P, n, bl, bl0))
        Assert.Equal(0, Fn.BigNumberIndeterminateEquation21(Limbs("0"), Limbs("0"), Limbs("1"), True, True, True, P, n, bl, bl0))
    End Sub

    Private Function Cong(ByVal ParamArray eq() As String) As String
        Dim x(eq.Length - 1), y(eq.Length - 1), e(eq.Length - 1) As ClassBgInteger
        For i As Integer = 0 To eq.Length - 1
            Dim p() As String = eq(i).Split(","c)
            x(i) = New ClassBgInteger With {.Value = Limbs(p(0))}
            y(i) = New ClassBgInteger With {.Value = Limbs(p(1))}
            e(i) = New ClassBgInteger With {.Value = Limbs(p(2))}
        Next
        Dim c As New ClassBgInteger, d As New ClassBgInteger, f As New ClassBgInteger, n As New ClassBgInteger
        If Not Fn.BgLinearCongruenceEquation(x, y, e, c, d, f, n) Then Return "none"
        Return String.Join(" ", {n, c, d, f}.Select(Function(b) Fn.BigNumberToString(b.Value)))
    End Function

    <Fact>
    Public Sub LinearCongruenceSystems()
        Assert.Equal("23 105 105 1", Cong("1,2,3", "1,3,5", "1,2,7"))
        Assert.Equal("2 3 6 2", Cong("2,4,6"))
        Assert.Equal("5 12 24 2", Cong("3,3,4", "1,5,6", "2,2,8"))
        Assert.Equal("none", Cong("2,1,4"))
        Assert.Equal("none", Cong("1,0,2", "1,1,4"))
        Assert.Equal("none", Cong("1,1,0"))
    End Sub

    <Fact>
    Public Sub ExactExpressions()
        Assert.Equal("3802951800684688204490109616130", Fn.BgExpressRun("(2^100 + 1) * 3 - 1"))
        Assert.Equal("1/2", Fn.BgExpressRun("1/3+1/6"))
        Assert.Equal("-4", Fn.BgExpressRun("-2^2"))
        Assert.Equal("-1/4", Fn.BgExpressRun("-(2)^-2"))
        Assert.Equal("512", Fn.BgExpressRun("2^3^2"))
        Assert.Equal("7/5", Fn.BgExpressRun("0.5*4-0.6"))
        Assert.Equal("", Fn.BgExpressRun("1/(2-2)"))
        Assert.Equal("", Fn.BgExpressRun("2^(1/2)"))
        Assert.Equal("", Fn.BgExpressRun("(1+2"))
        Assert.Equal("", Fn.BgExpressRun("3+"))
    End Sub
End Class
