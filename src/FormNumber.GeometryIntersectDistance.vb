' Implements calculator commands for analytic geometry, sequences, a big-number power, and simple
' statistics. Each command resolves its arguments by name through the symbol table
' (GetSymIndex/SymsMath, GetSymMatrix) or the matrix table (GetMathIndex/Math1) and computes a
' result. Most commands store that result as a one-row matrix in the slot returned by
' MathIndex(name_) and show it with 显示矩阵; BigNumberPow2 writes to the symbol table instead.
' Invalid input ends the command with a message through DispContant. GeometryPlot samples a curve
' and its tangent and normal lines and passes them to a new FormFPlot, and two menu handlers open
' a web page or the description form.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Threading.Thread
Imports System.Data.OleDb


Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "全局函数定义"

    ''寻找直线与曲面的交点
    ''直线 变量-点向式 或两点坐标,点的话则拥有名字且坐标值在点的变量中,不是的话,则直接用数字表示; IsType---3 代表 ,变量表示的是曲面函数;  =2 ,代表变量表示的是一个曲面 ;  =1  IsType 代表 有两个参数,分别代表 直线,平面;  IsType 为 0 时 ,第二个参数可以省略,第四个参数即保存结果的就都不能省略.
    Private Sub GeometryLineInterFace(ByVal point1 As String, ByVal point2 As String, ByVal f As String, ByVal IsType As Integer, ByVal name_ As String)
        ' Intersects the line through two named 1*3 points with either a surface expression
        ' (IsType 3) or a named 1*4 plane. With IsType 1 it returns the line-plane angle instead
        ' of a point.
        Dim ii As Integer
        Dim A(0, 0), b(0, 0), C(0, 0) As Double
        ii = GetMathIndex(point1)
        If ii <> -1 Then
            Math1(ii).GetK(A)
            If A.Length <> 3 Or Math1(ii).m <> 1 Then point1 &= " 变量的维数必须是1*3的." : GoTo L1

            ii = GetMathIndex(point2)
            If ii = -1 Then
                point1 = point2
                GoTo L0
            Else
                Math1(ii).GetK(b)
                If b.Length <> 3 Or Math1(ii).m <> 1 Then point1 = point2 & " 变量的维数必须是1*3的." : GoTo L1
                ' Two equal points give a zero direction vector, which would make the later
                ' division by A·A or n·A meaningless.
                If A(0, 0) = b(0, 0) And A(0, 1) = b(0, 1) And A(0, 2) = b(0, 2) Then
                    point1 = "提供的坐标数据不能构成一条直线" : GoTo L1
                End If
            End If
            Dim ss() As String, dx() As Double, dz() As Double, f11(,) As Double, bb() As Double

            ' From here A is the direction point1 − point2 and b is the base point point2, so the
            ' line is b + t·A.
            A(0, 0) -= b(0, 0) : A(0, 1) -= b(0, 1) : A(0, 2) -= b(0, 2)
            If IsType = 3 Then
                ii = GetSymIndex(f)
                If ii > -1 Then f = SymsMath(1, ii)
                f = f.ToLower
                ' Builds each coordinate as "(b+A*x)", leaving out a zero term, so b=(1,2,3),
                ' A=(2,0,-1) gives x→(1+2*x), y→(2), z→(3-1*x). x must be substituted first
                ' because every replacement text itself contains x.
                point1 = "(" & b(0, 0).ToString
                If A(0, 0) < 0 Then
                    point1 &= A(0, 0).ToString & "*x"
                ElseIf A(0, 0) > 0 Then
                    point1 &= "+" & A(0, 0).ToString & "*x"
                End If
                point1 &= ")"
                f = RegReplace(f, "\bx\b", point1)
                point1 = "(" & b(0, 1).ToString
                If A(0, 1) < 0 Then
                    point1 &= A(0, 1).ToString & "*x"
                ElseIf A(0, 1) > 0 Then
                    point1 &= "+" & A(0, 1).ToString & "*x"
                End If
                point1 &= ")"
                f = RegReplace(f, "\by\b", point1)
                point1 = "(" & b(0, 2).ToString
                If A(0, 2) < 0 Then
                    point1 &= A(0, 2).ToString & "*x"
                ElseIf A(0, 2) > 0 Then
                    point1 &= "+" & A(0, 2).ToString & "*x"
                End If
                point1 &= ")"
                f = RegReplace(f, "\bz\b", point1)
                ' Both solvers start at 1.728 with tolerance 0.0001 and at most 2000 iterations.
                ' Their results are split on spaces, and the first two fields are read as numbers.
                point1 = Aitken_Call(f, "x", "1.728", "0.0001", "2000")
                If point1 = "" Then point1 = "请注意你的曲面方程是否有问题." : GoTo L1
                point2 = Root_Call(f, "x", "1.728", "0.0001", "2000")
                ReDim f11(1, 2), dx(1), dz(1)
                ss = point1.Split(" "c)
                dx(0) = ss(0) : dx(1) = ss(1)
                ss = point2.Split(" "c)
                dz(0) = ss(0) : dz(1) = ss(1)
                ' The root from Root_Call is used only when its second field is smaller in
                ' magnitude than Aitken's; otherwise Aitken's root is kept.
                If Abs(dz(1)) < Abs(dx(1)) Then
                    dx(0) = dz(0)
                End If
                ReDim C(0, 2)
                C(0, 0) = A(0, 0) * dx(0) + b(0, 0)
                C(0, 1) = A(0, 1) * dx(0) + b(0, 1)
                C(0, 2) = A(0, 2) * dx(0) + b(0, 2)
            Else
                ii = GetMathIndex(f)
                If ii = -1 Then point1 = f : GoTo L0
                Math1(ii).GetK(C)
                ' The plane is stored as (a,b,c,d), meaning a·x+b·y+c·z+d=0, so (a,b,c) is its
                ' normal.
                If C.Length <> 4 Or Math1(ii).m <> 1 Then point1 = f & " 变量的维数必须是1*4的." : GoTo L1
                If C(0, 0) = 0 And C(0, 1) = 0 And C(0, 2) = 0 Then
                    point1 = f & ":里面的参数数据无法构成一个平面." : GoTo L1
                End If
                ' Squares each component so that, after summing, b(0,0)=n·A, A(0,0)=|A|² and
                ' C(0,0)=|n|².
                If IsType = 1 Then
                    For ii = 0 To 2
                        b(0, ii) = C(0, ii) * A(0, ii)
                        C(0, ii) *= C(0, ii)
                        A(0, ii) *= A(0, ii)
                    Next
                    b(0, 0) += (b(0, 1) + b(0, 2)) : A(0, 0) += (A(0, 1) + A(0, 2)) : C(0, 0) += (C(0, 1) + C(0, 2))
                    If C(0, 0) = 0 Then
                        point1 = "提供平面的法向量是错误的.请重新提供." : GoTo L1
                    End If
                    ' sin θ = |n·A|/(|n|·|A|); for n=(0,0,1) and A=(0,0,2) this is 2/(1·2)=1, so
                    ' Asin gives π/2 radians.
                    b(0, 0) = Abs(b(0, 0)) / (Sqrt(C(0, 0)) * Sqrt(A(0, 0)))
                    ReDim C(0, 0)
                    C(0, 0) = Asin(b(0, 0))
                Else
                    ReDim bb(1)
                    For ii = 0 To 2
                        ' bb(1) = n·b + d is the plane value at the base point, and bb(0) = n·A is
                        ' the rate at which it changes along the line.
                        bb(1) += C(0, ii) * b(0, ii) : bb(0) += C(0, ii) * A(0, ii)
                    Next
                    bb(1) += C(0, 3)

                    ' n·A = 0 means the line is parallel to the plane; the base point's plane
                    ' value then decides between lying in the plane and having no intersection.
                    If bb(0) = 0 Then
                        bb(0) = C(0, 0) * b(0, 0) + C(0, 1) * b(0, 1) + C(0, 2) * b(0, 2) + C(0, 3)
                        If bb(0) = 0 Then point1 = "直线在平面内,因此有无数交点" Else point1 = "直线平行于平面,但直线不在平面内.因此直线与平面没有交点."
                        GoTo L1
                    End If

                    ' Solves n·(b+tA)+d=0. For b=(0,0,1), A=(0,0,-1) and the plane z=0, t=−1/−1=1,
                    ' so the point is (0,0,0).
                    bb(0) = -bb(1) / bb(0)
                    ReDim C(0, 2)
                    For ii = 0 To 2
                        C(0, ii) = b(0, ii) + A(0, ii) * bb(0)
                    Next
                End If
            End If
            ' The stored result is a 1*3 point, or a single angle when IsType is 1.
            ii = MathIndex(name_)
            Math1(ii).m = 1
            Math1(ii).SetK(C)
            显示矩阵(C, 1, ii)
            Exit Sub
        End If
' L0 adds the invalid-name prefix and falls through to L1, which displays whatever message point1
' holds.
L0:
        point1 = "错误的变量:" & point1
L1:
        DispContant(point1)
    End Sub



    ''''求点到直线,面的距离; point_点; line1是变量,否则就是直线的斜率; line2为参数,为空时,line1是面的参数; 第二种情况是求点到直线的距离,则这时line1是直线的斜率,line2是直线上某点的坐标
    Private Sub GeometryPoint(ByVal point_ As String, ByVal line1 As String, ByVal line2 As String, ByVal name_ As String)
        ' Computes the distance from a named 1*3 point either to a 1*4 plane (line2 Nothing) or to
        ' the line through two named 1*3 points. The distance is stored as a 1*1 matrix.
        Dim ii As Integer
        Dim point(,), x(,), dx(,) As Double, m As Double()

        ReDim point(0, 0), x(0, 0), dx(0, 0), m(1)
        ii = GetMathIndex(point_)
        If ii <> -1 Then
            Math1(ii).GetK(point)
            If point.Length <> 3 Or Math1(ii).m <> 1 Then GoTo L1

            ii = GetMathIndex(line1)
            If ii = -1 Then point_ = line1 : GoTo L1
            Math1(ii).GetK(x)
            If line2 Is Nothing Then
                If x.Length <> 4 Or Math1(ii).m <> 1 Then point_ = line1 : GoTo L1
                If x(0, 0) = 0 And x(0, 1) = 0 And x(0, 2) = 0 Then
                    point_ = line1 & ":此参数的数据无法构成一个平面" : GoTo L2
                End If
                ' A point that satisfies the plane equation jumps to L0 with m(1)=0, skipping the
                ' square root and storing distance 0.
                m(1) = x(0, 0) * point(0, 0) + x(0, 1) * point(0, 1) + x(0, 2) * point(0, 2) + x(0, 3)
                If m(1) = 0 Then GoTo L0
                m(0) = 0 : m(1) = 0
                For ii = 0 To 2
                    m(0) += point(0, ii) * x(0, ii)
                    m(1) += x(0, ii) * x(0, ii)
                Next
                ' m(0)=(n·p+d)/|n|², and n·m(0) is the offset to the plane. For plane (0,0,1,-3)
                ' and point (1,2,5), m(0)=2, so the offset (0,0,2) has length 2.
                m(0) += x(0, 3) : m(0) /= m(1) : m(1) = 0
                For ii = 0 To 2
                    point(0, ii) = x(0, ii) * m(0) : m(1) += point(0, ii) * point(0, ii)
                Next
            Else
                ''有直线,无面 ,点到直线
                If x.Length <> 3 Or Math1(ii).m <> 1 Then point_ = line1 : GoTo L1
                ii = GetMathIndex(line2)
                If ii = -1 Then point_ = line2 : GoTo L1
                Math1(ii).GetK(dx)
                If Math1(ii).m <> 1 Or dx.Length <> 3 Then point_ = line2 : GoTo L1
                ' x becomes the direction line1 − line2, with line2 serving as the base point of
                ' the line.
                x(0, 0) -= dx(0, 0) : x(0, 1) -= dx(0, 1) : x(0, 2) -= dx(0, 2)
                If x(0, 0) = 0 And x(0, 1) = 0 And x(0, 2) = 0 Then
                    point_ = "提供的直线坐标无法构成一条直线,因为2个坐标一样了,只能构成点." : GoTo L2
                End If
                For ii = 0 To 2
                    m(0) += (dx(0, ii) - point(0, ii)) * x(0, ii) : m(1) += x(0, ii) * x(0, ii)
                Next
                If m(1) = 0 Then GoTo L0
                ' t is chosen so that base + t·direction is the foot of the perpendicular. For
                ' base (0,0,0), direction (1,0,0) and point (2,3,0), t=2, the foot is (2,0,0), and
                ' the distance is 3.
                m(0) = -m(0) / m(1) : m(1) = 0
                For ii = 0 To 2
                    dx(0, ii) += x(0, ii) * m(0) : m(1) += (dx(0, ii) - point(0, ii)) ^ 2
                Next
            End If
            m(1) = Sqrt(m(1))
L0:
            ReDim point(0, 0) : point(0, 0) = m(1)
            ii = MathIndex(name_)
            Math1(ii).m = 1
            Math1(ii).SetK(point)
            显示矩阵(point, 1, ii)
            Exit Sub
        End If
L1:
        point_ = "错误的矩阵变量:" & point_
L2:
        DispContant(point_)
    End Sub

    ''' <summary>
    ''' Starts the external xdg-open launcher for the page; any exception from starting it is caught
    ''' and ignored.
    ''' </summary>
    Private Sub WolframToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WolframToolStripMenuItem.Click, MathWorldToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("xdg-open", "http://mathworld.wolfram.com/")
        Catch ex As Exception

        End Try
    End Sub


    Private Sub BigNumberPow2(ByVal f As String, ByVal n As String, ByVal name_ As String)
        Dim ii As Integer
        ii = GetSymIndex(f)
        ' Only symbol indexes above 0 are substituted here, unlike the > -1 test used elsewhere.
        If ii > 0 Then f = SymsMath(1, ii)
        ii = GetSymIndex(n)
        If ii > 0 Then n = SymsMath(1, ii)
        ' The power is computed on strings. An empty result is reported as bad data; otherwise the
        ' string goes to the symbol table entry for name_.
        f = Run_Function.BigNumberPow6(f, n)
        If f = "" Then
            DispContant("数据有误!")
        Else
            ii = SymIndex(name_)
            SymsMath(1, ii) = f
            DispSyms(ii)
        End If
    End Sub

    '画出函数曲线,并显示所求点到其曲线或其一阶导数的垂线线段
    'f为函数,x0为要计算的点值,IsType=1 为只显示曲线的切线,=2 为显示曲线的法线(即与此点斜率成反比的直线),=3 表示都显示
    Sub GeometryPlot(ByVal f As String, ByVal x0 As String, ByVal x As String, ByVal IsType As String)
        Dim ii As Integer
        ii = GetSymIndex(f)
        If ii > -1 Then f = SymsMath(1, ii)
        ' Evaluates f at two arbitrary values of x and rejects it when both results print the
        ' same, for example when f does not use x.
        Dim f1 As String = RegReplace(f, "\b" & x & "\b", "12.345678251")
        Dim t As Double
        Run_Function.PluralRunMain(f1, t, 0)
        f1 = t.ToString
        Dim f2 As String = RegReplace(f, "\b" & x & "\b", "3.456972158")
        Run_Function.PluralRunMain(f2, t, 0)
        f2 = t.ToString
        If f1 = f2 Then DispContant("曲线表达式有误") : Exit Sub

        Dim x00 As Double, nType As Integer
        Try
            x00 = CDbl(x0) : nType = CInt(IsType)
        Catch ex As Exception
            DispContant("提供的参数数据有误.") : Exit Sub
        End Try
        If nType < 1 Or nType > 3 Then DispContant("第三个参数只能是1、2、3") : Exit Sub
        ' Numerical derivative at x0 with step 0.001; its value x1 is the tangent slope, and d0
        ' below is f(x0).
        Dim B As String = Diff_Call(f, x, x0, 0.001, "0")
        If B = "" Then DispContant("请检查曲线方程是否正确.") : Exit Sub
        Dim x1 As Double = CDbl(B)
        f2 = RegReplace(f, "\b" & x & "\b", "(" & x0 & ")")
        Run_Function.PluralRunMain(f2, t, 0)
        f2 = t.ToString
        Dim d0 As Double = CDbl(f2)

        Dim x2(0, 19), y2(0, 19), y3(0, 19), y4(0, 19) As Double
        ' Samples 20 points, x0−10 through x0+9 in steps of 1, for the curve (y2), the tangent
        ' (y4) and the normal (y3).
        x2(0, 0) = x00 - 10
        For ii = 1 To 19
            x2(0, ii) = x2(0, ii - 1) + 1
        Next
        For ii = 0 To 19
            f2 = RegReplace(f, "\b" & x & "\b", "(" & x2(0, ii).ToString & ")")
            Run_Function.PluralRunMain(f2, t, 0)
            f2 = t.ToString
            y2(0, ii) = CDbl(f2)
            y4(0, ii) = x1 * (x2(0, ii) - x00) + d0
            ' The normal is y = −(x−x0)/x1 + d0, so it is filled only when the slope is nonzero.
            If x1 <> 0 Then y3(0, ii) = (x00 - x2(0, ii)) / x1 + d0
        Next
        Dim f01(1) As String
        Dim frm As New FormFPlot
        Dim mx(1), my(1) As Matrix
        mx(0) = New Matrix : mx(0).m = 1 : mx(0).SetK(x2)
        mx(1) = New Matrix : mx(1).m = 1 : mx(1).SetK(x2)
        my(0) = New Matrix : my(0).m = 1 : my(0).SetK(y2)
        f01(0) = f
        If nType = 1 Then
l2:
            my(1) = New Matrix : my(1).m = 1 : my(1).SetK(y4)
            f01(1) = x1.ToString & "*(x-" & x0 & ")+" & d0.ToString
            ' Tidies sign pairs in the legend text; with slope −2, x0 "-1" and d0 −3,
            ' "-2*(x--1)+-3" becomes "-2*(x+1)-3".
            f01(1) = f01(1).Replace("+-", "-").Replace("--", "+")
        ElseIf nType = 2 Then
            ' The plot form is already constructed, so it is disposed on this early exit.
            If x1 = 0 Then DispContant("曲线此点的,斜率为0,其法线就不支持作图.") : frm.Dispose() : Exit Sub
            my(1) = New Matrix : my(1).m = 1 : my(1).SetK(y3)
            f01(1) = (-1 / x1).ToString & "*(x-" & x0 & ")+" & d0.ToString
            f01(1) = f01(1).Replace("+-", "-").Replace("--", "+")
        Else
            ''显示 曲线,切线,法线
            ''x0 在曲线上则有切线与法线.否则由切线的垂线与 曲线交点才能组成法线;由法线的平行线与曲线的切点组成与切线平行的直线.
            If x1 = 0 Then
                '' 其法线重合于切线x = x0 ; 而曲线上的切点 为 x=x0,y=y0; 而y0不知的话则不用考虑
                DispContant("曲线切线斜率为0,不支持其法线作图") : GoTo l2
            End If
            ' Mode 3 grows all three arrays to hold the curve, tangent and normal. A zero slope
            ' instead jumps to l2 and plots only the tangent.
            ReDim Preserve f01(2), my(2), mx(2)
            mx(2) = New Matrix : mx(2).m = 1 : mx(2).SetK(x2)
            my(1) = New Matrix : my(1).m = 1 : my(1).SetK(y4)
            f01(1) = x1.ToString & "*(x-" & x0 & ")+" & d0.ToString
            f01(1) = f01(1).Replace("+-", "-").Replace("--", "+")
            my(2) = New Matrix : my(2).m = 1 : my(2).SetK(y3) ''如此分配数据
            f01(2) = (-1 / x1).ToString & "*(x-" & x0 & ")+" & d0.ToString
            f01(2) = f01(2).Replace("+-", "-").Replace("--", "+")
        End If
        ' Row k of x, row k of y and name k of xyName describe the same curve for FormFPlot.
        frm.x = mx
        frm.y = my
        frm.xyName = f01
        frm.Number = True
        frm.Show()
    End Sub
    Private Sub 关于本程序ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于本程序ToolStripMenuItem.Click, 关于本程序ToolStripMenuItem1.Click
        ' When the description form is already open, it takes this form's TopMost setting and is
        ' restored from minimized before being shown again.
        If FormDescription.Visible Then
            FormDescription.TopMost = TopMost
            FormDescription.TopLevel = True
            If FormDescription.WindowState = FormWindowState.Minimized Then FormDescription.WindowState = FormWindowState.Normal
        End If
        FormDescription.Show()
    End Sub
    ''创建等比数列 a0为初项,q 为公比,n1为项数; isMul 为空时,前一项乘以q;否则前一项除以q
    ''数据有误的情况: 1 必要的数据为数字,但提供不是; 2 数据个数小于1个,亦不用计算;3 除法时 q=0;
    Private Sub sequence(ByVal a0 As String, ByVal q As String, ByVal n1 As String, ByVal name_ As String, ByVal isMul As String)
        ' Builds an n-term geometric sequence as a 1*n matrix; for a0=2, q=3, n=4 it gives
        ' 2,6,18,54.
        a0 = GetSymMatrix(a0) : q = GetSymMatrix(q) : n1 = GetSymMatrix(n1)
        Dim dn0 As Double, n As Integer, x(,) As Double, i As Integer, m As Double
        Try
            dn0 = CDbl(a0)
            m = CDbl(q)
            n = CInt(n1)
        Catch ex As Exception
            DispContant("错误的数据") : Exit Sub
        End Try
        If n < 1 Then DispContant("数据数不能小于1:" & n1) : Exit Sub
        ' n becomes the last index, so the array holds exactly the requested count of terms.
        n -= 1 : ReDim x(0, n)
        i = 1 : x(0, 0) = dn0
        ' In Visual Basic an empty string also equals Nothing, so both select multiplication.
        If isMul = Nothing Then
            For i = 1 To n
                x(0, i) = x(0, i - 1) * m
            Next
        Else
            ' The zero check applies only to division; multiplying by 0 is allowed.
            If m = 0 Then DispContant("除数不能为0:" & q) : Exit Sub
            While i <= n
                x(0, i) = x(0, i - 1) / m : i += 1
            End While
        End If
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).SetK(x)
        显示矩阵(x, 1, i)
    End Sub
    ''递推数列,a0 是初始值 ,f为数列构成函数表达式 ,n_ 为数列数据个数 name_ 为保存数据的名字 ,f 已经用括号把自己放好的,但没有把它的自变量换成  ( .. 形式
    ''建立函数备用的关键代码: dim x as double=a0;dim i as integer=n_-1 ;dim ret as string;while i>0;i-=1; ret+=str(x)+"," & x=f;end while ;ret+=str(x);reruen ret;end Function
    Private Sub sequence2(ByVal f As String, ByVal a0 As String, ByVal n_ As String, ByVal name_ As String)
        Dim n As Integer, I As Integer, ss As String, len_ As Integer, parts() As String
        ' Creates a recursive sequence by generating Visual Basic source in which x starts at a0
        ' and is repeatedly replaced by f, then running it with RunCode.
        n = GetSymIndex(f) : a0 = GetSymMatrix(a0) : n_ = GetSymMatrix(n_)
        If n > -1 Then f = SymsMath(1, n)
        Try
            n = CInt(n_) : If n < 1 Then DispContant("数列构造的数据不能小于1:" & n_) : Exit Sub
        Catch ex As Exception
            DispContant("错误的数据:" & n_) : Exit Sub
        End Try
        ss = f : len_ = f.Length : f = ""
        ' Splits long expressions into 80-character lines joined with " _" continuations; a
        ' 170-character f becomes lines of 80, 80 and 10.
        While len_ > 80
            len_ -= 80 : f &= Mid(ss, 1, 80) & " _" & vbCrLf : ss = Mid(ss, 81, len_)
        End While : f = f & ss
        ' The generated function appends x and then applies x=f, n−1 times, before appending the
        ' final x. For a0=1, f=(2*x) and n=4 it returns "1,2,4,8".
        ss = "Public Function Main() as string"
        ss &= vbCrLf & "dim x as double=" & a0
        ss &= vbCrLf & "dim i as integer=" & (n - 1).ToString
        ss &= vbCrLf & "dim ret as string"
        ss &= vbCrLf & "while i>0"
        ss &= vbCrLf & "i-=1"
        ss &= vbCrLf & "ret+=Cstr(x)+"","""
        ss &= vbCrLf & "x=" & f
        ss &= vbCrLf & "end while"
        ss &= vbCrLf & "ret+=Cstr(x)"
        ss &= vbCrLf & "return ret"
        ss &= vbCrLf & "End Function"
        ' An empty result from RunCode ends the command with no message and no stored value.
        Dim ss1 As String = RunCode(ss, False), d(,) As Double
        If ss1 <> "" Then
            ReDim d(0, n - 1)
            parts = ss1.Split(","c)
            For I = 0 To parts.Length - 1
                ' These are the text forms that CStr gives for infinities and NaN under the
                ' culture these strings match; any of them aborts before storing.
                If parts(I) = "正无穷大" Or parts(I) = "非数字" Or parts(I) = "负无穷大" Then DispContant("你的表达式出现除0的情况,请仔细检查!") : Exit Sub
                d(0, I) = CDbl(parts(I))
            Next
            n = MathIndex(name_)
            Math1(n).m = 1
            Math1(n).SetK(d)
            显示矩阵(d, 1, n)
        End If
    End Sub

    ''分位数. a为矩阵变量,np表示所求分位数,np为0或1 则表示最大数或最小数.np=0.5则 中位数;np=0.25 则第一个4分位数; =0.75,则第3分位数(由大到小) np=0 表示最小数,1 表示最大数, np=0.25第一个4分位数(由大到小),=0.75 则第三个4分位数(由大到小排列.); 可知是 ,第一个4分位数(由小到大排列的第3个4分位数.),第三个4分位数(由小到大排列的第一个4分位数.)...可继续类推 
    Private Sub DataAnalysisQuantile(ByVal np As String, ByVal k As String, ByVal name_ As String)
        Dim x(0, 0) As Double, x1(0) As Double, ii As Integer, i As Integer, j As Integer, m As Integer, n As Integer
        Dim x2 As Double, f1 As Double
        ' Returns one quantile of all elements of a matrix, with np=0 giving the minimum and np=1
        ' the maximum.
        ii = GetMathIndex(k) : If ii = -1 Then DispContant("此变量非矩阵变量:" & k) : Exit Sub
        np = GetSymMatrix(np)
        Try
            f1 = CDbl(np)
            ' The test accepts 1 as well as 0, so the closed range [0,1] is allowed.
            If f1 < 0 Or f1 > 1 Then DispContant("此参数的范围必须是在[0,1)之间:" & np) : Exit Sub
        Catch ex As Exception
            DispContant("此参数必须为数字变量:" & np) : Exit Sub
        End Try
        m = Math1(ii).m
        Math1(ii).GetK(x)
        ' Flattens the matrix row by row into x1, computing the column count from Length \ m.
        n = x.Length \ m - 1 : m -= 1 : ReDim x1(x.Length - 1) : i = 0
        For ii = 0 To m
            For j = 0 To n
                x1(i) = x(ii, j) : i += 1
            Next
        Next
        i -= 1
        ''先排序
        For ii = 0 To i
            ' Exchange sort into ascending order, so small np selects small values.
            j = ii
            While j < i
                j += 1
                If x1(ii) > x1(j) Then
                    x2 = x1(ii)
                    x1(ii) = x1(j)
                    x1(j) = x2
                End If
            End While
        Next
        ''求特定下标
        f1 *= x1.Length
        ' CInt rounds to even, and the decrement turns it into a floor: 3.5→4→3 and 2.5→2. The
        ' result is clamped so that np=1 picks the last element.
        ii = CInt(f1)
        If ii > f1 Then ii -= 1
        If ii >= x1.Length Then ii = x1.Length - 1
        ' With 5 values and np=0.5, f1=2.5 and the third value is taken. With 4 values, f1=2 is
        ' exact, so x1(1) and x1(2) are averaged.
        If ii * 1.0 <> f1 Then
            x2 = x1(ii)
        ElseIf ii > 0 Then
            x2 = x1(ii) + x1(ii - 1)
            x2 /= 2 ''如果分位数正好是两个数的分界点值,则取两个值的平均值
        Else
            ''必然ii=0,f1<1,没数据的话除0,有符号也可能出现特定的结果,不管了,意外
            x2 = x1(0)
        End If
        ii = MathIndex(name_)
        Math1(ii).m = 1
        ReDim x(0, 0) : x(0, 0) = x2
        Math1(ii).SetK(x)
        显示矩阵(x, 1, ii)
    End Sub

    ''数据分析 求数字特征; 求偏度与峰度 name_ 为保存结果的1x2矩阵变量(偏度,峰度),k 是矩阵变量,即原始数据所在矩阵变量.数据个数必须大于等于10
    Private Sub DataAnalysisFeatures(ByVal k As String, ByVal name_ As String)
        Dim ii As Integer
        ' Computes sample skewness and excess kurtosis over all elements and stores them as a 1*2
        ' matrix.
        ii = GetMathIndex(k) : If ii = -1 Then DispContant("无法识别的矩阵变量:" & k) : Exit Sub
        Dim i As Integer, j As Integer, m As Integer, n As Integer, x(0, 0) As Double, x0 As Double, x1 As Double, x2 As Double, x3 As Double, r As Double
        Math1(ii).GetK(x)
        If x.Length < 10 Then DispContant("本程序规定,在进行数据分析求其数字偏度与峰度特征时,数据个数不能少于10:" & k) : Exit Sub
        m = Math1(ii).m : n = x.Length \ m - 1 : m -= 1
        x1 = 0
        For i = 0 To m
            For j = 0 To n
                x1 += x(i, j)
            Next
        Next
        ' x0 becomes the sample variance s² with divisor N−1. r and x2 accumulate the third and
        ' fourth powers of the deviations.
        x0 = 0 : r = 0 : x2 = 0 : x1 /= x.Length
        For i = 0 To m
            For j = 0 To n
                x3 = x(i, j) - x1 : x3 *= x3 : x0 += x3 : r += x3 * (x(i, j) - x1) : x2 += x3 * x3
            Next
        Next : x0 /= x.Length - 1
        ' Skewness = N·Σd³ / ((N−1)(N−2)·s³). If all values are equal, s is 0 and Double division
        ' makes both results NaN rather than raising an error.
        r *= x.Length / ((x.Length - 1) * (x.Length - 2) * x0 * Sqrt(x0)) ''偏度
        ' Kurtosis = (N(N+1)·Σd⁴/s⁴ − 3(N−1)³) / ((N−1)(N−2)(N−3)), the bias-adjusted excess form;
        ' a normal sample gives about 0.
        x2 = (x2 * x.Length * (x.Length + 1) / (x0 * x0) - 3 * (x.Length - 1) ^ 3) / ((x.Length - 1) * (x.Length - 2) * (x.Length - 3)) ''峰度
        ReDim x(0, 1)
        x(0, 0) = r : x(0, 1) = x2
        ii = MathIndex(name_)
        Math1(ii).m = 1
        Math1(ii).SetK(x)
        显示矩阵(x, 1, ii)
    End Sub
#End Region


End Class
