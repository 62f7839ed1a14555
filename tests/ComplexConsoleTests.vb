Public Class ComplexConsoleTests
    <Fact>
    Public Sub ComplexConsoleGivesSpecialFunctionsAndPrincipalLog()
        Assert.Equal("ans = 24", TypeComplex("gamma(5)"))
        Assert.Equal("ans = 0.765197686557967", TypeComplex("besselj(0,1)"))
        Assert.Equal("ans = 3.14159265358979i", TypeComplex("log(-1)"))
    End Sub
End Class
