Imports System.Windows.Forms

''' <summary>Dispatcher part 3 through the matrix console: one good line and one mistake per family.</summary>
Public Class Dispatch3Tests
    '输出中第一个矩阵 [...] 里的数值, 按行排列
    Private Shared Function Vals(ByVal s As String) As Double()
        Return Text.RegularExpressions.Regex.Matches(s.Substring(s.IndexOf("["), s.IndexOf("]") - s.IndexOf("[")), "-?\d+(\.\d+)?(E[+-]\d+)?").Cast(Of Text.RegularExpressions.Match).Select(Function(m) CDbl(m.Value)).ToArray
    End Function

    Private Shared Function Opened(ByVal name As String) As Boolean
        Dim t0 As Date = Now
        Do
            If OnUi(Function()
                        Application.DoEvents()
                        Return Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType.Name = name AndAlso f.Visible)
                    End Function) Then Return True
            Threading.Thread.Sleep(50)
        Loop While (Now - t0).TotalSeconds < 5
        Return False
    End Function

    '打开的三维图中满足条件的像素数
    Private Shared Function Pixels3D(ByVal hit As Func(Of FormPlot3D, Drawing.Color, Boolean)) As Integer
        Return OnUi(Function()
                        Dim p3 = Application.OpenForms.OfType(Of FormPlot3D).First
                        Dim b As New Drawing.Bitmap(p3.PictureBox_3D.Image)
                        Dim n As Integer = 0
                        For x As Integer = 0 To b.Width - 1
                            For y As Integer = 0 To b.Height - 1
                                If hit(p3, b.GetPixel(x, y)) Then n += 1
                            Next
                        Next
                        Return n
                    End Function)
    End Function

    <Fact>
    Public Sub BigNumbersKeepEveryDigit()
        Assert.Contains("d3x = ""123456789012345678901234567891""", TypeMatrix("d3x=bignumberadd(123456789012345678901234567890,1)"))
        Assert.Contains("""1.4142135624""", TypeMatrix("d3a=bignumbersqrt(2,10)"))
        Assert.Contains("""FF""", TypeMatrix("d3a=bignumber10to16(255)"))
        Assert.Contains("d3a = ""3""", TypeMatrix("d3a=bignumberlog10(1000)"))
        Assert.Contains("""10""", TypeMatrix("d3a=combination(5,2)"))
        Assert.Contains("""5""", TypeMatrix("d3a=bgeulernumber(4)"))
        Assert.Contains("""7""", TypeMatrix("d3a=bgstirling(4,2)"))
        Assert.Contains("""4""", TypeMatrix("d3a=bgmodn(2,10,12)"))
        Assert.Contains("bignumberadd的参数个数有误", TypeMatrix("bignumberadd(1)"))
        Assert.Contains("第一个参数必须为大于0的自然数:0", TypeMatrix("combination(0,1)"))
    End Sub

    <Fact>
    Public Sub ImagesRoundTripThroughAFile()
        TypeMatrix("d3img=[-1,-16777216;-8355712,-1];")
        Assert.Equal({1.0}, Vals(TypeMatrix("d3a=imageisgray(d3img)")))
        Assert.Equal({255.0, 0, 128, 255}, Vals(TypeMatrix("[d3r,d3g,d3b]=imagetoargb(d3img)")))
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3d3img.png").ToLower
        Assert.Contains("已经生产图片文件", TypeMatrix("imagewrite(d3img,""" & f & """)"))
        Assert.Equal({-1.0, -16777216, -8355712, -1}, Vals(TypeMatrix("d3y=imageread(""" & f & """)")))
        Assert.Contains("第2个参数必须为矩阵变量", TypeMatrix("imagefilter(d3img,nosuch)"))
    End Sub

    <Fact>
    Public Sub ConvolutionMultipliesPolynomials()
        TypeMatrix("d3u=[1;2];d3w=[1;1];")
        Assert.Equal({1.0, 0, 3, 0, 2, 0}, Vals(TypeMatrix("d3v=convolution(d3u,d3w)")))
        Assert.Contains("convolution的参数个数有误", TypeMatrix("convolution(d3u)"))
    End Sub

    <Fact>
    Public Sub ScatteredDataTakeTheLinearSpline()
        ' type 1, the linear spline, reproduces a plane and the chords of y = x^2
        TypeMatrix("d3x0=[0,1,0,1,0.5];d3y0=[0,0,1,1,0.5];d3f0=[0,1,1,2,1];d3qx=[0.25,0.75];d3qy=[0.25,0.5];")
        Assert.Equal({0.5, 1.25}, Vals(TypeMatrix("d3f=interpolation2d(d3x0,d3y0,d3f0,d3qx,d3qy,,,,,1)")))
        TypeMatrix("d3mx=[0;1;2];d3my=[0;1;4];d3mq=[0.5;1.5];")
        Assert.Equal({0.5, 2.5}, Vals(TypeMatrix("d3h=interpolationmultivariable(d3mx,d3my,d3mq,,,,,1)")))
    End Sub

    <Fact>
    Public Sub CentroidOfTheUnitSquare()
        TypeMatrix("d3px=[0,1,1,0];d3py=[0,0,1,1];")
        Assert.Equal({0.5, 0.5}, Vals(TypeMatrix("d3c=polycentroid(d3px,d3py)")))
        Assert.Contains("第5个参数有误:zq", TypeMatrix("geometryline(d3px,d3py,d3px,d3py,zq)"))
    End Sub

    <Fact>
    Public Sub ParallelAndPerpendicularSkewLines()
        TypeMatrix("d3la=[1,0,0];d3lb=[0,0,0];d3lc=[1,1,0];d3ld=[0,1,0];")
        Assert.Contains("2直线没有交点", TypeMatrix("geometryline(d3la,d3lb,d3lc,d3ld,1)"))
        TypeMatrix("d3ka=[1,0,0];d3kb=[0,0,0];d3kc=[3,1,2];d3kd=[3,0,2];")
        Assert.Equal({2.0}, Vals(TypeMatrix("d3ke=geometryline(d3ka,d3kb,d3kc,d3kd,3)")))
    End Sub

    <Fact>
    Public Sub FilesAndOutsideHosts()
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3bytes.bin").ToLower
        TypeMatrix("d3d=[104,105];")
        TypeMatrix("filewrite(d3d,""" & f & """)")
        Assert.Equal("hi", IO.File.ReadAllText(f))
        Assert.Equal({104.0, 105}, Vals(TypeMatrix("d3q=fileread(""" & f & """)")))
        Assert.Contains("第1个参数必须是行数为1的矩阵变量", TypeMatrix("filewrite(nosuch,""" & f & """)"))
        Assert.Contains("Matlab命令只接受参数为:on或者off的参数", TypeMatrix("matlab(maybe)"))
        Try
            Assert.Contains("Matlab已经开启", TypeMatrix("matlab(on)"))
        Finally
            Assert.Contains("Matlab调用已经关闭", TypeMatrix("matlab(off)"))
        End Try
        Assert.Contains("Cmd:>echo", TypeMatrix("d3r=cmd(echo,hi)"))
    End Sub

    <Fact>
    Public Sub PrintTextOverwritesOnceThenKeepsEveryPart()
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3print.txt").ToLower
        TypeMatrix("d3m=ones(30,30);")
        TypeMatrix("d3p=printtext(""" & f & """,d3m,0)")
        Dim t As String = IO.File.ReadAllText(f)
        Assert.StartsWith("d3m = [", t)
        Assert.Equal(900, Text.RegularExpressions.Regex.Matches(t, "\b1\b").Count)
    End Sub

    <Fact>
    Public Sub PuzzlesAndSparseMatrices()
        TypeMatrix("d3n=[1,2,3];")
        Assert.Contains("1+2+3=6", TypeMatrix("fillnumbergame2(d3n,6,0,5)"))
        Assert.Contains("第3个误差参数必须不小于0", TypeMatrix("fillnumbergame(d3n,6,-1,1)"))
        TypeMatrix("d3sa=[1,0;0,2];d3ss=sparsecreate(d3sa);")
        Assert.Equal({1.0, 0, 0, 2}, Vals(TypeMatrix("d3st=sparset(d3ss,1)")))
        Assert.Contains("参数必须是列数为3的矩阵变量", TypeMatrix("sparsesort(d3sa)"))
    End Sub

    <Fact>
    Public Sub PlotsOpenTheirWindows()
        TypeMatrix("d3gx=[0,1;0,1];d3gy=[0,0;1,1];d3gz=[1,2;3,4];")
        TypeMatrix("plot3d(d3gx,d3gy,d3gz)")
        Assert.True(Opened("FormPlot3D"))
        Dim look = OnUi(Function()
                            Dim p3 = Application.OpenForms.OfType(Of FormPlot3D).First
                            p3.ToolStripMenuItem7.PerformClick()
                            Dim dlg = Application.OpenForms.OfType(Of FormLooK).First
                            dlg.NumericUpDown1.Value = 45
                            dlg.NumericUpDown2.Value = -60
                            dlg.Button_OK.PerformClick()
                            dlg.Close()
                            Return p3.Look1 * 1000 + p3.Look2
                        End Function)
        Assert.Equal(45000 - 60, look)
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
        Assert.Contains("此函数接收的参数个数必须是3的整数倍", TypeMatrix("plot3d(d3gx,d3gy)"))
        TypeMatrix("plotdoubley(d3gx,d3gy)")
        Assert.True(Opened("FormDrawNew"))
        CloseForms(Function(w) TypeOf w Is FormDrawNew)
    End Sub

    <Fact>
    Public Sub CurveOffHidesTheCurve()
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
        TypeMatrix("d3vx=[0,1,2,3,4;0,1,2,3,4];d3vy=[0,0,0,0,0;1,1,1,1,1];d3vz=[0,1,0,1,0;1,0,1,0,1];")
        TypeMatrix("plot3d(d3vx,d3vy,d3vz)")
        Assert.True(Opened("FormPlot3D"))
        '曲线颜色的像素数
        Dim count = Function() Pixels3D(Function(p3, c) c.ToArgb = p3.DrawCurvePen(0).Color.ToArgb)
        Dim shown As Integer = count()
        OnUi(Function()
                 Dim p3 = Application.OpenForms.OfType(Of FormPlot3D).First
                 Dim obj = CType(p3.ContextMenuStrip1.Items.Cast(Of ToolStripItem).First(Function(i) i.ToolTipText = "0"), ToolStripMenuItem)
                 Dim curve = CType(obj.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "曲线"), ToolStripMenuItem)
                 Assert.Equal("关闭", curve.DropDownItems(0).Text)
                 curve.DropDownItems(0).PerformClick()
                 Return True
             End Function)
        Assert.True(count() < shown \ 10, shown & " -> " & count())
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
    End Sub

    <Fact>
    Public Sub ContourPlotDrawsLevelsThroughGridNodes()
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
        TypeMatrix("d3cx=[0,1,2,3,4;0,1,2,3,4];d3cy=[0,0,0,0,0;1,1,1,1,1];d3cw=[4,3,2,1,0;4,3,2,1,0];")
        TypeMatrix("plot3d(d3cx,d3cy,d3cw,4)")
        Assert.True(Opened("FormPlot3D"))
        '等高线的像素数: 线色为(255-k,50,k)
        Dim count = Function() Pixels3D(Function(p3, c) c.G = 50 AndAlso CInt(c.R) + c.B = 255 AndAlso c.B Mod 51 = 0)
        Dim down As Integer = count()
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
        'z=x与z=4-x的等高线互为镜像
        TypeMatrix("d3cz=[0,1,2,3,4;0,1,2,3,4];plot3d(d3cx,d3cy,d3cz,4)")
        Assert.True(Opened("FormPlot3D"))
        Assert.InRange(count(), down * 0.95, down * 1.05)
        CloseForms(Function(w) TypeOf w Is FormPlot3D)
    End Sub

    <Fact>
    Public Sub ScriptsRunAndHelpOpens()
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3code.txt").ToLower
        IO.File.WriteAllText(f, "d3i=0" & vbLf & "d3s=0" & vbLf & "loop(d3i<3)" & vbLf & "{" & vbLf & "d3i=d3i+1" & vbLf & "d3s=d3s+d3i" & vbLf & "}")
        TypeMatrix("runcode(""" & f & """)")
        Assert.Equal({6.0}, Vals(TypeMatrix("d3t=d3s+0")))
        IO.File.WriteAllText(f, "d3f=1" & vbLf & "d3g=0" & vbLf & "if(d3f)" & vbLf & "{" & vbLf & "d3g=2" & vbLf & "}")
        TypeMatrix("runcode(""" & f & """)")
        Assert.Equal({2.0}, Vals(TypeMatrix("d3t=d3g+0")))
        TypeMatrix("help(convolution)")
        Assert.True(Opened("FormHelp"))
        Assert.Equal("矩阵运算\convolution", OnUi(Function() Application.OpenForms.OfType(Of FormHelp).First.TreeView_Contents.SelectedNode?.ToolTipText))
        CloseForms(Function(w) TypeOf w Is FormHelp)
        Assert.Contains("help的参数个数有误", TypeMatrix("help(det,inv)"))
    End Sub
End Class
