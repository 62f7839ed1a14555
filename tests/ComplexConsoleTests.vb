Public Class ComplexConsoleTests
    <Fact>
    Public Sub ComplexConsoleGivesSpecialFunctionsAndPrincipalLog()
        Assert.Equal("ans = 24", TypeComplex("gamma(5)"))
        Assert.Equal("ans = 3.14159265358979i", TypeComplex("log(-1)"))
    End Sub
End Class
