Imports System.Windows.Forms

''' <summary>
''' Faults seen on use, typed into the matrix console: a rank-deficient matrix, importing a symbol
''' not yet defined, nonlinarrylm type 3, the short forms of the complex solver and fit, and the
''' implicit curve and surface that the plot windows receive.
''' </summary>
Public Class SolverFaultTests
    <Fact>
    Public Sub RankDeficientMatrixHasRankPseudoInverseSingularValuesAndBasis()
        TypeMatrix("fars=[1 2 3;2 4 6;1 1 1]")
        Near({2}, TypeValues("fark=rank(fars)")(0), 0)
        Near({-0.1, -0.2, 4 / 3, 0, 0, 1 / 3, 0.1, 0.2, -2 / 3}, TypeValues("fapi=pinv(fars)")(0), 0.000000000001)
        'AᵀA 的非零特征值之和为 73、之积为 30
        Dim s() As Double = TypeValues("fasv=svd2(fars)")(0)
        Near({73, 30}, {s(0) ^ 2 + s(1) ^ 2, s(0) ^ 2 * s(1) ^ 2}, 0.000000001)
        '列空间的两个正交单位向量都与 (-2,1,0) 垂直
        Dim q() As Double = TypeValues("faor=orth(fars)")(0)
        Near({1, 1, 0, 0, 0}, {q(0) ^ 2 + q(2) ^ 2 + q(4) ^ 2, q(1) ^ 2 + q(3) ^ 2 + q(5) ^ 2, q(0) * q(1) + q(2) * q(3) + q(4) * q(5), q(2) - 2 * q(0), q(3) - 2 * q(1)}, 0.000000000001)
        Assert.Matches("^fac =\s+\[inf \]$", TypeMatrix("fac=cond2(fars)"))
    End Sub

    <Fact>
    Public Sub SingularSystemsAreRefusedAndLeaveTheOutputAlone()
        TypeMatrix("fass=[1,2;2,4]")
        TypeMatrix("fask=[5]")
        Assert.Equal("执行命令的时候出错,请确认你的矩阵非奇异.", TypeMatrix("[fask,fasl,fasu]=lup(fass)"))
        Assert.Equal("执行命令的时候出错,请确认你的矩阵非奇异.", TypeMatrix("[fask,fasl,fasu,fasv]=lupq(fass)"))
        Assert.Equal(5.0, ValueOf("fask")(0, 0))
        TypeMatrix("fasb=[1;3]")
        Assert.Equal("求解失败，请仔细检查矩阵是否有误", TypeMatrix("fasx=solveequationgauss(fass,fasb)"))
        Assert.Equal("求解失败，请仔细检查矩阵是否有误", TypeMatrix("div0(fass,fasb)"))
    End Sub

    <Fact>
    Public Sub ImportedSymbolThatIsNotDefinedComesBack()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, "faimport.txt").Replace("/", "\")
        TypeMatrix("fasy=""abc""")
        Assert.Contains("数据已经保存到", TypeMatrix("savedata(fasy,""" & path & """)"))
        TypeMatrix("die(fasy)")
        TypeMatrix("importdata(""" & path & """)")
        Assert.Equal("fasz = ""abc""", TypeMatrix("fasz=fasy"))
        IO.File.Delete(path.Replace("\", "/"))
    End Sub

    <Fact>
    Public Sub NonlinArryLMType3GivesTheUnknownsAndTheResidual()
        TypeMatrix("faf=""x^2+y^2-4,x-y""")
        TypeMatrix("fax=""x,y""")
        Dim r = TypeValues("[far,fae]=nonlinarrylm(faf,fax,1,0,1e-12,3000,2.5,3)")
        Near({Math.Sqrt(2), Math.Sqrt(2)}, r(0), 0.000001)
        Assert.True(r(1).Single() < 0.000000000001)
    End Sub

    <Fact>
    Public Sub ComplexSolveAndFitTakeTheirShortForms()
        Dim z = TypeValues("faz=nlinsolvepluralga(""z^2+1"",z)")(0)
        Near({0, 1}, {z(0), Math.Abs(z(1))}, 0.0001)
        'y = a*t+b with a = 1+2i, b = 3-i at t = k+0.5ki
        TypeMatrix("fay=[3,-1;3,1.5;3,4;3,6.5;3,9]")
        TypeMatrix("fap=[0,0;1,0.5;2,1;3,1.5;4,2]")
        Near({1, 2, 3, -1}, TypeValues("faa=nlinfitpluralga(""a*t+b"",""a,b"",""t"",fay,fap)")(0), 0.0001)
    End Sub

    <Fact>
    Public Sub ImplicitCurveAndSurfaceReachThePlotsAsSegmentsAndTriangles()
        'x²+y²=4: each pair of points is a short segment on the circle
        TypeMatrix("faic=implicitfunction(""x^2+y^2-4"",-3,3,60,-3,3,60)")
        Dim xy = OnUi(Function()
                          Dim p As FormPlot = CType(Calculator().ObjForma, FormPlot)
                          Return {p.Matrix_x(0).K1.Cast(Of Double).ToArray(), p.Matrix_y(0).K1.Cast(Of Double).ToArray()}
                      End Function)
        Assert.True(xy(0).Length > 100 AndAlso xy(0).Length Mod 2 = 0)
        For k As Integer = 0 To xy(0).Length - 1
            Assert.True(Math.Abs(Math.Sqrt(xy(0)(k) ^ 2 + xy(1)(k) ^ 2) - 2) < 0.000000001)
            If k Mod 2 = 1 Then Assert.True(Math.Abs(xy(0)(k) - xy(0)(k - 1)) + Math.Abs(xy(1)(k) - xy(1)(k - 1)) <= 0.2 + 0.000000001, "segment " & k \ 2)
        Next
        'x²+y²+z²=1: each three points are a small triangle on the sphere
        TypeMatrix("fais=implicitfunction(""x^2+y^2+z^2-1"",-2,2,8,-2,2,8,-2,2,8,30)")
        Dim p3 = OnUi(Function()
                          Dim p As FormPlot3D = CType(Calculator().ObjForma, FormPlot3D)
                          Return {p.Matrix_X(0).K1.Cast(Of Double).ToArray(), p.Matrix_Y(0).K1.Cast(Of Double).ToArray(), p.Matrix_Z(0).K1.Cast(Of Double).ToArray()}
                      End Function)
        Assert.True(p3(0).Length > 100 AndAlso p3(0).Length Mod 3 = 0)
        For k As Integer = 0 To p3(0).Length - 1
            Assert.True(Math.Abs(p3(0)(k) ^ 2 + p3(1)(k) ^ 2 + p3(2)(k) ^ 2 - 1) < 0.000001)
            Dim c As Integer = k - k Mod 3
            For d As Integer = 0 To 2
                Assert.True(Math.Abs(p3(d)(k) - p3(d)(c)) <= 0.5 + 0.000000001, "triangle " & k \ 3)
            Next
        Next
        Threading.Thread.Sleep(500)
        CloseForms(Function(f) TypeOf f Is FormPlot OrElse TypeOf f Is FormPlot3D)
    End Sub
End Class
