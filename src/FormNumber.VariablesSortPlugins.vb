' Lists, exports and clears the calculator's stored variables, opens a find window and a help
' form, loads plugin assemblies into a menu, and provides matrix helpers that reverse, sort and
' solve polynomials. The handlers share form state: SymsMath is a two-row string table of symbol
' names and values, Math1 is the matrix store, PluralRunData holds complex values, and flags such
' as IsHighlightF and PopIsTrue are switched around text updates. Matrix results are written
' through MathIndex, which gives a slot for a name, and are then passed with that slot to 显示矩阵.
' AddPlugin adds a menu item whose ToolTipText keeps the assembly path, and Plugin_Click later
' reloads that path to run the plugin.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Writes one line per symbol in the form name = "value", for SymsMath columns 1 to k-1. It
    ''' copies that text into RichTextBox_math1 and then appends every matrix from Math1, starting
    ''' at index j.
    ''' </summary>
    Private Sub 显示全部变量ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示全部变量ToolStripMenuItem.Click
        Dim i As Integer, j As Integer, k As Integer
        Dim flag As Boolean
        IsDispConstant = True
        ' SymsMath has two rows (names, values), so half its Length is the column count. For
        ' example, a 2×4 table gives k = 4 and lists columns 1 to 3; with k of 1 or less no symbol
        ' text is written.
        k = SymsMath.Length \ 2

        ' j stays 0 unless a listed symbol is named "ans". It then becomes 1, and the Math1 loop
        ' below skips entry 0.
        j = 0
        RichTextBox_HighlightFunction.Clear()
        RichTextBox_HighlightFunction.SelectionColor = RichTextBox_express.ForeColor
        If (k > 1) Then
            If IsHighlightF Then
                If (SymsMath(0, 1) = "ans") Then j = 1
                RichTextBox_HighlightFunction.Text = SymsMath(0, 1) + " = """
                ' TextLength - 1 points at the opening quote just written, so the coloured range
                ' covers both quotes and the value. For "x = \"" (5 characters) it starts at
                ' offset 4.
                Dim CurrentTextLength As Integer = RichTextBox_HighlightFunction.TextLength - 1
                RichTextBox_HighlightFunction.AppendText(SymsMath(1, 1) + """")
                RichTextBox_HighlightFunction.SelectionStart = CurrentTextLength
                RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.TextLength - CurrentTextLength
                RichTextBox_HighlightFunction.SelectionColor = Me.HighlightC
                ' The caret moves to the end and the colour is reset, so the next appended name is
                ' not drawn in HighlightC.
                RichTextBox_HighlightFunction.SelectionStart = RichTextBox_HighlightFunction.TextLength
                RichTextBox_HighlightFunction.SelectionColor = RichTextBox_express.ForeColor
                For i = 2 To k - 1
                    RichTextBox_HighlightFunction.AppendText((vbNewLine + (SymsMath(0, i) + " = """)))
                    If (SymsMath(0, i) = "ans") Then j = 1
                    CurrentTextLength = (RichTextBox_HighlightFunction.TextLength - 1)
                    RichTextBox_HighlightFunction.AppendText((SymsMath(1, i) + """"))
                    RichTextBox_HighlightFunction.SelectionStart = CurrentTextLength
                    RichTextBox_HighlightFunction.SelectionLength = (RichTextBox_HighlightFunction.TextLength - CurrentTextLength)
                    RichTextBox_HighlightFunction.SelectionColor = HighlightC
                    RichTextBox_HighlightFunction.SelectionStart = RichTextBox_HighlightFunction.TextLength
                    RichTextBox_HighlightFunction.SelectionColor = RichTextBox_express.ForeColor
                Next

            Else
                RichTextBox_HighlightFunction.Text = (SymsMath(0, 1) + " = """)
                If (SymsMath(0, 1) = "ans") Then j = 1

                RichTextBox_HighlightFunction.AppendText((SymsMath(1, 1) + """"))
                For i = 2 To k - 1
                    RichTextBox_HighlightFunction.AppendText((vbNewLine + (SymsMath(0, i) + " = """)))
                    If (SymsMath(0, i) = "ans") Then j = 1

                    RichTextBox_HighlightFunction.AppendText((SymsMath(1, i) + """"))
                Next

            End If
        End If

        ' IsHighlightF is saved and turned off while text is copied and matrices are displayed, so
        ' code that reads the flag during these calls sees it off. The saved value is restored at
        ' the end.
        flag = Me.IsHighlightF
        IsHighlightF = False
        CopyRtf(Me.RichTextBox_HighlightFunction, RichTextBox_math1)
        For i = j To Math1.Length - 1
            Me.显示矩阵(Math1(i).K1, Math1(i).m, i)
        Next
        RichTextBox_math1.AppendText(vbNewLine)
        IsHighlightF = flag
    End Sub

    ''' <summary>
    ''' The only argument, "all", is neither an existing file nor a path with "\". SaveData
    ''' therefore shows a save dialog and passes ["all"] on to SaveStream unchanged.
    ''' </summary>
    Private Sub 导出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出ToolStripMenuItem.Click
        Dim str(0) As String
        str(0) = "all"
        SaveData(str)
        RichTextBox_math1.AppendText(vbNewLine)
    End Sub

    ''' <summary>
    ''' With a single entry the value is zeroed and its name is kept. Otherwise the array is cut to
    ''' one new Plural named "ans". PopIsTrue is held true only while the notice is appended.
    ''' </summary>
    Private Sub 清空变量ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空变量ToolStripMenuItem.Click
        If PluralRunData.Length = 1 Then
            PluralRunData(0).Imag = 0
            PluralRunData(0).Real = 0
        Else
            ReDim PluralRunData(0)
            PluralRunData(0) = New Plural
            PluralRunData(0).Name = "ans"
        End If
        PopIsTrue = True
        RichTextBox_express.AppendText(vbNewLine + "变量清空完毕(程序默认的变量不能清除)" + vbNewLine)
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
        PopIsTrue = False
    End Sub

    ''' <summary>
    ''' Builds a listing of PluralRunData from the last entry to the first and replaces the whole
    ''' expression box with it. Entry 0 must exist, because the first name is read before the loop.
    ''' </summary>
    Private Sub 显示全部变量ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示全部变量ToolStripMenuItem1.Click
        Dim i As Integer
        Dim stra As String
        i = PluralRunData.Length - 1
        stra = PluralRunData(i).Name + " =" + vbNewLine
        Do While i >= 0
            ' Formats each complex value. 0+0i gives "0", 0+bi gives "bi", and otherwise the real
            ' part comes first with the sign written out. For example, Real 2 and Imag -3 give " 2
            ' - 3i", and Real 2 with Imag 0 gives " 2".
            If PluralRunData(i).Real = 0 Then
                If PluralRunData(i).Imag = 0 Then
                    stra = stra + " " + "0"
                Else
                    stra = stra + " " + PluralRunData(i).Imag.ToString() + "i"
                End If
            Else
                stra = stra + " " + PluralRunData(i).Real.ToString()
                If PluralRunData(i).Imag > 0 Then
                    stra = stra + " + " + PluralRunData(i).Imag.ToString() + "i"
                ElseIf PluralRunData(i).Imag < 0 Then
                    stra = stra + " - " + (-PluralRunData(i).Imag).ToString() + "i"
                End If
            End If

            i = i - 1

            ' The next name header is written only while entries remain, so the listing ends on
            ' the value of entry 0.
            If i >= 0 Then
                stra = stra + vbNewLine + PluralRunData(i).Name + " =" + vbNewLine
            End If

        Loop
        stra += vbNewLine + "pi =" + vbNewLine + " 3.14159265358979" + vbNewLine
        stra += "e =" + vbNewLine + " 2.71828182845905" + vbNewLine
        stra += "i =" + vbNewLine + " 1i" + vbNewLine
        Me.PopIsTrue = True
        ' IsHighlightF is dropped only around the Text assignment and is then set back to True.
        If IsHighlightF Then
            IsHighlightF = False
            RichTextBox_express.Text = stra
            IsHighlightF = True
        Else
            RichTextBox_express.Text = stra
        End If
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
        PopIsTrue = False
    End Sub

    ''' <summary>
    ''' Same as the other export, but passes "plural" as the only argument to SaveData.
    ''' </summary>
    Private Sub 导出ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出ToolStripMenuItem1.Click
        Dim str(0) As String
        str(0) = "plural"
        SaveData(str)
        RichTextBox_express.AppendText(vbNewLine)
    End Sub


    ''' <summary>
    ''' The last element of par is the target. An existing file is used as is. A name without "\"
    ''' opens a save dialog. A path that does not exist yet is first checked by writing and deleting
    ''' it. The file extension then selects the SaveStream mode.
    ''' </summary>
    Private Sub SaveData(ByVal par() As String) '保存数据
        Dim strName As String, i As Integer = par.Length - 1
        If Not My.Computer.FileSystem.FileExists(par(i)) Then
            If par(i).IndexOf("\") = -1 Then
                Dim F As New SaveFileDialog()
                F.Filter = "*.Stream|*.Stream|*.Txt|*.Txt|*.xls|*.xls"

                ' The default file name is year_month_day_hour_minute_second in local time, with
                ' no zero padding.
                F.FileName = Now.Year.ToString + "_" + Now.Month.ToString + "_" + _
                Now.Day.ToString + "_" + Now.Hour.ToString + "_" + Now.Minute.ToString + "_" + Now.Second.ToString
                ' Cancelling the dialog ends the export without any message.
                If F.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                strName = F.FileName
            Else
                Try
                    ' Writing empty text and then deleting it checks that the path can be created,
                    ' and leaves no file behind for SaveStream. Any failure is reported and the
                    ' export stops.
                    My.Computer.FileSystem.WriteAllText(par(i), "", False)
                    My.Computer.FileSystem.DeleteFile(par(i))
                Catch ex As Exception
                    DispContant("最后一个变量无法识别")
                    Exit Sub
                End Try
                strName = par(i)
                ' The path is taken out of par so only the remaining arguments reach SaveStream. A
                ' lone path leaves a single empty string rather than an empty array.
                If i = 0 Then
                    par(0) = ""
                Else
                    i = i - 1
                    ReDim Preserve par(i)
                End If
            End If
        Else
            strName = par(i)
            If i = 0 Then
                par(0) = ""
            Else
                i = i - 1
                ReDim Preserve par(i)
            End If
        End If
        ' Extensions are compared in lower case: .stream gives mode 1, .txt mode 0, .xls mode 2.
        ' Any other extension exits without the saved message.
        If strName.ToLower.EndsWith(".stream") Then
            SaveStream(par, strName, 1)
        ElseIf strName.ToLower.EndsWith(".txt") Then
            SaveStream(par, strName, 0)
        ElseIf strName.ToLower.EndsWith(".xls") Then
            SaveStream(par, strName, 2)
        Else
            Exit Sub
        End If
        Me.DispContant("数据已经保存到:" + strName)
    End Sub

    ''' <summary>
    ''' Passes the selected text and the expression box to FormFind. If the window is already
    ''' visible, it is first raised, matched to this form's TopMost, and restored from minimized.
    ''' </summary>
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        FormFind.findTxe = Me.RichTextBox_express.SelectedText
        FormFind.rich = RichTextBox_express
        If FormFind.Visible Then
            FormFind.TopMost = Me.TopMost
            FormFind.TopLevel = True
            If FormFind.WindowState = FormWindowState.Minimized Then
                FormFind.WindowState = FormWindowState.Normal
            End If
        End If

        FormFind.Show()
    End Sub


#Region "专家工具"
    ''' <summary>
    ''' Reverses the row-major element order of matrix a, which equals a 180° rotation, and stores
    ''' the result under name_. For example, [[1,2],[3,4]] becomes [[4,3],[2,1]].
    ''' </summary>
    Private Sub Reverse(ByVal a As String, ByVal name_ As String)
        Dim i As Integer, j As Integer, k As Integer, index As Integer
        Dim Kz(,) As Double, b() As Double
        Dim n As Integer
        Dim num As Integer
        index = Me.GetMathIndex(a)
        If index = -1 Then
            Me.DispContant("无法识别的矩阵变量:" + a)
            Exit Sub
        End If
        ReDim Kz(0, 0)
        n = Math1(index).m
        Math1(index).GetK(Kz)
        ' num is the last column index. For a 2×3 matrix, 6 \ 2 - 1 = 2, and n then becomes the
        ' last row index, 1.
        num = Kz.Length \ n - 1
        n = n - 1
        j = Kz.Length - 1
        ReDim b(j)
        ' The first pass fills b from its end while reading row by row. The second pass reads b
        ' from the start, so each element lands in its mirrored position.
        For i = 0 To n
            For k = 0 To num
                b(j) = Kz(i, k)
                j = j - 1
            Next
        Next
        j = 0
        For i = 0 To n
            For k = 0 To num
                Kz(i, k) = b(j)
                j = j + 1
            Next
        Next
        ' MathIndex is used without a -1 check, unlike GetMathIndex above. Its slot receives both
        ' the row count and the data.
        index = Me.MathIndex(name_)
        Math1(index).m = n + 1
        Math1(index).SetK(Kz)
        Me.显示矩阵(Kz, n + 1, index)

    End Sub

    '对矩阵从小到大排列
    Private Sub SortNumber(ByVal pars() As String, ByVal name_ As String)
        ' pars(0) is the key matrix and later names are companion matrices. A last argument that
        ' converts to an Integer is a layout flag and is not a name.
        Dim Math2() As Matrix
        Dim i As Integer, j As Integer, k As Integer, num As Integer, index(,) As Integer
        Dim flag As Boolean = False
        Dim flagsort As Boolean
        Dim temp As Double
        Dim data() As Double
        k = pars.Length - 1
        ReDim Math2(0)
        If k > 0 Then
            Try
                ' A non-numeric last argument throws here, leaving k unchanged, so it stays a
                ' matrix name. A numeric one is dropped even when it is 0, and only a nonzero
                ' value sets flag.
                If CType(pars(k), Integer) <> 0 Then flag = True
                k = k - 1
            Catch ex As Exception
            End Try
            ReDim Math2(k)
        End If
        num = Me.GetMathIndex(pars(0))
        If num = -1 Then
            Me.DispContant("无法识别的矩阵变量:" + pars(0))
            Exit Sub
        End If
        ' Each matrix is rebuilt into a new Matrix via SetK. These new objects are what later
        ' replace entries in Math1.
        Math2(0) = New Matrix()
        Math2(0).m = Math1(num).m
        Math2(0).SetK(Math1(num).K1)
        While k > 0
            num = Me.GetMathIndex(pars(k))
            If num = -1 Then
                Me.DispContant("无法识别的矩阵变量:" + pars(k))
                Exit Sub
            End If
            Math2(k) = New Matrix()
            Math2(k).m = Math1(num).m
            Math2(k).SetK(Math1(num).K1)
            ' Every companion must match the key matrix in both row count and element count, or
            ' nothing is stored.
            If Not (Math2(k).m = Math2(0).m) Or Not (Math2(k).K1.Length = Math2(0).K1.Length) Then
                Me.DispContant(pars(0) + "矩阵与矩阵" + pars(k) + "维数不一致")
                Exit Sub
            End If
            k = k - 1
        End While

        ' index keeps the original (row, column) of each key value, so the same permutation can be
        ' applied to the companions.
        ReDim index(Math2(0).K1.Length - 1, 1)
        ReDim data(Math2(0).K1.Length - 1)

        i = 0
        For j = 0 To Math2(0).m - 1
            For num = 0 To Math2(0).K1.Length \ Math2(0).m - 1
                data(i) = Math2(0).K1(j, num)
                index(i, 0) = j
                index(i, 1) = num
                i = i + 1
            Next
        Next

        ' Shell-style ascending sort. The gap starts at half the count, rounded up. Passes at one
        ' gap repeat until a pass makes no swap, and only then does the gap halve. For 5 values
        ' the gaps are 3 and then 1, and it ends after a clean gap-1 pass. A single value exits at
        ' once.
        flagsort = False
        i = (data.Length + 1) \ 2
        Do While True
            For j = 0 To data.Length - i - 1
                If data(j) > data(j + i) Then
                    flagsort = True
                    temp = data(j)
                    data(j) = data(j + i)
                    data(j + i) = temp
                    k = index(j, 0)
                    index(j, 0) = index(j + i, 0)
                    index(j + i, 0) = k

                    k = index(j, 1)
                    index(j, 1) = index(j + i, 1)
                    index(j + i, 1) = k
                End If

            Next
            If flagsort Then
                flagsort = False
            Else
                i = i \ 2
                If i <= 0 Then Exit Do
            End If

        Loop

        ' A nonzero flag writes the sorted values column by column, otherwise row by row. For
        ' example, sorted 1,2,3,4 in a 2×2 give [[1,3],[2,4]] or [[1,2],[3,4]].
        k = 0
        If flag Then
            For num = 0 To Math2(0).K1.Length \ Math2(0).m - 1
                For j = 0 To Math2(0).m - 1
                    Math2(0).K1(j, num) = data(k)
                    k = k + 1
                Next
            Next

            ' Each companion is read in the key's sorted order through index and written back in
            ' the same layout, so paired elements stay aligned with the key.
            For i = 1 To Math2.Length - 1
                For k = 0 To data.Length - 1
                    data(k) = Math2(i).K1(index(k, 0), index(k, 1))
                Next
                k = 0
                For num = 0 To Math2(0).K1.Length \ Math2(0).m - 1
                    For j = 0 To Math2(0).m - 1
                        Math2(i).K1(j, num) = data(k)
                        k = k + 1
                    Next
                Next
            Next

        Else
            For j = 0 To Math2(0).m - 1
                For num = 0 To Math2(0).K1.Length \ Math2(0).m - 1
                    Math2(0).K1(j, num) = data(k)
                    k = k + 1
                Next
            Next

            For i = 1 To Math2.Length - 1
                For k = 0 To data.Length - 1
                    data(k) = Math2(i).K1(index(k, 0), index(k, 1))
                Next
                k = 0
                For j = 0 To Math2(0).m - 1
                    For num = 0 To Math2(0).K1.Length \ Math2(0).m - 1
                        Math2(i).K1(j, num) = data(k)
                        k = k + 1
                    Next
                Next

            Next

        End If
        ' Results are stored under their names, into an existing entry or a new one. The first takes
        ' name_, with "1" added when there are several, and the others take their own name plus "1".
        If Math2.Length > 1 Then
            Math2(0).Name = name_ + "1"
        Else
            Math2(0).Name = name_
        End If

        ' MathIndex supplies the slot, and the new Matrix object takes the place of whatever was
        ' stored there.
        k = MathIndex(Math2(0).Name)
        Math1(k) = Math2(0)
        Me.显示矩阵(Math2(0).K1, Math2(0).m, k)
        For i = 1 To Math2.Length - 1
            ' Math2(i) was loaded from pars(i), so each companion is saved as its own name plus
            ' "1". Its row count equals the key's, which was checked above.
            Math2(i).Name = pars(i) + "1"
            k = MathIndex(Math2(i).Name)
            Math1(k) = Math2(i)
            Me.显示矩阵(Math2(i).K1, Math2(0).m, k)
        Next

    End Sub

    '4阶方程求解
    Private Sub Poly4Solve_(ByVal a As String, ByVal x As String, ByVal name_ As String)
        ' Coefficients come from a one-row matrix variable, or else from the symbol's value or the
        ' text a itself, parsed for variable x by PolyGetMatrixFromSym. Kz(0,0) is the coefficient
        ' of the highest power.
        Dim index As Integer, maxIndex As Integer, j As Integer
        Dim Kz(,) As Double, i As Integer
        ReDim Kz(0, 0)
        index = GetMathIndex(a)     '读方程系数
        If index = -1 Then
            index = Me.GetSymIndex(a)
            Dim str_ As String
            If index = -1 Then
                str_ = a
            Else
                str_ = SymsMath(1, index)
            End If
            If Not PolyGetMatrixFromSym(str_, x, Kz) Then
                DispContant("错误的变量:" + a)
                Exit Sub
            End If
        Else
            If Math1(index).m > 1 Then
                DispContant("参数必须是行数为1的矩阵变量")
                Exit Sub
            End If
            Math1(index).GetK(Kz)
        End If
        maxIndex = Kz.Length - 1
        index = maxIndex
        ' The parameter a is reused to build the output text, and zero coefficients are left out
        ' of the equation string.
        a = ""
        For i = 0 To maxIndex
            If Kz(0, i) > 0 Then
                a = a + "+" + Kz(0, i).ToString + "*" + x + "^" + index.ToString
            ElseIf Kz(0, i) < 0 Then
                a = a + "-" + Math.Abs(Kz(0, i)).ToString + "*" + x + "^" + index.ToString
            End If
            index = index - 1
        Next
        ' Tidies the equation text. For [1,-3,2] with x, "+1*x^2-3*x^1+2*x^0" becomes "x^2-3*x+2".
        ' The "1*" pattern is not removed after a letter, digit or dot, so "21*" and "0.1*" keep
        ' their 1.
        If a.StartsWith("+") Then a = Mid(a, 2, a.Length - 1)
        a = a.Replace("*" + x + "^0", "")
        a = RegReplace(a, x + "\^1\b", x)
        a = RegReplace(a, "(?<![\w.])1\*", "")
        a = "方程:" + a + "=0 的根如下" + vbNewLine
        ' i becomes the first nonzero coefficient, so leading zeros lower the degree. A degree
        ' below 1, including all zeros, is rejected.
        For i = 0 To maxIndex
            If Kz(0, i) <> 0 Then Exit For
        Next
        index = maxIndex - i
        If index < 1 Then
            Me.DispContant("参数有误")
            Exit Sub
        End If
        Dim m As Integer
        ' For even degree, the loop checks every odd-power coefficient. If one is nonzero, the
        ' loop exits early with m < maxIndex and m is set to 0 for a normal solve. If all are
        ' zero, m ends past maxIndex and the polynomial is solved in x².
        If index Mod 2 = 0 Then
            For m = i + 1 To maxIndex - 1 Step 2
                If Kz(0, m) <> 0 Then Exit For
            Next
            If m < maxIndex Then
                m = 0
            Else
                ' The even-power coefficients are packed at the end of Kz. For x^4-5x^2+4, Kz
                ' [1,0,-5,0,4] becomes [1,0,1,-5,4]. With i = 2 this gives y²-5y+4, whose roots
                ' are y = 1 and y = 4.
                For m = maxIndex - 2 To i Step -2
                    maxIndex = maxIndex - 1
                    Kz(0, maxIndex) = Kz(0, m)
                Next
                m = 1
                i = maxIndex
                maxIndex = Kz.Length - 1
                index = maxIndex - i
            End If
        End If
        ' Matrix_ spans 0 to degree in each dimension. Its first row holds -Kz(0,j)/Kz(0,i) for
        ' each lower term and its subdiagonal holds 1, which is the companion-matrix form whose
        ' eigenvalues are polynomial roots.
        Dim Matrix_(index, index) As Double
        index = 0
        For j = i + 1 To maxIndex
            Matrix_(0, index) = -Kz(0, j) / Kz(0, i)
            index = index + 1
        Next
        maxIndex = maxIndex - i
        For index = 1 To maxIndex
            Matrix_(index, index - 1) = 1
        Next
        Dim aa(,) As Double
        ReDim aa(0, 0)
        If Run_Function.Math_Matrix_EigenValue(Matrix_, maxIndex + 1, 400, 10, aa, True) Then
            ' aa gives each eigenvalue's real part in column 0 and imaginary part in column 1.
            ' maxIndex is set to its row count minus one, and that many results are printed and
            ' stored.
            maxIndex = aa.Length \ 2 - 1
            If m = 0 Then
                ReDim Matrix_(maxIndex - 1, 1)
                For i = 0 To maxIndex - 1
                    Matrix_(i, 0) = aa(i, 0)
                    Matrix_(i, 1) = aa(i, 1)
                    a = a + "x(" + (i + 1).ToString + ")= "
                    ' An imaginary part of 0 prints only the real value, and a real part of 0
                    ' prints only the imaginary value with "i". Otherwise the result prints as "a
                    ' + bi" or "a - bi".
                    If aa(i, 1) = 0 Then
                        a = a + aa(i, 0).ToString
                    ElseIf aa(i, 0) = 0 Then
                        a = a + aa(i, 1).ToString + "i"
                    Else
                        a = a + aa(i, 0).ToString
                        If (aa(i, 1) < 0) Then
                            a = a + " - " + (-aa(i, 1)).ToString
                        Else
                            a = a + " + " + aa(i, 1).ToString
                        End If
                        a = a + "i"
                    End If
                    a = a + vbNewLine
                Next
            Else
                ' In the x² case each y root gives two x roots, +sqrt(y) and -sqrt(y), stored on
                ' consecutive rows. For y = 4 that is 2 and -2, so the row count doubles.
                ReDim Matrix_(maxIndex + maxIndex - 1, 1)
                Dim Pl1 As New Plural, Pl2 As New Plural
                m = 0
                For i = 0 To maxIndex - 1
                    Pl1.Real = aa(i, 0)
                    Pl1.Imag = aa(i, 1)
                    Pl2 = Pl1.PluralSqrt(Pl1)
                    Matrix_(m, 0) = Pl2.Real
                    Matrix_(m, 1) = Pl2.Imag

                    a = a + "x(" + (m + 1).ToString + ")= "
                    If Matrix_(m, 1) = 0 Then
                        a = a + Matrix_(m, 0).ToString
                    ElseIf Matrix_(m, 0) = 0 Then
                        a = a + Matrix_(m, 1).ToString + "i"
                    Else
                        a = a + Matrix_(m, 0).ToString
                        If (Matrix_(m, 1) < 0) Then
                            a = a + " - " + (-Matrix_(m, 1)).ToString
                        Else
                            a = a + " + " + Matrix_(m, 1).ToString
                        End If
                        a = a + "i"
                    End If
                    a = a + vbNewLine
                    m = m + 1
                    Matrix_(m, 0) = -Pl2.Real
                    Matrix_(m, 1) = -Pl2.Imag

                    a = a + "x(" + (m + 1).ToString + ")= "
                    If Matrix_(m, 1) = 0 Then
                        a = a + Matrix_(m, 0).ToString
                    ElseIf Matrix_(m, 0) = 0 Then
                        a = a + Matrix_(m, 1).ToString + "i"
                    Else
                        a = a + Matrix_(m, 0).ToString
                        If (Matrix_(m, 1) < 0) Then
                            a = a + " - " + (-Matrix_(m, 1)).ToString
                        Else
                            a = a + " + " + Matrix_(m, 1).ToString
                        End If
                        a = a + "i"
                    End If
                    a = a + vbNewLine
                    m = m + 1
                Next
                maxIndex = maxIndex + maxIndex
            End If
            Me.DispContant(a)
            ' The roots are stored under name_ as an n×2 matrix of real and imaginary parts.
            index = MathIndex(name_)
            Math1(index).m = maxIndex
            Math1(index).SetK(Matrix_)
            Me.显示矩阵(Matrix_, maxIndex, index)
        Else
            Me.DispContant("求解失败。请尝试其它方法")
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim Obj As New FormHelp
        Dim str As String
        ' The selected text is lowercased and has its spaces removed before StrConvSK. A match
        ' against FunctionPluralName picks its topic page, and anything else falls back to a fixed
        ' page.
        str = StrConvSK(RichTextBox_express.SelectedText.ToLower.Replace(" ", ""))
        ' And does not short-circuit, so FunctionPluralName must be set even when nothing is
        ' selected. The name must appear between "|" delimiters in that list. The topic path uses
        ' the selected text with spaces removed but not lowercased.
        If (str = "") = False And FunctionPluralName.ToLower.IndexOf("|" + str + "|") <> -1 Then
            str = "算式解析\" + RichTextBox_express.SelectedText.Replace(" ", "")
        Else
            str = "备用文件\更新历史"
        End If
        Obj.BackColor = Me.BackColor
        Obj.TopMost = Me.TopMost
        Obj.SetText = str
        ' This handler does not show the help form itself. It hands the form over through ObjForma
        ' and starts a 24 ms timer whose Tick goes to TimerTick.
        Dim time1 As New Timer
        time1.Interval = 24
        ObjForma = Obj
        AddHandler time1.Tick, AddressOf TimerTick
        time1.Enabled = True

    End Sub

    Private Sub 添加ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 添加ToolStripMenuItem.Click
        Dim f As New OpenFileDialog
        Dim i As Integer
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' AddPlugin returns 0 on any failure, -1 when a plugin of the same name already had an
            ' item, and 1 for a new item. Only 0 is reported.
            i = AddPlugin(f.FileName)
            If i = 0 Then MessageBox.Show("不能识别的插件。")
        End If
    End Sub
    ''' <summary>
    ''' The path comes from the item's ToolTipText. An .exe is started as a process. Any other file
    ''' is loaded as an assembly, and its type plugin.plugin is created and its Open method called
    ''' with no arguments.
    ''' </summary>
    Private Sub Plugin_Click(ByVal obj As ToolStripItem, ByVal e As System.EventArgs)
        If My.Computer.FileSystem.FileExists(obj.ToolTipText) Then
            If obj.ToolTipText.ToLower.EndsWith(".exe") Then
                Try
                    Process.Start(obj.ToolTipText)
                Catch ex As Exception
                    MessageBox.Show("操作失败!")
                End Try
            Else
                Try
                    Dim f As Reflection.Assembly
                    f = Reflection.Assembly.LoadFile(obj.ToolTipText)
                    Dim c As Type, o As Object
                    ' If the type is missing, c is Nothing and c.FullName throws, so the catch
                    ' shows the failure message.
                    c = f.GetType("plugin.plugin")
                    o = f.CreateInstance(c.FullName)
                    c.GetMethod("Open").Invoke(o, Nothing)
                Catch ex As Exception
                    MessageBox.Show("操作失败!")
                End Try
            End If
        Else
            MessageBox.Show(obj.ToolTipText + ":文件丢失!")
        End If

    End Sub
    ''' <summary>
    ''' The plugin's Name method supplies the menu text. If an item with that text exists, only its
    ''' path is replaced and no second click handler is added.
    ''' </summary>
    Private Function AddPlugin(ByVal PluginFile As String) As Integer
        Try
            Dim f As Reflection.Assembly
            f = Reflection.Assembly.LoadFile(PluginFile)
            Dim c As Type, o As Object, Tname As String
            c = f.GetType("plugin.plugin")
            o = f.CreateInstance(c.FullName)
            Tname = c.GetMethod("Name").Invoke(o, Nothing)
            For Each d As ToolStripItem In Tool_Plugin.DropDownItems
                If (d.Text = Tname) Then

                    d.ToolTipText = PluginFile
                    Return -1
                End If
            Next d
            Dim tool1 As ToolStripItem
            tool1 = Tool_Plugin.DropDownItems.Add(Tname)
            tool1.ToolTipText = PluginFile
            AddHandler tool1.Click, AddressOf Plugin_Click
            Return 1

        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region
#Region "线性代数"


#End Region
    ''' <summary>
    ''' For a 3×3 matrix, returns the sum of the three principal 2×2 minors: a00a11-a01a10 +
    ''' a00a22-a02a20 + a11a22-a12a21. The identity matrix gives 3. A must be at least 3×3.
    ''' </summary>
    Private Function MechanicsI2(ByVal A(,) As Double) As Double
        Return A(0, 0) * (A(2, 2) + A(1, 1)) - A(0, 2) * A(2, 0) - A(0, 1) * A(1, 0) - A(2, 1) * A(1, 2) + A(2, 2) * A(1, 1)
    End Function
End Class
