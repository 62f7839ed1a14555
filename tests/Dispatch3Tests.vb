Imports System.Windows.Forms

''' <summary>Dispatcher part 3 through the matrix console: one good line and one mistake per family.</summary>
Public Class Dispatch3Tests
    '每行另起一行输入(符号结果的富文本插入后, 框尾的换行不一定还在); 关掉高亮, 因为 Mono 下 DispContant 的高亮路径丢掉消息
    Private Shared Function T(ByVal line As String) As String
        OnUi(Function()
                 Calculator.RichTextBox_math1.AppendText(vbLf)
                 Return 0
             End Function)
        Return TypeMatrix(line)
    End Function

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

    Private Shared Sub CloseAll(ByVal name As String)
        OnUi(Function()
                 For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = name).ToList
                     f.Close()
                 Next
                 Return 0
             End Function)
    End Sub

    <Fact>
    Public Sub BigNumbersKeepEveryDigit()
        Assert.Contains("x = ""123456789012345678901234567891""", T("x=bignumberadd(123456789012345678901234567890,1)"))
        Assert.Contains("""1.4142135624""", T("bignumbersqrt(2,10)"))
        Assert.Contains("""FF""", T("bignumber10to16(255)"))
        Assert.Contains("ans = ""3""", T("bignumberlog10(1000)"))
        Assert.Contains("""10""", T("combination(5,2)"))
        Assert.Contains("""5""", T("bgeulernumber(4)"))
        Assert.Contains("""7""", T("bgstirling(4,2)"))
        Assert.Contains("""4""", T("bgmodn(2,10,12)"))
        Assert.Contains("bignumberadd的参数个数有误", T("bignumberadd(1)"))
        Assert.Contains("第一个参数必须为大于0的自然数:0", T("combination(0,1)"))
    End Sub

    <Fact>
    Public Sub ImagesRoundTripThroughAFile()
        T("img=[-1,-16777216;-8355712,-1];")
        Assert.Equal({1.0}, Vals(T("imageisgray(img)")))
        Assert.Equal({255.0, 0, 128, 255}, Vals(T("[r,g,b]=imagetoargb(img)")))
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3img.png").ToLower
        Assert.Contains("已经生产图片文件", T("imagewrite(img,""" & f & """)"))
        Assert.Equal({-1.0, -16777216, -8355712, -1}, Vals(T("y=imageread(""" & f & """)")))
        Assert.Contains("第2个参数必须为矩阵变量", T("imagefilter(img,nosuch)"))
    End Sub

    <Fact>
    Public Sub ConvolutionMultipliesPolynomials()
        T("u=[1;2];w=[1;1];")
        Assert.Equal({1.0, 0, 3, 0, 2, 0}, Vals(T("v=convolution(u,w)")))
        Assert.Contains("convolution的参数个数有误", T("convolution(u)"))
    End Sub

    <Fact>
    Public Sub CentroidOfTheUnitSquare()
        T("px=[0,1,1,0];py=[0,0,1,1];")
        Assert.Equal({0.5, 0.5}, Vals(T("c=polycentroid(px,py)")))
        Assert.Contains("第5个参数有误:zq", T("geometryline(px,py,px,py,zq)"))
    End Sub

    <Fact>
    Public Sub FilesAndOutsideHosts()
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3bytes.bin").ToLower
        T("d=[104,105];")
        T("filewrite(d,""" & f & """)")
        Assert.Equal("hi", IO.File.ReadAllText(f))
        Assert.Equal({104.0, 105}, Vals(T("q=fileread(""" & f & """)")))
        Assert.Contains("第1个参数必须是行数为1的矩阵变量", T("filewrite(nosuch,""" & f & """)"))
        Assert.Contains("Matlab命令只接受参数为:on或者off的参数", T("matlab(maybe)"))
        Try
            Assert.Contains("Matlab已经开启", T("matlab(on)"))
        Finally
            Assert.Contains("Matlab调用已经关闭", T("matlab(off)"))
        End Try
        Assert.Contains("Cmd:>echo", T("r=cmd(echo,hi)"))
    End Sub

    <Fact>
    Public Sub PuzzlesAndSparseMatrices()
        T("n3=[1,2,3];")
        Assert.Contains("1+2+3=6", T("fillnumbergame2(n3,6,0,5)"))
        Assert.Contains("第3个误差参数必须不小于0", T("fillnumbergame(n3,6,-1,1)"))
        T("sa=[1,0;0,2];ss=sparsecreate(sa);")
        Assert.Equal({1.0, 0, 0, 2}, Vals(T("st=sparset(ss,1)")))
        Assert.Contains("参数必须是列数为3的矩阵变量", T("sparsesort(sa)"))
    End Sub

    <Fact>
    Public Sub PlotsOpenTheirWindows()
        T("gx=[0,1;0,1];gy=[0,0;1,1];gz=[1,2;3,4];")
        T("plot3d(gx,gy,gz)")
        Assert.True(Opened("FormPlot3D"))
        CloseAll("FormPlot3D")
        Assert.Contains("此函数接收的参数个数必须是3的整数倍", T("plot3d(gx,gy)"))
        T("plotdoubley(gx,gy)")
        Assert.True(Opened("FormDrawNew"))
        CloseAll("FormDrawNew")
    End Sub

    <Fact>
    Public Sub ScriptsRunAndHelpOpens()
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath, "d3code.txt").ToLower
        IO.File.WriteAllText(f, "i=0" & vbLf & "s=0" & vbLf & "loop(i<3)" & vbLf & "{" & vbLf & "i=i+1" & vbLf & "s=s+i" & vbLf & "}")
        T("runcode(""" & f & """)")
        Assert.Equal({6.0}, Vals(T("t=s+0")))
        T("help(convolution)")
        Assert.True(Opened("FormHelp"))
        Assert.Equal("矩阵运算\convolution", OnUi(Function() Application.OpenForms.OfType(Of FormHelp).First.TreeView_Contents.SelectedNode?.ToolTipText))
        CloseAll("FormHelp")
        Assert.Contains("help的参数个数有误", T("help(det,inv)"))
    End Sub
End Class
