''' <summary>Slips of the first commit in commands that build formulas or read shaped inputs, typed into the matrix console.</summary>
Public Class FormulaSlipTests
    <Fact>
    Public Sub UnknownNamedYAndProductPowersBuildValidFormulas()
        TypeMatrix("sbt=[1,3]")
        TypeMatrix("sby=[1,0]")
        Dim r = TypeValues("[sba,sbb]=odesolverk4(""y,-x"",""x,y"",sbt,sby,0,1e-10,20)")
        Assert.Equal(Math.Cos(3), r(0)(1), 7)
        Assert.Equal(-Math.Sin(1), r(1)(0), 7)
        Assert.Contains("sbs = ""(((x1*y1)*(x2*y2)*(x3*y3))^2)""", TypeMatrix("sbs=symsummul(""x*y"",""x,y"",1,3,2,1)"))
        Assert.Contains("sbs = ""(((x1*y1)*(x2*y2))^(-1))""", TypeMatrix("sbs=symsummul(""x*y"",""x,y"",1,2,-1,1)"))
    End Sub

    <Fact>
    Public Sub WaveModelMustBeOneByFive()
        TypeMatrix("sbm=[0,10,0]")
        TypeMatrix("sbn=[0;10;0;0;0]")
        Assert.Contains("第3个参数必须为1*5的矩阵变量", TypeMatrix("sbw=dynamicwave1d(3,2,sbm,""x"",2,1,0,4,1,100)"))
        Assert.Contains("第3个参数必须为1*5的矩阵变量", TypeMatrix("sbw=dynamicwave1d(3,2,sbn,""x"",2,1,0,4,1,100)"))
    End Sub

    <Fact>
    Public Sub GeometryTurnsByDegreesAndEvaluatesNegativeX()
        TypeMatrix("sbr=coortransf(1,0,,90)")
        Assert.Equal(0, ValueOf("sbrx")(0, 0), 12)
        Assert.Equal(-1, ValueOf("sbry")(0, 0), 12)
        TypeMatrix("sbp=[1,2,3]")
        TypeMatrix("sbq=[0,0,1]")
        Assert.Equal({0.4, 0.8, 1.8}, TypeValues("sbi=geometrylineinterface(sbp,sbq,""x+y+z-3"",3)")(0).Select(Function(v) Math.Round(v, 9)))
        TypeMatrix("geometryplot(""x^2"",-9,x,1)")
        Try
            Dim c = OnUi(Function() System.Windows.Forms.Application.OpenForms.OfType(Of FormFPlot).Single().Curves())
            Assert.Equal(361, c(0)(1)(0), 9)
            Assert.Equal(81, c(1)(1)(10), 6)
        Finally
            CloseForms(Function(w) TypeOf w Is FormFPlot)
        End Try
    End Sub
End Class
