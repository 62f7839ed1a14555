Public Class FitTests
    Private ReadOnly C As New ClassMatrix

    <Fact>
    Public Sub RootFindersConvergeAndReportFailure()
        Dim r = C.SolveRootNewton("x^3-2*x-5", "x", "2", "1e-12", "100", "3").Split(","c)
        Assert.Equal(2.0945514815423265, CDbl(r(0)), 9)
        Dim s = C.SolveRootSteffensen("cos(x)-x", "x", "0.5", "1e-12", "100").Split(","c)
        Assert.Equal(0.7390851332151607, CDbl(s(0)), 9)
        Assert.Equal("", C.SolveRootNewton("x^2+1", "x", "0", "1e-12", "50", "2"))
        Assert.Equal("", C.SolveRootNewton("x^^2", "x", "1", "1e-12", "50", "2"))
        Assert.Equal("", C.SolveRootSteffensen("x-1", "x", "abc", "1e-12", "50"))
    End Sub
End Class
