Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatcher part 3: big numbers, images, signal, geometry, files, puzzles, sparse matrices,
    ''' plots, scripts and help. Returns False when c is not one of its names.
    ''' </summary>
    Private Function 命令2补充3(ByVal c As String, ByVal a() As String, ByVal ans As String, ByRef e As KeyEventArgs) As Boolean
        Dim p(Math.Max(a.Length, 12) - 1) As String, i As Integer, t As Short
        For i = 0 To p.Length - 1
            p(i) = If(i < a.Length, a(i), "")
        Next
        Select Case c
            Case "bignumbersqrt", "bignumberadd", "bignumbersub", "bignumbermul", "bignumberdiv", "bignumberpow", "bignumberquotient",
                 "bignumbermod", "bignumberroot", "bignumber2to10", "bignumber10to2", "bignumber16to10", "bignumber10to16", "bignumber2to16",
                 "bignumber16to2", "bignumbersin", "bignumbercos", "bignumbertan", "bignumbercot", "bignumbersec", "numberroot", "bgrand",
                 "bignumberarctan", "bignumberarccot", "bignumberarcsin", "bignumberarccos", "bignumbercontinuemul", "bignumberlog",
                 "bignumberlog10", "factorials", "bignumbersinh", "bignumbercosh", "bignumbertanh", "bignumbercoth", "bignumberarcsinh",
                 "bignumberarccosh", "bignumberarctanh", "bignumberarccoth", "bignumberexp", "factorialspeed", "bignumbergamma",
                 "bignumbergetpi", "bignumbergete", "bignumbertofraction"
                大数命令3(c, p, a.Length)
            Case "bignumberpow2"
                If 参数有误3(c, a, 2, 2, "bignumberpow2(a,n)") Then Return True
                BigNumberPow2(p(0), p(1), ans)
            Case "combination"
                If 参数有误3(c, a, 2, 2, "combination(n,m)") Then Return True
                Combination(p(0), p(1), ans)
            Case "bgeulernumber", "bgcatalannumber", "bgpellnumber", "bgfibonaccinumber", "bglucasnumber", "bgjacobsthalnumber"
                If 参数有误3(c, a, 1, 1, c & "(n)") Then Return True
                EulerOrCatalan(p(0), ans, "", Array.IndexOf({"bgeulernumber", "bgcatalannumber", "", "", "bgpellnumber", "bgfibonaccinumber", "bglucasnumber", "bgjacobsthalnumber"}, c) + 1)
            Case "bgstirling", "bgstirling1"
                If 参数有误3(c, a, 2, 2, c & "(n,k)") Then Return True
                EulerOrCatalan(p(0), ans, GetSymMatrix(p(1)), If(c = "bgstirling", 3, 4))
            Case "bgmodn"
                If 参数有误3(c, a, 3, 3, "bgmodn(a,p,n)") Then Return True
                BgModN(p(0), p(1), p(2), ans)
            Case "bignumbergcd"
                If 参数有误3(c, a, 2, 3, "bignumbergcd(x,y) 或 bignumbergcd(a,b,c)") Then Return True
                BigNumberGCD(a, CShort(a.Length - 1))
            Case "bgintegerexpression"
                If 参数有误3(c, a, 1, 1, "bgintegerexpression(f)") Then Return True
                BgIntegerExpression(p(0))
            Case "bglinecongequation"
                If 参数有误3(c, a, 1, 99, "bglinecongequation(""x,y,md"",…)") Then Return True
                BgLineCongEquation(a)
            Case "getpi", "gete"
                If 参数有误3(c, a, 1, 1, c & "(n)") Then Return True
                GetPiOrE(p(0), Mid(c, 4), ans)

            Case "imageread"
                If 参数有误3(c, a, 1, 1, "imageread(path)") Then Return True
                ImageReadWrite("", p(0), ans)
            Case "imagewrite"
                If 参数有误3(c, a, 2, 2, "imagewrite(img,path)") Then Return True
                ImageReadWrite(p(0), p(1), "")
            Case "imagetogray"
                If 参数有误3(c, a, 4, 4, "imagetogray(img,r,g,b)") Then Return True
                ImageToGray(p(0), p(1), p(2), p(3), ans)
            Case "imagefromargb"
                If 参数有误3(c, a, 3, 4, "imagefromargb(r,g,b[,alpha])") Then Return True
                ImageFromArgb(p(0), p(1), p(2), p(3), ans)
            Case "imagetoargb", "imagetohsv", "imagetohsb", "imageisgray"
                If 参数有误3(c, a, 1, 1, c & "(img)") Then Return True
                If c = "imagetoargb" Then
                    ImageToArgb(p(0))
                ElseIf c = "imagetohsv" Then
                    ImageToHSV(p(0))
                ElseIf c = "imagetohsb" Then
                    ImageToHSB(p(0))
                Else
                    ImageIsGray(p(0), ans)
                End If
            Case "imagefromhsv"
                If 参数有误3(c, a, 3, 3, "imagefromhsv(h,s,v)") Then Return True
                ImageFromHSV(p(0), p(1), p(2))
            Case "imagetobinary"
                If 参数有误3(c, a, 5, 5, "imagetobinary(img,split,r,g,b)") Then Return True
                ImageToBinary(p(0), p(1), p(2), p(3), p(4), ans)
            Case "imageautothreshold"
                If 参数有误3(c, a, 1, 2, "imageautothreshold(img[,levels])") Then Return True
                ImageAutoThreshold(p(0), p(1))
            Case "imagefilter"
                If 参数有误3(c, a, 2, 2, "imagefilter(img,template)") Then Return True
                ImageFilter(p(0), p(1))
            Case "imagemedianfilter"
                If 参数有误3(c, a, 2, 3, "imagemedianfilter(img,n[,flag])") Then Return True
                ImageMedianFilter(p(0), p(1), p(2))
            Case "imagetemplate"
                If 参数有误3(c, a, 2, 3, "imagetemplate(n,sigma[,type])") Then Return True
                If 类型码3(p(2), 3, t) Then ImageTemplate(p(0), p(1), t)
            Case "imagefiltermatrix"
                If 参数有误3(c, a, 1, 6, "imagefiltermatrix(n[,maxr,b,ks,isover,type])") Then Return True
                ImageFilterMatrix(p(0), p(1), p(2), p(3), p(4), p(5))
            Case "imageeffect"
                If 参数有误3(c, a, 3, 4, "imageeffect(img,v1,v2[,type])") Then Return True
                If 类型码3(p(3), 4, t) Then ImageEffect(p(0), p(1), p(2), t)
            Case "imagewatermark"
                If 参数有误3(c, a, 4, 8, "imagewatermark(img,mark,x,y[,width,height,zoom,key])") Then Return True
                ImageWaterMark(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), ans)
            Case "imagehist"
                If 参数有误3(c, a, 4, 4, "imagehist(img,step,min,max)") Then Return True
                ImageHist(p(0), p(1), p(2), p(3))
            Case "maptostring"
                If 参数有误3(c, a, 1, 5, "maptostring(img[,fontsize,n,fill,space])") Then Return True
                MapToString(p(0), p(1), p(2), p(3), p(4))

            Case "dft", "idft"
                If 参数有误3(c, a, 1, 2, c & "(x[,n])") Then Return True
                DFTandIDFT(p(0), p(1), ans, If(c = "dft", 1, 2))
            Case "wavelettransform"
                If 参数有误3(c, a, 2, 3, "wavelettransform(x,levels[,type])") Then Return True
                If 类型码3(p(2), 3, t) Then WaveletTransform(p(0), p(1), t)
            Case "wavelettransforminv1"
                If 参数有误3(c, a, 2, 3, "wavelettransforminv1(ca,cd[,type])") Then Return True
                If 类型码3(p(2), 3, t) Then WaveletTransformInv1(p(0), p(1), t, ans)
            Case "wavelettransforminv2"
                If 参数有误3(c, a, 4, 5, "wavelettransforminv2(ll,lh,hl,hh[,type])") Then Return True
                If 类型码3(p(4), 5, t) Then WaveletTransformInv2(p(0), p(1), p(2), p(3), t, ans)
            Case "convolution"
                If 参数有误3(c, a, 2, 2, "convolution(a,b)") Then Return True
                Convolution(p(0), p(1), ans)
            Case "spline3"
                If 参数有误3(c, a, 3, 3, "spline3(x,y,xi)") Then Return True
                Spline3(p(0), p(1), p(2))
            Case "lagrangeinterp"
                If 参数有误3(c, a, 3, 5, "lagrangeinterp(x,y,z[,n,type])") Then Return True
                If p(4) = "" Then p(4) = "1"
                If 类型码3(p(4), 5, t) Then LagrangeInterp(p(0), p(1), p(2), p(3), CInt(t), ans)
            Case "interpolation2d"
                If 参数有误3(c, a, 5, 10, "interpolation2d(x0,y0,f0,x,y[,n,var1,var2,a,type])") Then Return True
                If 类型码3(p(9), 10, t) Then Interpolation2D(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), t)
            Case "interpolationmultivariable"
                If 参数有误3(c, a, 3, 8, "interpolationmultivariable(x0,y0,x[,var1,var2,var3,a,type])") Then Return True
                If 类型码3(p(7), 8, t) Then InterpolationMultivariable(p(0), p(1), p(2), p(3), p(4), p(5), p(6), t)
            Case "smoothgrid"
                If 参数有误3(c, a, 2, 3, "smoothgrid(a,n[,type])") Then Return True
                If 类型码3(p(2), 3, t) Then SmoothGrid(p(0), p(1), t)

            Case "coortransf"
                If 参数有误3(c, a, 1, 6, "coortransf(x,y,z,xy,yz,zx)") Then Return True
                CoorTransf(p(0), p(1), p(2), p(3), p(4), p(5), ans)
            Case "geometryline"
                If 参数有误3(c, a, 5, 5, "geometryline(p1,p2,p3,p4,type)") Then Return True
                If 类型码3(p(4), 5, t) Then GeometryLine(p(0), p(1), p(2), p(3), t, ans)
            Case "geometrylineinterface"
                If 参数有误3(c, a, 4, 4, "geometrylineinterface(point1,point2,f,type)") Then Return True
                If 类型码3(p(3), 4, t) Then GeometryLineInterFace(p(0), p(1), p(2), t, ans)
            Case "GeometryPoint"
                If 参数有误3(c, a, 2, 3, "GeometryPoint(point,line1[,line2])") Then Return True
                GeometryPoint(p(0), p(1), If(a.Length = 3, p(2), Nothing), ans)
            Case "geometryplot"
                If 参数有误3(c, a, 4, 4, "geometryplot(f,x0,x,type)") Then Return True
                GeometryPlot(p(0), p(1), p(2), p(3))
            Case "momentofinertia"
                If 参数有误3(c, a, 2, 4, "momentofinertia(x,y[,dx,dy])") Then Return True
                Momentofinertia(p(0), p(1), p(2), p(3), ans, 3)
            Case "polycentroid"
                If 参数有误3(c, a, 2, 2, "polycentroid(x,y)") Then Return True
                Momentofinertia(p(0), p(1), "", "", ans, 2)
            Case "polypoint"
                If 参数有误3(c, a, 1, 2, "polypoint(poly[,points])") Then Return True
                PolyPoint(p(0), p(1), CShort(a.Length - 1), ans)
            Case "surefacemove"
                If 参数有误3(c, a, 8, 8, "surefacemove(dx,dy,dz,gx,gy,gz,m,n)") Then Return True
                SureFaceMove(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7))
            Case "surfrota"
                If 参数有误3(c, a, 4, 6, "surfrota(x,y,z,angle[,axis,n])") Then Return True
                Dim r As Double
                If Not Double.TryParse(GetSymMatrix(p(3)), r) Then DispContant("第4个旋转角度参数有误") : Return True
                SurfRota(p(0), p(1), p(2), r, p(4), If(p(5) = "", "8", p(5)))

            Case "hash"
                If 参数有误3(c, a, 2, 2, "hash(files,type)") Then Return True
                Hash(p(0), p(1), ans)
            Case "fileread"
                If 参数有误3(c, a, 1, 1, "fileread(path)") Then Return True
                FileRead(p(0), ans)
            Case "filewrite"
                If 参数有误3(c, a, 2, 2, "filewrite(data,path)") Then Return True
                FileWrite(p(0), p(1), ans)
            Case "fileencryption"
                If a.Length = 5 Then
                    Dim y, mn As Double
                    If Not Double.TryParse(GetSymMatrix(p(2)), y) Then DispContant("第3个参数有误") : Return True
                    If Not Double.TryParse(GetSymMatrix(p(3)), mn) Then DispContant("第4个参数有误") : Return True
                    FileEncryption(GetSymMatrix(p(0)), GetSymMatrix(p(1)), y, mn, GetSymMatrix(p(4)), ans)
                ElseIf a.Length = 1 Then
                    FileEncryption2(GetSymMatrix(p(0)))
                Else
                    参数有误3(c, a, 1, 1, "fileencryption([key]) 或 fileencryption(a,x,y,min,max)")
                End If
            Case "filesplit"
                If 参数有误3(c, a, 1, 1, "filesplit([size])") Then Return True
                FileSplit(GetSymMatrix(p(0)))
            Case "filemerg"
                If 参数有误3(c, a, 1, 1, "filemerg()") Then Return True
                FileMerg()
            Case "regularexpressions"
                If 参数有误3(c, a, 2, 3, "regularexpressions(regex,path[,types])") Then Return True
                RegularExpressions(p(0), p(1), p(2), ans)
            Case "regularexpressionreplace"
                If 参数有误3(c, a, 1, 1, "regularexpressionreplace([regfile])") Then Return True
                RegularExpressionReplace(p(0))
            Case "printtext"
                If 参数有误3(c, a, 1, 999, "printtext(path,var1,…)") Then Return True
                PrintText(a)
            Case "runfile"
                RunFile(String.Join(",", a))
            Case "cmd"
                Cmd(a)
            Case "matlab"
                If 参数有误3(c, a, 1, 1, "matlab(on) 或 matlab(off)") Then Return True
                MatlabONorOFF(p(0))

            Case "kakuro"
                If 参数有误3(c, a, 1, 3, "kakuro(up[,down,ret])") Then Return True
                Kakuro(p(0), p(1), p(2), ans)
            Case "fillnumbergame", "fillnumbergame4", "fillnumbergame2", "fillnumbergame8"
                If 参数有误3(c, a, 4, 4, c & "(data,target,error,count)") Then Return True
                FillNumberGame(p(0), GetSymMatrix(p(1)), GetSymMatrix(p(3)), GetSymMatrix(p(2)), ans, Array.IndexOf({"fillnumbergame8", "fillnumbergame2", "", "fillnumbergame", "fillnumbergame4"}, c) - 2)

            Case "sparsecreate"
                If 参数有误3(c, a, 1, 2, "sparsecreate(a[,threshold])") Then Return True
                SparseCreate(p(0), p(1), ans)
            Case "sparset"
                If 参数有误3(c, a, 1, 2, "sparset(a[,type])") Then Return True
                If 类型码3(p(1), 2, t) Then SparseT(p(0), ans, t)
            Case "sparsemul"
                If 参数有误3(c, a, 2, 3, "sparsemul(a,b[,type])") Then Return True
                If 类型码3(p(2), 3, t) Then SparseMul(p(0), p(1), ans, t)
            Case "sparsesort"
                If 参数有误3(c, a, 1, 1, "sparsesort(a)") Then Return True
                SparseSort(p(0), ans)
            Case "sparsesolve"
                If 参数有误3(c, a, 2, 8, "sparsesolve(a,b[,loop,error,d,w,x0,type])") Then Return True
                If 类型码3(p(7), 8, t) Then SparseSolve(p(0), p(1), p(2), p(3), p(4), p(5), p(6), ans, CInt(t))
            Case "sparsemaxeig"
                If 参数有误3(c, a, 1, 3, "sparsemaxeig(a[,loop,error])") Then Return True
                SparseMaxEig(p(0), p(1), p(2))

            Case "plot3d"
                If a.Length Mod 3 = 1 And a.Length > 1 Then
                    If Not 类型码3(a(a.Length - 1), a.Length, t) Then Return True
                    Array.Resize(a, a.Length - 1)
                End If
                Plot3D(a, t)
            Case "implicitfunction"
                If a.Length <> 7 And (a.Length < 10 Or a.Length > 11) Then
                    参数有误3(c, a, 7, 7, "implicitfunction(f,x0,x1,nx,y0,y1,ny) 或 implicitfunction(f,x0,x1,nx,y0,y1,ny,z0,z1,nz[,deep])")
                    Return True
                End If
                ImplicitFunction(p(0), p(1), p(2), p(3), p(4), p(5), p(6), p(7), p(8), p(9), p(10), If(a.Length = 7, 2, 3))
            Case "plotdoubley"
                t = 1
                If a.Length Mod 2 = 1 And a.Length > 1 Then
                    If Not 类型码3(a(a.Length - 1), a.Length, t) Then Return True
                    Array.Resize(a, a.Length - 1)
                End If
                PlotDoubleY(a, t)
            Case "dataansysplot"
                If 参数有误3(c, a, 2, 2, "dataansysplot(data,edges)") Then Return True
                DataAnsysPlot(p(0), p(1), 0, ans)

            Case "runcode"
                If 参数有误3(c, a, 1, 1, "runcode(code|path)") Then Return True
                RunProgramCode(p(0), e)
            Case "help"
                If 参数有误3(c, a, 1, 1, "help(name)") Then Return True
                Helpommant(p(0), e)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>Routes the BigNumberFunction names to their codes; p holds the arguments padded with "", n their count.</summary>
    Private Sub 大数命令3(ByVal c As String, ByVal p() As String, ByVal n As Integer)
        Dim names() As String = {"bignumbersqrt", "bignumberadd", "bignumbersub", "bignumbermul", "bignumberdiv", "bignumberpow", "bignumberquotient",
            "bignumbermod", "bignumberroot", "bignumber2to10", "bignumber10to2", "bignumber16to10", "bignumber10to16", "bignumber2to16",
            "bignumber16to2", "bignumbersin", "bignumbercos", "bignumbertan", "bignumbercot", "bignumbersec", "numberroot", "bgrand",
            "bignumberarctan", "bignumberarccot", "bignumberarcsin", "bignumberarccos", "bignumbercontinuemul", "bignumberlog",
            "bignumberlog10", "factorials", "bignumbersinh", "bignumbercosh", "bignumbertanh", "bignumbercoth", "bignumberarcsinh",
            "bignumberarccosh", "bignumberarctanh", "bignumberarccoth", "bignumberexp", "factorialspeed", "bignumbergamma",
            "bignumbergetpi", "bignumbergete", "bignumbertofraction"}
        Dim codes() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 30, 31, 32, 33, 34, 40, 41, 50,
            60, 61, 62, 63, 70, 71, 72, 73, 100, 101, 102, 103, 104, 520}
        Dim k As Integer = codes(Array.IndexOf(names, c))
        If k = 21 Then
            If Not 参数有误3(c, p, 1, 1, "bgrand([n])", n) Then BigNumberFunction("", "", p(0), k, Names(0))
        ElseIf k = 103 Or k = 104 Then
            If Not 参数有误3(c, p, 1, 1, c & "(n)", n) Then BigNumberFunction("", "", p(0), k, Names(0))
        ElseIf k = 34 Then
            If Not 参数有误3(c, p, 3, 3, c & "(a,step,n)", n) Then BigNumberFunction(p(0), p(1), p(2), k, Names(0))
        ElseIf k >= 1 And k <= 8 Then
            If Not 参数有误3(c, p, 2, 3, c & "(a,b[,digits])", n) Then BigNumberFunction(p(0), p(1), If(n = 3, p(2), "0"), k, Names(0))
        ElseIf k = 0 Or (k >= 9 And k <= 14) Then
            If Not 参数有误3(c, p, 1, 2, c & "(a[,digits])", n) Then BigNumberFunction(p(0), "", If(n = 2, p(1), "0"), k, Names(0))
        ElseIf k = 50 Then
            If Not 参数有误3(c, p, 2, 2, c & "(a,b)", n) Then BigNumberFunction(p(0), p(1), "0", k, Names(0))
        ElseIf k = 101 Then
            If Not 参数有误3(c, p, 1, 2, c & "(n[,digits])", n) Then BigNumberFunction(p(0), p(1), "0", k, Names(0))
        ElseIf Not 参数有误3(c, p, 1, 1, c & "(a)", n) Then
            BigNumberFunction(p(0), "", "0", k, Names(0))
        End If
    End Sub

    ''' <summary>Reports a wrong argument count (count n, or a.Length) with the usage text and returns True.</summary>
    Private Function 参数有误3(ByVal c As String, ByVal a() As String, ByVal lo As Integer, ByVal hi As Integer, ByVal usage As String, Optional ByVal n As Integer = -1) As Boolean
        If n < 0 Then n = a.Length
        If n >= lo And n <= hi Then Return False
        DispContant(c & "的参数个数有误,用法:" & usage)
        Return True
    End Function

    ''' <summary>Reads the type code in s (default 0 when empty); reports argument k and returns False when it is not an integer.</summary>
    Private Function 类型码3(ByVal s As String, ByVal k As Integer, ByRef t As Short) As Boolean
        s = GetSymMatrix(s)
        If s = "" Then t = 0 : Return True
        If Short.TryParse(s, t) Then Return True
        DispContant("第" & k & "个参数有误:" & s)
        Return False
    End Function
End Class
