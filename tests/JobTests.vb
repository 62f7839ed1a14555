Imports System.Windows.Forms

Public Class JobTests
    <Fact>
    Public Sub MatrixConsoleBuildsEvaluatesAndRunsNamedCommands()
        Assert.Contains("[ 1.00000000000000    2.00000000000000", TypeMatrix("a=[1,2;3,4]"))
        Dim b As String = TypeMatrix("b=a*2+1")
        Assert.StartsWith("b =", b)
        Assert.Matches("3\.0+\s+5\.0+\s+7\.0+\s+9\.0+", b)
        Assert.Matches("ans =\s+\[-2\.0+ \]", TypeMatrix("det(a)"))
    End Sub

    <Fact>
    Public Sub SteppedRangeStopsAtItsEnd()
        Assert.Matches("^jr =\s+\[ 1\.0+    1\.60+ \]$", TypeMatrix("jr=1:0.6:2"))
        Assert.Matches("    1\.90+    2\.0+ \]$", TypeMatrix("jr=1:0.1:2"))
    End Sub

    <Fact>
    Public Sub PluralRunGivesGamma()
        Assert.Matches("^g =\s+\[ 24\.0+    0\.0+ \]$", TypeMatrix("g=pluralrun(gamma(5))"))
    End Sub

    <Fact>
    Public Sub PluralRunGivesBessel()
        Assert.Contains("[ 0.76519768655796", TypeMatrix("j=pluralrun(besselj(0,1))"))
    End Sub

    <Fact>
    Public Sub PluralRunGivesEllipticIntegral()
        Assert.Contains("[ 1.85407467730137", TypeMatrix("k=pluralrun(elliptick(0.5))"))
    End Sub

    <Fact>
    Public Sub PluralRunTakesASingleValue()
        ' The text inside pluralrun(...) as the matrix console hands it on: one value, no function name
        OnUi(Function()
                 Calculator().PluralRun("2.5", "jpz")
                 Return True
             End Function)
        Assert.Equal({2.5, 0.0}, ValueOf("jpz").Cast(Of Double))
    End Sub

    <Fact>
    Public Sub SavedVariablesImportBack()
        ' A path holding "\" is taken as it is (MONO_IOMAP maps it); one without opens a save dialog.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, "jobsave.txt")
        TypeMatrix("jsa=[1,2;3,4.5]")
        Assert.Contains("数据已经保存到", TypeMatrix("savedata(jsa,""" & path.Replace("/", "\") & """)"))
        TypeMatrix("die(jsa)")
        TypeMatrix("importdata(""" & path.Replace("/", "\") & """)")
        Assert.Matches("3\.0+\s+4\.50+ \]", TypeMatrix("jsb=jsa+0"))
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub DigitFilesGivePiAndE()
        Assert.Equal("gp = ""3.1415926535""", TypeMatrix("gp=getpi(10)"))
        Assert.Equal("ge = ""2.71828""", TypeMatrix("ge=gete(5)"))
    End Sub

    <Fact>
    Public Sub ComplexConsoleKeepsVariables()
        Assert.Equal("z = 3 + 4i", TypeComplex("z=3+4*i"))
        Assert.Equal("ans = 5", TypeComplex("abs(z)"))
    End Sub
End Class

Public Class MenuTests
    <Fact>
    Public Sub MenusOpenEveryWindowWithItsResources()
        Dim f = Calculator()
        OnUi(Function()
                 For Each item In {f.ToolStripMenuItem1, f.ToolStripMenuItem20, f.选项ToolStripMenuItem, f.关于本程序ToolStripMenuItem, f.ToolStripMenuItem9}
                     item.PerformClick()
                 Next
                 Return True
             End Function)
        Threading.Thread.Sleep(1500)
        Dim names = OnUi(Function() Application.OpenForms.Cast(Of Form).Select(Function(w) w.Name).ToArray())
        For Each n In {"FormProgram", "FormPlotData", "FormSet", "FormDescription", "FormFind"}
            Assert.Contains(n, names)
        Next
        TypeMatrix("px=[1,2,3]")
        TypeMatrix("py=[4,5,6]")
        TypeMatrix("fplot(px,py)")
        Threading.Thread.Sleep(500)
        Assert.Equal(3, OnUi(Function() Application.OpenForms.OfType(Of FormFPlot).Single().Curves()(0)(0).Length))
        Assert.Equal("科学计算器V8.0", OnUi(Function() Application.OpenForms("FormDescription").Controls("Label_Name").Text))
        CloseForms(Function(x) x IsNot f)
    End Sub
End Class

Public Class ImplicitTests
    <Fact>
    Public Sub ImplicitFunctionFindsTheCircleAndTheSphere()
        Dim circle As String = TypeMatrix("ic=implicitfunction(""x^2+y^2-1"",-2,2,20,-2,2,20)")
        Assert.Matches("ic =\s+\[-1\.0+\s+1\.0+\s+-1\.0+\s+1\.0+ \]", circle)
        Dim sphere As String = TypeMatrix("is=implicitfunction(""x^2+y^2+z^2-1"",-2,2,8,-2,2,8,-2,2,8,20)")
        Assert.Matches("is =\s+\[-1\.0+\s+1\.0+\s+-1\.0+\s+1\.0+\s+-1\.0+\s+1\.0+ \]", sphere)
        Assert.Contains("无法绘制图形", TypeMatrix("implicitfunction(""x^2+y^2+1"",-2,2,20,-2,2,20)"))
    End Sub
End Class
