Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatcher part 2: roots, nonlinear systems, programming, fitting, integrals and
    ''' derivatives, ODEs and waves, statistics and random numbers. False when c is not one of its names.
    ''' </summary>
    Private Function 命令2补充2(ByVal c As String, ByVal a() As String, ByVal ans As String, ByRef e As KeyEventArgs) As Boolean
        Select Case c
            ' F10 方程求根
            Case "root"
                If 参数个数2(c, a, "f,x,x0,error,n") Then Root(a(0), a(1), a(2), a(3), a(4), ans)
            Case "aitken"
                If 参数个数2(c, a, "f,x,x0,error,n") Then Aitken(a(0), a(1), a(2), a(3), a(4), ans)
            Case "solverootsteffensen"
                If 参数个数2(c, a, "f,x,x0,error,n") Then SolveRootSteffensen(a(0), a(1), a(2), a(3), a(4), ans)
            Case "solverootnewton"
                If 参数个数2(c, a, "f,x,x0,error,n,k") Then SolveRootNewton(a(0), a(1), a(2), a(3), a(4), a(5), ans)
            Case "dichotomy"
                If 参数个数2(c, a, "f,x,a,b,error,n") Then Dichotomy(a(0), a(1), a(2), a(3), a(4), a(5), ans)
            Case "searchx"
                If 参数个数2(c, a, "f,a,b,n,error,x") Then Searchx(a(0), a(1), a(2), a(3), a(4), a(5))
            Case "solverootiteration"
                If 参数个数2(c, a, "f,x,x0,n,error") Then SolveRootIteration(a(0), a(1), a(2), a(3), a(4))
            ' F11 非线性方程组与隐函数
            Case "nonlinesolve"
                If 参数个数2(c, a, "f1,f2,...") Then NonLineSolve(a, ans)
            Case "nonlinarrylm"
                If 参数个数2(c, a, "f,x,x0,d0,error,n,v,type") Then NonlinArryLM(a(0), a(1), a(2), a(3), a(4), a(5), a(6), ans, CInt(Val(a(7))))
            Case "rosenbrock"
                If 参数个数2(c, a, "f,x,x0,a,b,error,n") Then RosenbrockLimit(a(0), a(1), a(2), a(3), a(4), a(5), a(6), ans)
            Case "nlinsolvepso", "nlinsolvepso2"
                If 参数个数2(c, a, "f,x,x0,vmax,vmin,wmax,wmin,c1,c2,x2,n,error,nbird,seed") Then
                    nlinSolvePSO(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13), ans, c = "nlinsolvepso2")
                End If
            Case "nlinsolvega"
                If 参数个数2(c, a, "f,x,x0,pc,pm,d,dw,xmax,xmin,ndna,n,error,seed") Then
                    nlinSolveGA(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), ans)
                End If
            Case "nlinsolvepso3", "nlinsolve", "nlinsolveminga", "nlinsolveminpso", "nlinsolve2"
                If 参数个数2(c, a, "f,x,x0,nbird,n,error,c1,c2,w,acc,vmax,vmin,xmax,xmin") Then
                    nlinSolvePSO3(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13),
                                  CShort(Array.IndexOf({"nlinsolvepso3", "nlinsolve", "nlinsolveminga", "nlinsolveminpso", "nlinsolve2"}, c)), ans)
                End If
            Case "nlinsolvepluralga", "nlinsolvepluralpso"
                ' (a) 按值传入, a 不补 "": nlinSolvePlural 与 nlinFitPlural 按给出的参数个数取默认值
                If 参数个数2(c, (a), "f,x[,x0,xmin,xmax,nbird,n,error]") Then nlinSolvePlural(a, CShort(If(c = "nlinsolvepluralga", 0, 1)))
            Case "solveimplicitga", "solveimplicitpso", "solveimplicitsf", "solveimplicitdichotomy"
                If 参数个数2(c, a, "f...") Then
                    SolveImplicitFunction(a, CShort(Array.IndexOf({"solveimplicitga", "solveimplicitpso", "solveimplicitsf", "solveimplicitdichotomy"}, c)))
                End If
            ' F12 规划
            Case "lineprog"
                If 参数个数2(c, a, "f,c,x,xmin,xmax,xint,fmin,type") Then LineProg(a(0), a(1), a(2), a(3), a(4), a(5), a(6), CShort(Val(a(7))))
            Case "linprogassign"
                If 参数个数2(c, a, "c") Then LinProgAssign(a(0))
            Case "penaltyfunction"
                If 参数个数2(c, a, "f,g,x,x0,m,c,error,n,a,b,error2,n2") Then
                    PenaltyFunction(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), ans)
                End If
            Case "nlinprogga", "nlinprogpso"
                If 参数个数2(c, a, "f,limit,x,x0,nbird,n,xmax,xmin,p") Then
                    nlinProgGA(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), CShort(If(c = "nlinprogga", 0, 1)))
                End If
            Case "nlinprogintga", "nlinprogintpso"
                If 参数个数2(c, a, "f,condition,x[,x0,xmin,xmax,xtype,ks,nbird,n]") Then
                    nlinProgInt(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), CShort(If(c = "nlinprogintga", 1, 0)))
                End If
            ' F13 拟合与预测
            Case "fit"
                If 参数个数2(c, a, "f,x,a,b,n") Then Fit(a(0), a(1), a(2), a(3), a(4), ans)
            Case "nlinfitlm"
                If 参数个数2(c, a, "f,a,x,data,a0,d0,n,error,v") Then nlinFitLM(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), ans)
            Case "nlinfitpso", "nlinfitpso2"
                If 参数个数2(c, a, "f,a,x,y,xdata,a0,vmax,vmin,wmax,wmin,c1,c2,x2,n,error,nbird,seed") Then
                    nlinFitPSO(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13), a(14), a(15), a(16), ans, c = "nlinfitpso2")
                End If
            Case "nlinfitga"
                If 参数个数2(c, a, "f,x,a,y,a0,xdata,pc,pm,d,dw,amax,amin,ndna,n,error,seed") Then
                    nlinFitGA(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13), a(14), a(15), ans)
                End If
            Case "nlinfitpso3", "nlinfit2", "nlinfit4"
                If 参数个数2(c, a, "f,a,x,y,xdata,a0,nbird,n,error,c1,c2,w,acc,vmax,vmin,amax,amin") Then
                    nlinFitPSO3(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13), a(14), a(15), a(16),
                                CShort(Array.IndexOf({"nlinfitpso3", "nlinfit2", "nlinfit4"}, c)), ans)
                End If
            Case "nlinfitde"
                If 参数个数2(c, a, "f,a,x,y,xdata,a0,ngroup,n,error,zoom,amax,amin") Then
                    nlinFitDE(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), ans)
                End If
            Case "newtonrapsonfit"
                If 参数个数2(c, a, "f,b,x,y,xdata,b0,d,error,n") Then NewtonRapsonFit(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), ans)
            Case "nlinfitpluralga", "nlinfitpluralpso"
                If 参数个数2(c, (a), "f,a,x,y,xdata[,a0,amin,amax,nbird,n,error]") Then nlinFitPlural(a, CShort(If(c = "nlinfitpluralga", 0, 1)))
            Case "nlinfitnn"
                If 参数个数2(c, a, "x,y,...") Then nlinFitNN(a, 0S)
            Case "solvenn"
                SolveAnn(a)
            Case "nlinfitautomatch"
                If 参数个数2(c, a, "y,x,n") Then nlinFitAutoMatch(a(0), a(1), a(2), e)
            Case "gaussfit"
                If 参数个数2(c, a, "x,y[,type]") Then GaussFit(a(0), a(1), a(2), ans)
            Case "weibullfit"
                If 参数个数2(c, a, "y,x,kmax,rmax,xmax,xmin,ymax,ymin,ngroup,n,error") Then
                    WeibullFit(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), ans)
                End If
            Case "fourierseriesfit"
                If 参数个数2(c, a, "x,y,t,n") Then FourierSeriesFit(a(0), a(1), a(2), a(3), ans)
            Case "fourierfitga"
                If 参数个数2(c, a, "x,y,n,w0,wmax,wmin,nbird,loop,error") Then FourierFitGA(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8))
            Case "multipeakfit"
                If 参数个数2(c, a, "x,y,n,m,b0,bmax,bmin,c0,cmax,cmin,e0,emax,emin,g0,gmax,gmin,nbird,loop,error") Then
                    MultiPeakFit(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11), a(12), a(13), a(14), a(15), a(16), a(17), a(18))
                End If
            Case "expfitga"
                If 参数个数2(c, a, "x,y[,n,b0,c0,bmax,bmin,cmax,cmin,nbird,loop,error]") Then
                    ExpFitGA(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9), a(10), a(11))
                End If
            Case "spherefit"
                If 参数个数2(c, a, "x,y[,z]") Then SphereFit(a(0), a(1), a(2))
            Case "ellipsefit"
                If 参数个数2(c, a, "x,y[,z]") Then EllipseFit(a(0), a(1), a(2))
            Case "cylindfit"
                If 参数个数2(c, a, "x,y,z") Then CylindFit(a(0), a(1), a(2))
            Case "rationalfit"
                If 参数个数2(c, a, "x,y,m,n") Then ArbitraryFunction(a(0), a(1), a(2), a(3), 1S)
            Case "grayforecast"
                If 参数个数2(c, a, "y") Then GrayForecast(a(0), ans)
            ' F14 积分、导数、求和与数列
            Case "intergal", "rombergint", "integralcortez", "integraldiff", "integralgauss", "integralgaussadapt", "integralsimpson",
                 "integralinfinite", "integralinfinite2", "integralinfinited"
                If 参数个数2(c, a, "f,a,b,n,error,x") Then
                    Dim k As Integer = Array.IndexOf({"rombergint", "integralcortez", "integraldiff", "integralgauss", "integralgaussadapt",
                                                      "integralsimpson", "integralinfinite", "integralinfinite2", "integralinfinited"}, c)
                    Intergal(a(0), a(1), a(2), a(3), a(4), a(5), CShort(If(k < 0, 0, {0, 2, 4, 8, 16, 256, 1024, 1026, 2048}(k))))
                End If
            Case "integralxygauss", "integralxyromberg", "integralxysimpson"
                If 参数个数2(c, a, "f,a,b,ya,yb,error,m,n,mmax,nmax") Then
                    Integralxy(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9),
                               CShort(Array.IndexOf({"integralxygauss", "integralxyromberg", "integralxysimpson"}, c) + 1))
                End If
            Case "intergalmultiple"
                If 参数个数2(c, a, "f,x,a1,b1,...") Then IntergalMultiple(a)
            Case "intergalmultiple2"
                IntergalMultiple2(a)
            Case "integraldata"
                If 参数个数2(c, a, "t,y[,y1]") Then IntegralData(a(0), a(1), a(2), ans)
            Case "difffirstorder"
                If 参数个数2(c, a, "f,x0,h,error,m") Then DiffFirstOrder(a(0), a(1), a(2), a(3), a(4), ans)
            Case "difffirstorder2", "diffsecondorder"
                If 参数个数2(c, a, "f,x0,n,error,x,h") Then DiffOrder(a(0), a(1), a(2), a(3), a(4), a(5), ans, CShort(If(c = "difffirstorder2", 1, 2)))
            Case "diffs"
                If 参数个数2(c, a, "f,x,value") Then Diffs(a(0), a(1), a(2), ans)
            Case "diffn"
                If 参数个数2(c, a, "f,n,x") Then Diffn(a(0), a(1), a(2), ans)
            Case "taylor"
                If 参数个数2(c, a, "f,x,x0,n") Then Taylor(a(0), a(1), a(2), a(3), ans)
            Case "symsummul"
                If 参数个数2(c, a, "f,k,n1,n2,np,type") Then SymSumMul(a(0), a(1), a(2), a(3), a(4), a(5))
            Case "sequence"
                If 参数个数2(c, a, "a0,q,n[,div]") Then sequence(a(0), a(1), a(2), ans, a(3))
            Case "sequence2"
                If 参数个数2(c, a, "f,a0,n") Then sequence2(a(0), a(1), a(2), ans)
            ' F15 常微分方程与波动
            Case "odesolverk4", "odesolveeuler", "odesolveadams", "odesolverk36"
                If 参数个数2(c, a, "f,y,t,y0,t0,error,n") Then
                    ODESolve(a(0), a(1), a(2), a(3), a(4), a(5), a(6), ans,
                             CShort(Array.IndexOf({"odesolverk4", "odesolveeuler", "odesolveadams", "odesolverk36"}, c) + 1))
                End If
            Case "odeboundary"
                If 参数个数2(c, a, "p,q,r,boundary,x,n,error,loop") Then ODEBoundary(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7))
            Case "dynamicwave1d"
                If 参数个数2(c, a, "x,t,mode,f,v,direction,x0,period,start,end") Then
                    DynamicWave1D(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9))
                End If
            Case "dynamicwavepropagation"
                If 参数个数2(c, a, "f,t,x,z,vp,vs,density,n,isu") Then
                    DynamicWavePropagation(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), ans, Val(a(8)) <> 0)
                End If
            ' F16 统计、检验与随机数
            Case "moment"
                If 参数个数2(c, a, "a,p,k,type") Then Moment(a(0), a(1), a(2), ans, CInt(Val(a(3))))
            Case "dataanalysisquantile"
                If 参数个数2(c, a, "p,a") Then DataAnalysisQuantile(a(0), a(1), ans)
            Case "dataanalysisfeatures"
                If 参数个数2(c, a, "a") Then DataAnalysisFeatures(a(0), ans)
            Case "pearson", "spearman"
                If 参数个数2(c, a, "a...") Then DataPearsonOrSpearman(a, c = "pearson", ans)
            Case "cov"
                If 参数个数2(c, a, "a...") Then Cov_(a, ans)
            Case "pca"
                If 参数个数2(c, a, "a[,m]") Then PCA(a(0), a(1), ans)
            Case "test"
                If 参数个数2(c, a, "y1,y2,type") Then Test(a(0), a(1), CShort(Val(a(2))), ans)
            Case "confidenceinterval"
                If 参数个数2(c, a, "x,p[,r]") Then ConfidenceInterval(a(0), If(a(2) = "", "0", a(2)), a(1), ans, If(a(2) = "", 1, 2))
            Case "doubleconfidenceinterval"
                If 参数个数2(c, a, "x,y,p[,rx,ry]") Then
                    DoubleConfidenceInterval(a(0), a(1), If(a(3) = "", "0", a(3)), If(a(4) = "", "0", a(4)), a(2), ans, If(a(3) = "", 1, 2))
                End If
            Case "randnumber"
                If 参数个数2(c, a, "a,b,m,x0,u,r,n,type") Then RandNumber(a(0), a(1), a(2), a(3), a(4), a(5), a(6), ans, CInt(Val(a(7))))
            Case "randint"
                If 参数个数2(c, a, "n,a,b,loop[,seed]") Then RandInt(a(0), a(1), a(2), a(3), a(4))
            Case "randshuffle"
                If 参数个数2(c, a, "a,t,con,limit,type") Then RandShuffle(a(0), a(1), a(2), a(3), Val(a(4)) <> 0)
            Case "chaos"
                If 参数个数2(c, a, "m,n,a0,x,y,min,max") Then
                    If Not IsNumeric(a(4)) Then DispContant("第5个参数有误") : Return True
                    If Not IsNumeric(a(5)) Then DispContant("第6个参数有误") : Return True
                    Chaos(a(0), a(1), a(2), a(3), CDbl(a(4)), CDbl(a(5)), a(6), ans)
                End If
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Checks the argument count against usage ("[...]" optional, padded with ""; a trailing "..." means
    ''' any number more) and reports the usage when it does not fit.
    ''' </summary>
    Private Function 参数个数2(ByVal c As String, ByRef a() As String, ByVal usage As String) As Boolean
        Dim k As Integer = usage.IndexOf("[")
        Dim hi As Integer = If(usage.EndsWith("..."), Integer.MaxValue, usage.Split(","c).Length)
        Dim lo As Integer = If(k < 0, usage.Replace(",...", "").Split(","c).Length, usage.Substring(0, k).Split(","c).Length)
        If a.Length < lo Or a.Length > hi Then
            DispContant(c & "的参数个数有误,用法:" & c & "(" & usage & ")")
            Return False
        End If
        If hi < Integer.MaxValue And a.Length < hi Then ReDim Preserve a(hi - 1)
        For i As Integer = lo To a.Length - 1
            If a(i) Is Nothing Then a(i) = ""
        Next
        Return True
    End Function
End Class
