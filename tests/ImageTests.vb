Imports System.Drawing
Imports System.IO
Imports System.Reflection

Public Class ImageTests
    Private ReadOnly C As New ClassMatrix

    Private Shared Function Px(ByVal a As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As Double
        Return Color.FromArgb(a, r, g, b).ToArgb()
    End Function

    Private Function Eval(ByVal expr As String) As Double
        Dim look As Func(Of String, Matrix) = Function(n) Nothing
        Dim mi As MethodInfo = GetType(ClassMatrix).GetMethod("EvalMatrixExpress", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return CType(mi.Invoke(C, New Object() {expr, look}), Double(,))(0, 0)
    End Function

    <Fact>
    Public Sub ChannelsGrayAndBinary()
        Dim img(,) As Double = {{Px(255, 255, 0, 0), Px(128, 10, 20, 30)}}
        Dim r(0, 1), g(0, 1), b(0, 1), a(0, 1) As Double
        Assert.True(C.ImageToArgb(img, r, g, b, a))
        Assert.Equal(New Double(,) {{255, 10}}, r)
        Assert.Equal(New Double(,) {{0, 30}}, b)
        Assert.Equal(New Double(,) {{255, 128}}, a)
        Dim back(0, 1) As Double
        C.ImageFromArgb(back, r, g, b, a)
        Assert.Equal(img, back)
        C.ImageFromArgb(back, New Double(,) {{300, -5}}, g, b, Nothing)    ' clamped, opaque
        Assert.Equal(New Double(,) {{Px(255, 255, 0, 0), Px(255, 0, 20, 30)}}, back)
        ' unsigned form of opaque red is accepted; fractions and out-of-range values are not
        Assert.True(C.ImageToArgb(New Double(,) {{4294901760.0}}, r, g, b, a))
        Assert.False(C.ImageToArgb(New Double(,) {{1.5}}, r, g, b, a))
        Assert.False(C.ImageToArgb(New Double(,) {{4294967296.0}}, r, g, b, a))
        Dim gray(0, 0) As Double
        Assert.True(C.ImageToGray(img, 0.299, 0.587, 0.114, gray))
        Assert.Equal(New Double(,) {{Px(255, 76, 76, 76), Px(128, 18, 18, 18)}}, gray)
        Assert.False(C.ImageToGray(New Double(,) {{Double.NaN}}, 1, 0, 0, gray))
        Dim bin(0, 0) As Double
        Assert.True(C.ImageToGrayBinary(img, 1, 0, 0, bin, 200))
        Assert.Equal(New Double(,) {{-1, Px(128, 0, 0, 0)}}, bin)
    End Sub

    <Fact>
    Public Sub HsvAndHsb()
        Dim img(,) As Double = {{Px(255, 255, 0, 0), Px(255, 0, 255, 255), Px(255, 0, 0, 0), Px(255, 51, 102, 204)}}
        Dim h(0, 0), s(0, 0), v(0, 0) As Double
        Assert.True(C.ImageToHSV(img, h, s, v))
        Assert.Equal(0.0, h(0, 0)) : Assert.Equal(1.0, s(0, 0)) : Assert.Equal(1.0, v(0, 0))
        Assert.Equal(180.0, h(0, 1))
        Assert.Equal(0.0, s(0, 2)) : Assert.Equal(0.0, v(0, 2))
        Assert.Equal(220.0, h(0, 3), 9) : Assert.Equal(0.75, s(0, 3), 12) : Assert.Equal(0.8, v(0, 3), 12)
        Dim back(0, 0) As Double
        C.ImageFromHSV(h, s, v, back)
        Assert.Equal(img, back)
        C.ImageFromHSV(New Double(,) {{-240}}, New Double(,) {{2}}, New Double(,) {{1}}, back)   ' -240° = 120°, S clamped
        Assert.Equal(Px(255, 0, 255, 0), back(0, 0))
        Assert.True(C.ImageToHSB(img, h, s, v))
        Assert.Equal(0.5, v(0, 0)) : Assert.Equal(1.0, s(0, 0))
        Assert.Equal(0.5, v(0, 3), 12) : Assert.Equal(0.6, s(0, 3), 12)          ' (0.2+0.8)/2, 0.6/(0.2+0.8)
        Assert.False(C.ImageToHSB(New Double(,) {{0.5}}, h, s, v))
    End Sub

    <Fact>
    Public Sub TemplatesFiltersAndThreshold()
        Dim T(,) As Double = C.ImageTemplateGauss(5, 1.2)
        Assert.Equal(1.0, T.Cast(Of Double).Sum(), 12)
        Assert.Equal(T(0, 1), T(3, 4), 15)
        Assert.Equal(Math.Exp(-1 / 2.88), T(2, 1) / T(2, 2), 12)
        Dim L(,) As Double = C.ImageTemplateGaussLaplacian(5, 1.0)
        Assert.Equal(0.0, L.Cast(Of Double).Sum(), 12)
        Assert.True(L(2, 2) < 0 AndAlso L(0, 0) > 0)
        Dim g As Double = Px(255, 100, 100, 100), w As Double = Px(255, 255, 255, 255)
        Dim img(,) As Double = {{g, g, g}, {g, w, g}, {g, g, g}}
        Assert.Null(C.ImageFilter(img, New Double(,) {{1, 0}, {0, 1}}))
        Assert.Null(C.ImageFilter(img, New Double(,) {{1, 1, 1}}))
        Dim id(,) As Double = {{0, 0, 0}, {0, 1, 0}, {0, 0, 0}}
        Assert.Equal(img, C.ImageFilter(img, id))
        Dim box(,) As Double = C.ImageFilter(img, New Double(,) {{1 / 9, 1 / 9, 1 / 9}, {1 / 9, 1 / 9, 1 / 9}, {1 / 9, 1 / 9, 1 / 9}})
        Assert.Equal(Px(255, 117, 117, 117), box(1, 1))            ' (8*100+255)/9 = 117.2
        Dim flat(2, 2) As Double
        For i As Integer = 0 To 8 : flat(i \ 3, i Mod 3) = g : Next
        Assert.Equal(flat, C.ImageMedianFilter(img, 3, False))
        Assert.Equal(flat, C.ImageMedianFilter(img, 3, True))
        ' a dark 2-pixel streak: plain median keeps (1,1) dark, the recursive one sees already-cleaned neighbours
        Dim d As Double = Px(255, 0, 0, 0)
        Dim s(,) As Double = {{d, w, w}, {w, d, w}, {w, w, d}}
        Assert.Equal(w, C.ImageMedianFilter(s, 3, False)(1, 1))
        Assert.Equal(d, C.ImageMedianFilter(s, 3, False)(0, 0))
        Assert.Equal(w, C.ImageMedianFilter(s, 3, True)(2, 2))
        ' Otsu: two clusters, the first candidate above the low cluster wins
        Dim lv(0, 255) As Double
        For i As Integer = 0 To 255 : lv(0, i) = i : Next
        Assert.Equal(11.0, C.ImageAutoThreshold(New Double(,) {{10, 10, 10, 200, 200}}, lv))
        Assert.Equal(60.0, C.ImageAutoThreshold(New Double(,) {{0, 10, 20, 100, 110, 120}}, New Double(,) {{5, 60, 105}}))
    End Sub

    <Fact>
    Public Sub EmbossAndWaterMark()
        Dim g As Double = Px(255, 90, 90, 90), wt As Double = Px(255, 200, 200, 200)
        Dim N(0, 0) As Double
        Assert.True(C.ImageToEmboss(New Double(,) {{g, wt}, {g, g}}, 0, 1, N))
        Assert.Equal(Px(255, 18, 18, 18), N(0, 0))     ' 90-200+128
        Assert.Equal(Px(255, 128, 128, 128), N(0, 1))  ' edge repeats itself
        Assert.False(C.ImageToEmboss(New Double(,) {{-3000000000.0}}, 1, 1, N))
        Dim img(3, 3) As Double
        For i As Integer = 0 To 15 : img(i \ 4, i Mod 4) = Px(255, 100, 101, 102) : Next
        Dim mark(,) As Double = {{Px(255, 0, 0, 0), -1}}            ' dark, light
        Assert.Null(C.ImageToWaterMark(img, mark, 3, 0, 1, 1, Nothing, 1))
        Dim o(,) As Double = C.ImageToWaterMark(img, mark, 1, 0, 1, 3, Nothing, 2)
        Assert.Equal(Px(255, 101, 101, 103), o(1, 0))   ' bit 1
        Assert.Equal(Px(255, 100, 100, 102), o(2, 3))   ' bit 0 (second mark column, zoomed)
        Assert.Equal(img(0, 0), o(0, 0))
        o = C.ImageToWaterMark(img, mark, 1, 0, 1, 3, New Integer() {1, 0}, 2)
        Assert.Equal(Px(255, 100, 100, 102), o(1, 0))   ' 1 xor 1
        Assert.Equal(Px(255, 101, 101, 103), o(1, 1))   ' 1 xor 0
    End Sub

    <Fact>
    Public Sub MapToStringCells()
        Dim bmp As New Bitmap(4, 2)
        For x As Integer = 0 To 3
            For y As Integer = 0 To 1
                bmp.SetPixel(x, y, If(x < 2, Color.Black, Color.White))
            Next
        Next
        ' arrays are stored reversed: "ab" -> {"b","a"}
        Assert.Equal("ab-+", C.MapToString(bmp, 4, 1, New String() {"+", "-"}, New String() {"b", "a"}, True))
        Assert.Equal("a." & vbCrLf & "a.", C.MapToString(bmp, 2, 2, New String() {"."}, New String() {"a"}, True))
        bmp.SetPixel(2, 0, Color.FromArgb(60, 60, 60)) : bmp.SetPixel(3, 0, Color.FromArgb(60, 60, 60))
        ' a picture splits at its mean brightness (about 0.32 here), so the 0.24 grey counts as dark
        Assert.Equal("##" & vbCrLf & "# ", C.MapToString(bmp, 2, 2, New String() {" "}, New String() {"#"}, False))
    End Sub

    <Fact>
    Public Sub PolygonAreaCentroidInertia()
        Assert.Equal(12.0, C.POlyArea(New Double(,) {{0, 3, 3, 0}, {0, 0, 4, 4}}))
        Assert.Equal(12.0, C.POlyArea(New Double(,) {{0, 0, 3, 3}, {0, 4, 4, 0}}))
        Assert.Equal(New Double(,) {{1}, {2}}, C.PolyCentroid(New Double() {0, 3, 0}, New Double() {0, 0, 6}))
        Dim x() As Double = {0, 2, 2, 0}, y() As Double = {0, 0, 4, 4}
        Dim I() As Double = C.TriangleInertiaMoment(x, y, New Double() {0, 10}, New Double() {0, 0})
        Assert.Equal(32 / 3, I(0), 12) : Assert.Equal(128 / 3, I(1), 12)
        ' axis through the centroid along x: bh^3/12 = 32/3 and hb^3/12 = 8/3
        I = C.TriangleInertiaMoment(x, y, New Double() {5, 0}, New Double() {1, 2})
        Assert.Equal(32 / 3, I(0), 12) : Assert.Equal(8 / 3, I(1), 12)
        ' a 45° axis through the centre of the unit square: still 1/12 both ways
        I = C.TriangleInertiaMoment(New Double() {0, 1, 1, 0}, New Double() {0, 0, 1, 1}, New Double() {1, 1}, New Double() {0.5, 0.5})
        Assert.Equal(1 / 12, I(0), 12) : Assert.Equal(1 / 12, I(1), 12)
    End Sub

    <Fact>
    Public Sub PolygonValidityAndPointTest()
        Dim sq(,) As Double = {{0, 0}, {4, 0}, {4, 4}, {0, 4}}
        Assert.Equal(1.0, C.Math_Matrix_PolyIsOK(sq))
        Assert.Equal(1.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {4, 0}, {2, 1}, {4, 4}, {0, 4}}))   ' concave
        Assert.Equal(0.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {4, 4}, {4, 0}, {0, 4}}))           ' bow-tie
        Assert.Equal(0.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {1, 1}, {2, 2}}))                   ' no area
        Assert.Equal(0.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {4, 0}, {4, 0}, {0, 4}}))           ' repeated point
        Assert.Equal(0.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {4, 0}, {2, 0}, {2, 3}}))           ' edge folds back
        Assert.Equal(0.0, C.Math_Matrix_PolyIsOK(New Double(,) {{0, 0}, {4, 0}, {4, 4}, {2, 0}, {0, 4}}))   ' vertex touches an edge
        Dim pts(,) As Double = {{2, 2}, {5, 1}, {4, 2}, {0, 0}, {-1, 2}, {2, 4.5}}
        Assert.Equal(New Double(,) {{1}, {-1}, {0}, {0}, {-1}, {-1}}, C.Math_Matrix_PointIsInPoly(sq, pts))
        Dim cav(,) As Double = {{0, 0}, {4, 0}, {4, 4}, {2, 1}, {0, 4}}
        Assert.Equal(New Double(,) {{-1}, {1}}, C.Math_Matrix_PointIsInPoly(cav, New Double(,) {{2, 3}, {3, 1.5}}))
        Assert.Null(C.Math_Matrix_PointIsInPoly(New Double(,) {{0, 0}, {4, 4}, {4, 0}, {0, 4}}, pts))
    End Sub

    <Fact>
    Public Sub CoordinateTransformationAlignsAndUndoes()
        Dim Lx As Double = 1, Ly As Double = 2, Lz As Double = 3
        Dim sita As Double = Math.Atan2(Ly, Lx), psi As Double = Math.Atan2(Lz, Lx)
        Dim X(,) As Double = {{Lx, 0.3}}, Y(,) As Double = {{Ly, -1.7}}, Z(,) As Double = {{Lz, 2.2}}
        C.CoordinateTransformation(X, Y, Z, sita, 0, psi)
        Assert.Equal(Math.Sqrt(14), X(0, 0), 12) : Assert.Equal(0.0, Y(0, 0), 12) : Assert.Equal(0.0, Z(0, 0), 12)
        Assert.Equal(0.3 ^ 2 + 1.7 ^ 2 + 2.2 ^ 2, X(0, 1) ^ 2 + Y(0, 1) ^ 2 + Z(0, 1) ^ 2, 12)   ' a rotation
        C.CoordinateTransformation(X, Y, Z, -sita, 0, -psi)
        Assert.Equal(0.3, X(0, 1), 12) : Assert.Equal(-1.7, Y(0, 1), 12) : Assert.Equal(2.2, Z(0, 1), 12)
        ' the middle angle turns about x
        X = {{0}} : Y = {{1}} : Z = {{0}}
        C.CoordinateTransformation(X, Y, Z, 0, Math.PI / 2, 0)
        Assert.Equal(0.0, Y(0, 0), 12) : Assert.Equal(1.0, Z(0, 0), 12)
    End Sub

    <Fact>
    Public Sub BitOperations()
        Dim K(,) As Double = {{12, 5}, {-1, 0}}
        Assert.Equal(New Double(,) {{6, 15}, {-11, 10}}, C.Xor_Bit(K, 1, 1, 10.0))
        Assert.Equal(New Double(,) {{8, 0}, {10, 0}}, C.And_Bit(K, 1, 1, 10.0))
        Assert.Equal(New Double(,) {{14, 15}, {-1, 10}}, C.Or_Bit(K, 1, 1, 10.0))
        Assert.Equal(New Double(,) {{-13, -6}, {0, -1}}, C.Not_Bit(K, 1, 1))
        Dim B(,) As Double = {{10, 3}, {7, 9}}
        Assert.Equal(New Double(,) {{6, 6}, {-8, 9}}, C.Xor_Bit(K, 1, 1, B))
        Assert.Equal(New Double(,) {{8, 1}, {7, 0}}, C.And_Bit(K, 1, 1, B))
        Assert.Equal(New Double(,) {{14, 7}}, C.Or_Bit(K, 0, 1, B))
    End Sub

    <Fact>
    Public Sub SudokuCodesAndSolution()
        Dim p As String = "530070000600195000098000060800060003400803001700020006060000280000419005000080079"
        Dim A(8, 8) As Double
        For k As Integer = 0 To 80 : A(k \ 9, k Mod 9) = Val(p(k)) : Next
        Dim re(0, 0) As Double
        Assert.Equal(0, C.Sudoku9(New Double(,) {{1, 2}, {3, 4}}, 2, re))
        Assert.Equal(4, C.Sudoku9(A, 9, re))
        For k As Integer = 0 To 80
            If A(k \ 9, k Mod 9) <> 0 Then Assert.Equal(A(k \ 9, k Mod 9), re(k \ 9, k Mod 9))
        Next
        For u As Integer = 0 To 8
            Dim row As New HashSet(Of Double), col As New HashSet(Of Double), box As New HashSet(Of Double)
            For v As Integer = 0 To 8
                row.Add(re(u, v)) : col.Add(re(v, u)) : box.Add(re((u \ 3) * 3 + v \ 3, (u Mod 3) * 3 + v Mod 3))
            Next
            Assert.True(row.Count = 9 AndAlso col.Count = 9 AndAlso box.Count = 9 AndAlso Not row.Contains(0))
        Next
        A(0, 2) = 10 : Assert.Equal(1, C.Sudoku9(A, 9, re))
        A(0, 2) = 2.5 : Assert.Equal(1, C.Sudoku9(A, 9, re))
        A(0, 2) = 3 : Assert.Equal(2, C.Sudoku9(A, 9, re))          ' 3 again in the first box
        Dim Uns(8, 8) As Double                                         ' no clash, but (0,8) has no digit left
        For j As Integer = 0 To 7 : Uns(0, j) = j + 1 : Next
        Uns(4, 8) = 9
        Assert.Equal(3, C.Sudoku9(Uns, 9, re))
    End Sub

    <Fact>
    Public Sub KakuroSolvesAndRejects()
        ' clue cells: Up = sum to the right, Down = sum below; -1 marks a clue-less black cell
        Dim Up(,) As Integer = {{-1, 0, 0}, {3, 0, 0}, {7, 0, 0}}
        Dim Dn(,) As Integer = {{0, 4, 6}, {0, 0, 0}, {0, 0, 0}}
        Dim Ret(2, 2) As Integer
        Assert.True(C.Kakuro(Ret, Dn, Up, 2, 2))
        Assert.Equal(New Integer(,) {{0, 0, 0}, {0, 1, 2}, {0, 3, 4}}, Ret)
        Ret = New Integer(2, 2) {} : Ret(1, 1) = 2                   ' a given that forces a repeat in column 1
        Assert.False(C.Kakuro(Ret, Dn, Up, 2, 2))
        Up(2, 0) = 20 : Ret = New Integer(2, 2) {}
        Assert.False(C.Kakuro(Ret, Dn, Up, 2, 2))
        Up(2, 0) = 7 : Up(1, 2) = 5                                   ' a clue with no white cell after it
        Assert.False(C.Kakuro(Ret, Dn, Up, 2, 2))
    End Sub

    <Fact>
    Public Sub FillNumberGames()
        Dim r As String = C.FillNumberGame(True, New Double() {1, 2, 3, 4}, "", 0, 10, 100, 0)
        Dim lines() As String = r.Split(New String() {vbCrLf}, StringSplitOptions.None)
        Assert.Contains("1+2+3+4=10", lines)
        Assert.Contains("1*2*3+4=10", lines)
        Assert.Single(C.FillNumberGame(True, New Double() {1, 2, 3, 4}, "", 0, 10, 1, 0).Split(ChrW(10)))
        Assert.Equal("", C.FillNumberGame(True, New Double() {1, 1}, "", 0, 100, 5, 0))
        Assert.Equal("(1-3)*(-2)=4", C.FillNumberGame(True, New Double() {1, 3, -2}, "", 0, 4, 5, 0))

        r = C.FillNumberGame4(New Double() {4, 7, 8, 8}, New Double(3) {}, 50, 0.000000001, 24, 0)
        Assert.NotEqual("", r)
        For Each ln As String In r.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Assert.Equal(24.0, Eval(ln.Split("="c)(0)), 9)
        Next
        Assert.Equal("", C.FillNumberGame4(New Double() {1, 1, 1, 1}, New Double(3) {}, 5, 0, 24, 0))
        Assert.Equal("3=3", C.FillNumberGame4(New Double() {3}, New Double(0) {}, 5, 0, 3, 0))

        Assert.Equal("1+2-3=0", C.FillNumberGame2Or8(New Double() {1, 2, 3}, 0, 9, 0, False))
        lines = C.FillNumberGame2Or8(New Double() {1, 2, 3}, 7, 99, 0, True).Split(New String() {vbCrLf}, StringSplitOptions.None)
        Assert.Contains("1+2*3=7", lines)
        For Each ln As String In lines
            Assert.Equal(7.0, Eval(ln.Split("="c)(0)), 9)
        Next
        Assert.Equal("123=123", C.FillNumberGame2Or8(New Double() {1, 2, 3}, 123, 9, 0, True))
    End Sub

    <Fact>
    Public Sub HashesGzipAndHtml()
        Dim f As String = Path.GetTempFileName(), z As String = Path.GetTempFileName(), u As String = Path.GetTempFileName()
        Try
            File.WriteAllText(f, "abc")
            Assert.Equal("900150983CD24FB0D6963F7D28E17F72", C.File_Own_MD5(f, 1))
            Assert.Equal("A9993E364706816ABA3E25717850C26C9CD0D89D", C.File_Own_MD5(f, 2))
            Assert.Equal("BA7816BF8F01CFEA414140DE5DAE2223B00361A396177A9CB410FF61F20015AD", C.File_Own_MD5(f, 3))
            Assert.StartsWith("CB00753F45A35E8B", C.File_Own_MD5(f, 4))
            Assert.StartsWith("DDAF35A193617ABA", C.File_Own_MD5(f, 5))
            Assert.Equal("8EB208F7E05D987A9B044A8E98C6B087F15A0BFC", C.File_Own_MD5(f, 6))
            Dim data(5000) As Byte
            For i As Integer = 0 To 5000 : data(i) = CByte(i Mod 7) : Next
            File.WriteAllBytes(f, data)
            C.GZipCompress(f, z)
            Assert.True(New FileInfo(z).Length < 5001)
            C.GZipDeCompress(z, u)
            Assert.Equal(data, File.ReadAllBytes(u))
            File.WriteAllText(f, "<Div style=""MARGIN:0cm""><meta http-equiv=""content-type""/><FONT color=""#000000""><P style=""MARGIN:0cm 0cm 0pt"">a&nbsp&lt;b&gt;" & vbCr &
                              "<P style=""MARGIN:0cm 0cm 0pt""><FONT color=""#FF0000"">f(</FONT>x)&amp;&nbsp;1</FONT></Div>")
            Assert.Equal("a <b>" & vbCrLf & "f(x)& 1", C.OpenHtml(f))
        Finally
            File.Delete(f) : File.Delete(z) : File.Delete(u)
        End Try
    End Sub

    <Fact>
    Public Sub VariableFilesRoundTrip()
        Dim a As New Matrix With {.Name = "a", .m = 2, .K1 = New Double(,) {{1, -0.1}, {1.0E-300, Double.NaN}}}
        Dim b As New Matrix With {.Name = "b_2", .m = 1, .K1 = New Double(,) {{Math.PI, Double.NegativeInfinity, 3}}}
        Dim syms As New List(Of String()) From {New String() {"s", "x=1" & vbCrLf & "\n [1 2]"}, New String() {"e", ""}}
        Dim plus As New List(Of Plural) From {New Plural(1.5, -2.0E-20) With {.Name = "z"}, New Plural(-3, Double.PositiveInfinity) With {.Name = "w"}}
        Dim s2 As New List(Of String()), m2 As New List(Of Matrix), p2 As New List(Of Plural)
        C.ParseVarFileText(C.VarFileText(syms, New Matrix() {a, b}, plus), s2, m2, p2)
        Dim check = Sub()
                        Assert.Equal(syms.Select(Function(x) x(0) & "|" & x(1)), s2.Select(Function(x) x(0) & "|" & x(1)))
                        Assert.Equal(New String() {"a", "b_2"}, m2.Select(Function(x) x.Name))
                        Assert.Equal(a.K1, m2(0).K1) : Assert.Equal(b.K1, m2(1).K1) : Assert.Equal(1, m2(1).m)
                        Assert.Equal(New Double() {1.5, -2.0E-20, -3, Double.PositiveInfinity}, p2.SelectMany(Function(x) {x.Real, x.Imag}))
                        Assert.Equal("z w", String.Join(" ", p2.Select(Function(x) x.Name)))
                    End Sub
        check()
        Dim f As String = Path.GetTempFileName()
        Try
            s2.Clear() : m2.Clear() : p2.Clear()
            C.WriteVarStream(f, syms, New Matrix() {a, b}, plus)
            Assert.True(C.ReadVarStream(f, s2, m2, p2))
            check()
            File.WriteAllText(f, "matrix{" & vbCrLf & "a=[1 2]" & vbCrLf & "}" & vbCrLf)
            Assert.False(C.ReadVarStream(f, s2, m2, p2))
            File.Delete(f)
            C.Write_Text(f, a) : C.Write_Text(f, b)
            m2.Clear()
            C.ParseVarFileText(File.ReadAllText(f), s2, m2, p2)
            Assert.Equal(New String() {"a", "b_2"}, m2.Select(Function(x) x.Name))
            Assert.Throws(Of FormatException)(Sub() C.ParseVarFileText("matrix{" & vbLf & "q=[1 2" & vbLf & "3]" & vbLf & "}", s2, m2, p2))
        Finally
            File.Delete(f)
        End Try
    End Sub
End Class
