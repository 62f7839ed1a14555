' Adds the calculator's built-in commands and some window handlers to the form: file hashing, hex
' and text conversion, random numbers, standard deviation, confidence intervals, range masking,
' root solving, expression checks, value mapping, and running user-defined functions from script
' or VB.NET source files. The compute methods follow a common path. They resolve each argument
' from the string symbol table (GetSymIndex/SymsMath) or the matrix table (GetMathIndex/Math1), or
' parse it as a literal. Parse errors are shown through DispContant and the method exits early.
' Otherwise a Run_Function routine does the work, and the result is stored under name_ via
' MathIndex or SymIndex and displayed. The UI handlers use Button_Matrix.Enabled to pick which
' input box receives keypad input.
Imports System.Text
Imports System.IO
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '输入框的高度
    '定义一个运算结构
    '定义一个单一结构
    '执行矩阵运算

    Private Sub Hash(ByVal f As String, ByVal type_ As String, ByVal name_ As String)
        '求Hash值
        Dim index_ As Integer = GetSymIndex(f)
        ' If f names a string variable, its stored text is used as the comma-separated file list.
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        Dim fs() As String = f.Split(",")
        Dim iLength As Integer = fs.Length - 1
        Dim t As Integer
        index_ = 0
        ' Removes paths that do not exist by moving the last entry into their slot and shrinking
        ' the bound, so the surviving files can end up in a different order. For "a,x,b" where x
        ' is missing, the result is a, b.
        Do While index_ <= iLength
            If My.Computer.FileSystem.FileExists(fs(index_)) Then
                index_ += 1
            Else
                '空文件
                fs(index_) = fs(iLength)
                iLength -= 1
            End If
        Loop
        ' When no listed file exists, the user picks files instead. If f itself parses to a number
        ' from 1 to 63, that number becomes the hash mask and type_ is never parsed.
        If iLength < 0 Then
            Dim openfile As New OpenFileDialog With {.Filter = "*.*|*.*|*.txt|*.txt|*.rmvb|*.rmvb", .Multiselect = True}
            If openfile.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            fs = openfile.FileNames
            iLength = fs.Length - 1
            Try
                t = CInt(CDbl(f))
            Catch ex As Exception
                t = -1
            End Try
            If t >= 1 And t <= 63 Then
                '指明为直接求文件的Hash值
                GoTo end1
            End If
        End If
        Try
            ' t is a bit mask from 1 to 63 that selects which digests to compute per file.
            t = CInt(type_)
            If t < 1 Or t > 63 Then
                DispContant("第二个参数的范围只能介于1与63之间")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第二个参数无法识别:" & type_)
            Exit Sub
        End Try
end1:
        Dim out As String = ""
        Try
            Dim tt As Integer = t
            ' Each file starts from the same mask (tt), then each bit is peeled off from high to
            ' low. For example, 37 = 32+4+1 produces RIPEMD160 (leaving 5), then SHA256 (leaving
            ' 1), then MD5.
            For index_ = 0 To iLength
                f = fs(index_)
                out += vbCrLf & "FilePath:" & f
                t = tt
                If t > 31 Then
                    'RIPEMD
                    out += vbCrLf & "RIPEMD160:" & Run_Function.File_Own_MD5(f, 6)
                    t -= 32
                End If
                If t > 15 Then
                    'SHA-512
                    out += vbCrLf & "SHA512:" & Run_Function.File_Own_MD5(f, 5)
                    t -= 16
                End If
                If t > 7 Then
                    'SHA-384
                    out += vbCrLf & "SHA384:" & Run_Function.File_Own_MD5(f, 4)
                    t -= 8
                End If
                If t > 3 Then
                    'SHA-256
                    out += vbCrLf & "SHA256:" & Run_Function.File_Own_MD5(f, 3)
                    t -= 4
                End If
                If t > 1 Then
                    'SHA1
                    out += vbCrLf & "SHA1:" & Run_Function.File_Own_MD5(f, 2)
                    t -= 2
                End If
                If t = 1 Then
                    'MD5
                    out += vbCrLf & "MD5:" & Run_Function.File_Own_MD5(f, 1)
                End If
                ' A blank line separates files, but none is added after the last one.
                If index_ < iLength Then
                    out += vbCrLf
                End If
            Next
        Catch ex As Exception
            DispContant("求解文件Hash值失败.")
            Exit Sub
        End Try
        ' The report is stored as a string variable named name_ and shown through DispSyms.
        index_ = SymIndex(name_)
        SymsMath(1, index_) = out
        out = name_ & " = """ & out & """"
        DispSyms(index_)
    End Sub
    Private Sub Button_topan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_topan.Click
        ' Hides the form to the tray; the tray icon handler below reverses this.
        Me.Hide()
        NotifyIcon1.Visible = True
    End Sub
    ''' <summary>
    ''' Runs on a single mouse click on the tray icon: it shows the form again, hides the icon, and
    ''' focuses an input box.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        Me.Show()
        NotifyIcon1.Visible = False
        If Button_Matrix.Enabled Then
            RichTextBox_math1.Focus()
        Else
            RichTextBox_express.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Shared keypad handler: inserts the clicked control's Text at the caret of the active box.
    ''' When Button_Matrix is enabled, the expression box is active; otherwise the matrix box is.
    ''' The text is read late-bound from sender.
    ''' </summary>
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        '点击按钮事件
        Dim obj As RichTextBox
        If Button_Matrix.Enabled Then
            obj = RichTextBox_express
        Else
            obj = RichTextBox_math1
        End If
        obj.SelectedText = sender.text
        obj.SelectionLength = 0
        obj.Focus()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '按下回车
        If Button_Matrix.Enabled Then
            RichTextBox_express.Focus()
        Else
            RichTextBox_math1.Focus()
        End If
        ' Simulates Enter by calling the active box's KeyDown handler directly with a synthetic
        ' KeyEventArgs. Because no real key press follows, the line feed is inserted here unless
        ' that handler set SuppressKeyPress.
        Dim k As New KeyEventArgs(Keys.Enter), obj As RichTextBox = If(Button_Matrix.Enabled, RichTextBox_express, RichTextBox_math1)
        If Button_Matrix.Enabled Then RichTextBox_express_KeyDown(obj, k) Else RichTextBox_math1_KeyDown(obj, k)
        If Not k.SuppressKeyPress Then obj.SelectedText = vbLf
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '回退
        If Button_Matrix.Enabled Then
            RichTextBox_express.Focus()
        Else
            RichTextBox_math1.Focus()
        End If
        Dim obj As RichTextBox = If(Button_Matrix.Enabled, RichTextBox_express, RichTextBox_math1)
        ' Acts as backspace: selects the single character before the caret and deletes it. At
        ' position 0 nothing happens.
        If obj.SelectionStart > 0 Then obj.Select(obj.SelectionStart - 1, 1) : obj.SelectedText = ""
    End Sub
    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
        ' If the plot window is already open, it takes this form's TopMost setting and is restored
        ' from minimized before Show brings it forward.
        If FormPlotData.Visible Then
            FormPlotData.TopMost = Me.TopMost
            FormPlotData.TopLevel = True
            If FormPlotData.WindowState = FormWindowState.Minimized Then
                FormPlotData.WindowState = FormWindowState.Normal
            End If
        End If
        FormPlotData.Show()
    End Sub

    Private Sub StringToASCII(ByRef f As String, ByRef Name_ As String, ByRef Type_ As Integer)
        '字符串转ASCII
        Dim index_ As Integer = GetSymIndex(f)
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        Dim out As String = ""
        ' Type_ -1 turns each UTF-16 character into its hex code, building the list from the last
        ' character backwards and trimming the final comma. For example, "AB" gives "41,42".
        If Type_ = -1 Then
            For index_ = f.Length To 1 Step -1
                out = Hex(AscW(Mid(f, index_, 1))) & "," & out
            Next
            If out.Length > 0 Then out = Mid(out, 1, out.Length - 1)
        ElseIf Type_ = 1 Then
            '行为1
            f = f.Replace(" ", ",")
            Do While f.IndexOf(",,") > -1
                f = f.Replace(",,", ",")
            Loop
            Dim ss() As String = f.Split(",")
            index_ = ss.Length
            Do While index_ > 0
                index_ -= 1
                Try
                    out = ChrW(CInt("&H" & ss(index_))) & out
                Catch ex As Exception
                    DispContant("无法识别的数据:" & ss(index_))
                    Exit Sub
                End Try
            Loop
        End If
        ' Any other Type_ stores an empty string. The result always goes to a string variable, not
        ' a matrix.
        index_ = SymIndex(Name_)
        SymsMath(1, index_) = out
        DispContant(Name_ & " = " & vbCrLf & """" & out & """")
    End Sub
    Private Sub DisplayVariable(ByVal arry() As String)
        '显示变量
        IsDispConstant = True
        For i As Integer = 0 To arry.Length - 1
            Dim k As Integer = GetMathIndex(arry(i))
            If k = -1 Then
                k = GetSymIndex(arry(i))
                If k = -1 Then
                    DispContant(arry(i))
                Else
                    DispContant(SymsMath(0, k) & " = """ & SymsMath(1, k) & """")
                End If
            Else
                显示矩阵(Math1(k).K1, Math1(k).m, k)
            End If
        Next
    End Sub
    Public Sub SetFont(ByRef Font0 As Font)
        '设置字体
        RichTextBox_math1.Font = Font0
        RichTextBox_express.Font = Font0
        RichTextBox_HighlightFunction.Font = Font0
        ListBox1.Font = Font0
        ListBox2.Font = Font0
        Dim si As SizeF
        Using g As Graphics = CreateGraphics()
            ' The list boxes are sized to fit this sample text plus 14 pixels of padding.
            si = g.MeasureString("NormalConfidenceInterval2", Font0)
        End Using
        Dim Width_ As Integer = si.Width + 14
        ListBox1.Width = Width_
        ListBox2.Width = Width_

        ' Measures one line's height in the new font on a scratch box. It reads the Y at the end
        ' of a one-line text and at the end of a two-line text and takes the difference. That
        ' height centres the arrow label on the first line of RichTextBox3.
        Dim temp As RichTextBox = New RichTextBox
        temp.Font = Font0
        temp.Text = "N"
        Dim n As Integer = temp.GetPositionFromCharIndex(1).Y
        temp.Text &= vbCrLf & "N"
        n = temp.GetPositionFromCharIndex(temp.TextLength).Y - n
        ArrowTop = RichTextBox3.Top + (n - Label_Jiantou.Height) \ 2
    End Sub
    Public Sub RandNumber(ByVal a As String, ByVal b As String, ByVal m As String, ByVal x0 As String, ByVal u As String, _
                          ByVal r As String, ByVal n_ As String, ByVal name_ As String, ByVal Type_ As Integer)
        '生成随机数
        Dim a_, b_, m_, x0_ As Long
        Dim u_, r_ As Double
        Dim TempK(,) As Double = New Double(0, 0) {}
        Dim n As Integer
        Try
            a_ = CLng(a)
            b_ = CLng(b)
            m_ = CLng(m)
            x0_ = CLng(x0)
            u_ = CDbl(u)
            r_ = CDbl(r)
            ' An empty count defaults to 10; counts below 1 are raised to 1.
            If n_ = "" Then
                n = 10
            Else
                n = CInt(n_)
                If n < 1 Then n = 1
            End If
        Catch ex As Exception
            DispContant(ex.Message)
            Exit Sub
        End Try
        ' The seed -1234507 is a sentinel meaning "seed from Environment.TickCount", so repeated
        ' calls produce different sequences.
        If x0_ = -1234507 Then
            x0_ = Environment.TickCount
        End If
        ' Type_ 1 uses the LCG routine and -1 the normal-distribution routine, both with all
        ' parameters. Type_ 2 passes only a_ and n. Any other value stores the initial 1×1 zero
        ' array.
        If Type_ = 1 Then
            '均匀分布 f(X)=1/(b - a)
            TempK = Run_Function.RandLCG(a_, b_, m_, x0_, u_, r_, n)
        ElseIf Type_ = -1 Then
            '正态分布 f(X) = 1/(sqrt(2Pi))*exp(-(X-u)^2/(2r))
            TempK = Run_Function.RandNormalDistribution(a_, b_, m_, x0_, u_, r_, n)
        ElseIf Type_ = 2 Then
            '素数生成器算法
            TempK = Run_Function.RandHalton(a_, n)
        End If
        ' The generated array is stored under name_ with m set to 1.
        n = MathIndex(name_)
        Math1(n).m = 1
        Math1(n).SetK(TempK)
        显示矩阵(TempK, 1, n)
    End Sub
    ''' <summary>
    ''' Returns the sample standard deviation of all elements, treating m as the row count and
    ''' X.Length \ m as the column count. Example: a 1×2 array [1,3] with m=1 gives a mean of 2, a
    ''' sum of squares of 2, and a divisor of 1, so the result is √2.
    ''' </summary>
    Public Function STD(ByVal X(,) As Double, ByVal m As Integer) As Double
        '按列求标准差,第一行为X的行数
        If X.Length = 1 Then Return 0
        Dim i, j, L As Integer
        Dim AVG, Sum As Double
        AVG = 0
        Sum = 0
        L = X.Length \ m - 1
        m -= 1
        For i = 0 To m
            For j = 0 To L
                AVG += X(i, j)
            Next
        Next
        AVG /= X.Length
        For i = 0 To m
            For j = 0 To L
                Sum += (X(i, j) - AVG) ^ 2
            Next
        Next
        Sum /= X.Length - 1
        Return Math.Sqrt(Sum)
    End Function
    Public Sub ConfidenceInterval(ByVal X0 As String, ByVal r0 As String, ByVal p0 As String, ByRef name_ As String, ByRef Type_ As Integer)
        '正态分布参数估计,求单个变量或者数值的正态置信区间
        Dim m As Integer
        Dim P, r As Double
        Dim index As Integer
        Dim K(,) As Double = New Double(0, 0) {}
        Dim R1(,) As Double = New Double(0, 0) {}
        ' X0 can be a matrix variable, whose data and m are copied, or a numeric literal treated
        ' as a 1×1 array with m=1.
        index = GetMathIndex(X0)
        If index <> -1 Then
            m = Math1(index).m
            Math1(index).GetK(K)
        Else
            Try
                K(0, 0) = CDbl(X0)
            Catch ex As Exception
                DispContant(ex.Message)
                Exit Sub
            End Try
            m = 1
        End If
        ' Both r0 and p0 must parse even when Type_ 1 does not use r.
        Try
            r = CDbl(r0)
            P = CDbl(p0)
        Catch ex As Exception
            DispContant(ex.Message)
            Exit Sub
        End Try
        ' Type_ 1 calls the interval routine without r; Type_ 2 also passes r. Any other value
        ' stores the initial 1×1 zero array.
        If Type_ = 1 Then
            '一个
            R1 = Run_Function.NormalDistributionConfidenceInterval(K, m, P)
        ElseIf Type_ = 2 Then
            R1 = Run_Function.NormalDistributionConfidenceInterval(K, m, P, r)
        End If
        index = MathIndex(name_)
        Math1(index).m = 1
        Math1(index).SetK(R1)
        显示矩阵(R1, 1, index)
    End Sub
    Public Sub DoubleConfidenceInterval(ByVal X0 As String, ByVal Y0 As String, ByVal rx0 As String, ByVal ry0 As String, ByVal conf0 As String, ByRef name_ As String, ByRef Type_ As Integer)
        '正态总体均值差的区间估计
        Dim m As Integer
        Dim rx, ry, conf As Double
        Dim index, Index_ As Integer
        Dim R1(,) As Double = New Double(0, 0) {}
        ' Unlike the single-sample version, both samples must be existing matrix variables;
        ' literals are rejected.
        index = GetMathIndex(X0)
        If index = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        End If
        '第二个矩阵
        Index_ = GetMathIndex(Y0)
        If Index_ = -1 Then
            DispContant("第2个参数必须是矩阵变量")
            Exit Sub
        End If
        ' All three numbers are parsed before Type_ is checked, so rx0 and ry0 must be numeric
        ' even for Type_ 1.
        Try
            rx = CDbl(rx0)
            ry = CDbl(ry0)
            conf = CDbl(conf0)
        Catch ex As Exception
            DispContant(ex.Message)
            Exit Sub
        End Try
        If Type_ = 1 Then
            '求正态总体均值差的区间估计
            R1 = Run_Function.DoubleNormalDistributionConfidenceInterval(Math1(index).K1, Math1(index).m, Math1(Index_).K1, Math1(Index_).m, conf)
        ElseIf Type_ = 2 Then
            '双总体的置信区间
            R1 = Run_Function.DoubleNormalDistributionConfidenceInterval(Math1(index).K1, Math1(index).m, Math1(Index_).K1, Math1(Index_).m, conf, rx, ry)
            '设置为已知方差的
        End If
        index = MathIndex(name_)
        Math1(index).m = 1
        Math1(index).SetK(R1)
        显示矩阵(R1, 1, index)
    End Sub
    Public Sub DiracDelta(ByVal a As String, ByVal down As String, ByVal up As String, ByVal Type_ As String, ByVal name_ As String)
        'Dirac函数
        Dim down_, up_, swap_ As Double
        Dim k, l, m, n As Integer
        Dim TempK(,) As Double = New Double(0, 0) {}
        ' Bounds and mode may be given as variable names; GetSymMatrix resolves them before
        ' parsing.
        down = GetSymMatrix(down)
        up = GetSymMatrix(up)
        Type_ = GetSymMatrix(Type_)
        Try
            down_ = CDbl(down)
            up_ = CDbl(up)
            ' Swaps the bounds so down_ ≤ up_ holds for the range test below.
            If down_ > up_ Then
                swap_ = up_
                up_ = down_
                down_ = swap_
            End If
            k = CInt(Type_)
        Catch ex As Exception
            DispContant(ex.Message)
            Exit Sub
        End Try
        l = GetMathIndex(a)
        ' A literal a becomes a 1×1 array, so both loop bounds are 0. A matrix variable uses m - 1
        ' and K1.Length \ m - 1 as its last row and column indices.
        If l = -1 Then
            Try
                TempK(0, 0) = CDbl(a)
            Catch ex As Exception
                DispContant("无法识别的数据:" & a)
                Exit Sub
            End Try
            m = 0
            n = 0
        Else
            m = Math1(l).m
            n = Math1(l).K1.Length \ m - 1
            m -= 1
            Math1(l).GetK(TempK)
        End If
        ' Mode 0 produces an indicator: 1 inside [down_, up_] inclusive and 0 outside. Any other
        ' mode keeps values inside and zeroes the rest. For bounds 0 and 2, the value 1.5 gives 1
        ' in mode 0 and stays 1.5 otherwise, while 3 gives 0 in both.
        If k = 0 Then
            For l = 0 To m
                For k = 0 To n
                    If TempK(l, k) < down_ Or TempK(l, k) > up_ Then
                        TempK(l, k) = 0
                    Else
                        TempK(l, k) = 1
                    End If
                Next
            Next
        Else
            For l = 0 To m
                For k = 0 To n
                    If TempK(l, k) < down_ Or TempK(l, k) > up_ Then
                        TempK(l, k) = 0
                    End If
                Next
            Next
        End If
        l = MathIndex(name_)
        ' Restores the count decremented for the loop bounds before storing it with the result.
        m += 1
        Math1(l).m = m
        Math1(l).SetK(TempK)
        显示矩阵(TempK, m, l)
    End Sub
    Private Function RunDefineFunctionVBNET(ByVal name_ As String, ByVal FunctionName As String, _
                                            ByVal Parameters() As String, ByRef Path_ As String) As Boolean
        'VBNET代码:定义函数 DefineFunction
        If FunctionName = "main" Then
            DispContant("程序禁止使用main作为函数名称")
            Return True
        End If
        '获取程序执行模块
        Dim Path0 As String = ApplicationDirectoryName & "DefineFunction.sym"
        If My.Computer.FileSystem.FileExists(Path0) = False Then
            DispContant("文件" & Path0 & "丢失")
            Return True
        End If
        '读取数据
        Path0 = My.Computer.FileSystem.ReadAllText(Path0, System.Text.Encoding.Default)
        Path_ = My.Computer.FileSystem.ReadAllText(Path_, System.Text.Encoding.Default).ToLower
        Path0 &= vbCrLf & Path_

        '将矩阵写入临时文件中,读取函数返回数据
        '代码数据
        Dim codes As String = ""
        Dim paths() As String = New String((Parameters.Length - 1)) {}
        '替换后的参数
        Dim App_Function As String = FunctionName & "("
        Dim index, t_ As Integer
        Dim m, n As Integer
        ' Builds the call text argument by argument. Matrix arguments go through temp files,
        ' string variables become escaped string literals, and anything else is pasted verbatim.
        For index = 0 To Parameters.Length - 1
            t_ = GetMathIndex(Parameters(index))
            If t_ <> -1 Then
                '系统变量
                m = Math1(t_).m
                n = Math1(t_).K1.Length \ m - 1
                m -= 1
                ' Serializes the matrix row by row, with "," between values and ";" between rows;
                ' [[1,2],[3,4]] becomes "1,2;3,4". The buffer is appended to the file after every
                ' 601 values to keep the string small.
                paths(index) = Path.GetTempFileName
                Path_ = ""
                Dim tStep As Integer = 0
                Dim y, x As Integer
                For y = 0 To m
                    For x = 0 To n - 1
                        Path_ += Math1(t_).K1(y, x).ToString & ","
                        tStep += 1
                        If tStep > 600 Then
                            '最大存储600个数据
                            System.IO.File.AppendAllText(paths(index), Path_)
                            Path_ = ""
                            tStep = 0
                        End If
                    Next
                    '刷新数据
                    Path_ += Math1(t_).K1(y, n).ToString
                    If y < m Then
                        Path_ += ";"
                    End If
                Next
                '写入数据
                If Path_ <> "" Then
                    System.IO.File.AppendAllText(paths(index), Path_)
                End If
                ' Declares skN in the generated code by loading that temp file with GetData, and
                ' passes skN as the argument.
                codes += vbCrLf & "Dim sk" & index.ToString & "(,) As Double=GetData(""" & paths(index) & """)"
                App_Function += "sk" & index.ToString
            Else
                '常规变量
                '如果是在赋值则Parameters(index)
                t_ = GetSymIndex(Parameters(index))
                If t_ <> -1 Then
                    ' Embedded quotes are doubled so the stored text forms a valid VB string
                    ' literal.
                    Path_ = """" & SymsMath(1, t_).Replace("""", """""") & """"
                    App_Function += Run_Function.GetShortFunctionExpress(Path_)
                Else
                    App_Function += Parameters(index)
                End If
            End If
            If index < Parameters.Length - 1 Then
                App_Function += ","
            End If
        Next
        App_Function += ")"
        ' The markers are matched case-insensitively, which matters because the appended user
        ' source was lowercased.
        Path0 = RegReplace(Path0, "(?i)@SA", codes)
        Path0 = RegReplace(Path0, "(?i)@SB", App_Function)
        '标记为代码可以执行
        Path_ = RunCode(Path0, True)
        If Path_ <> "" Then
            If Path_.ToLower.EndsWith(".sk") Then
                '返回的是矩阵
                Path_ = Mid(Path_, 1, Path_.Length - 3)
                Path0 = My.Computer.FileSystem.ReadAllText(Path_, System.Text.Encoding.Default)
                Dim ss() As String = Path0.Split(";")
                ' The column count is taken from the first row; a shorter row or a non-number
                ' throws, and the range message is shown.
                Dim cc() As String = ss(0).Split(",")
                m = ss.Length - 1
                n = cc.Length - 1
                Dim K(m, n) As Double
                Try
                    For index = 0 To m
                        cc = ss(index).Split(",")
                        For t_ = 0 To n
                            K(index, t_) = CDbl(cc(t_))
                        Next
                    Next
                    index = MathIndex(name_)
                    Math1(index).m = m + 1
                    Math1(index).K1 = K
                    显示矩阵(K, m + 1, index)
                Catch ex As Exception
                    DispContant("计算结果超出可表示范围")
                End Try
                My.Computer.FileSystem.DeleteFile(Path_)
            Else
                index = SymIndex(name_)
                SymsMath(1, index) = Path_
                DispSyms(index)
            End If
        End If
        ' Temp files exist only for matrix arguments. Other slots stay Nothing, which VB compares
        ' equal to "", so they are skipped.
        For index = 0 To Parameters.Length - 1
            If paths(index) <> "" Then
                My.Computer.FileSystem.DeleteFile(paths(index))
            End If
        Next
        ' Always reports the command as handled, including after errors it has already displayed.
        Return True
    End Function
    Public Function RunDefineFunctions(ByVal name_ As String, ByVal FunctionName As String, ByVal var() As String) As Boolean
        'RunDefineFunctions(252,"myc") 支持自定义函数
        'RunDefineFunctions(251,"myc",12,12) 自定义函数并设置变量
        '自定义函数 放在DefineFunction\VBNET 或则Matrix
        '自定义函数的注意事项 (1)同名参数覆盖 (2)函数内部不能改变输入的函数参数
        Dim str As String = Application.ExecutablePath
        ' Lookup order is Matrix\<name>.txt, then VBNET\<name>.txt, then VBNET\<name>.vb, all
        ' under Calculator\DefineFunction next to the executable. If none exists, the function
        ' ends without Return and yields False.
        str = My.Computer.FileSystem.GetFileInfo(str).DirectoryName & "\Calculator\DefineFunction\"
        Dim path As String = str & "Matrix\" & FunctionName & ".txt"
        If My.Computer.FileSystem.FileExists(path) Then
            str = My.Computer.FileSystem.ReadAllText(path, System.Text.Encoding.Default).ToLower
            str = StrConvSK(str)
            ' An optional first line "var=a,b" lists parameter names. For "var=a,b" followed by
            ' CRLF, the LF is at index 8, so t_ is 7 and Mid(str, 5, 3) is "a,b". The body then
            ' starts at character t_+3 = 10. If there is no LF, t_ is -2 and no substitution
            ' happens.
            If str.StartsWith("var=") Then
                Dim t_ As Integer = str.IndexOf(ControlChars.Lf) - 1
                If t_ > 1 Then
                    '提取出变量的头
                    path = Mid(str, 5, t_ - 4).Replace(" ", "")
                    t_ += 2
                    str = Mid(str, t_ + 1, str.Length - t_)
                    '获取变量 
                    Dim strVariable() As String = path.Split(",")
                    If strVariable.Length <> var.Length Then
                        DispContant("自定义函数接收的参数个数为:" & strVariable.Length.ToString) : Return True
                    End If
                    t_ = strVariable.Length
                    Do While t_ > 0
                        t_ -= 1
                        If strVariable(t_) = "" Then
                            DispContant("自定义函数定义的参数名称不符合规范")
                            Return True
                        End If
                    Loop
                    '替换好变量
                    t_ = strVariable.Length
                    Do While t_ > 0
                        t_ -= 1
                        path = var(t_)
                        ' Each whole-word occurrence of a parameter name in the body is replaced
                        ' by the argument text. The argument is pasted as written, not evaluated
                        ' first.
                        str = RegReplace(str, "\b" & strVariable(t_) & "\b", var(t_))
                    Loop
                End If
            End If
            '执行命令
            path = Run_Function.GetTempFilePath
            My.Computer.FileSystem.WriteAllText(path, str, False)
            RunMyCode_(path, False, Nothing)
            Return True
        End If
        path = str & "VBNET\" & FunctionName & ".txt"
        If My.Computer.FileSystem.FileExists(path) Then
            Return RunDefineFunctionVBNET(name_, FunctionName, var, path)
            '用VBNET编写的函数
        End If
        path = str & "VBNET\" & FunctionName & ".vb"
        If My.Computer.FileSystem.FileExists(path) Then
            Return RunDefineFunctionVBNET(name_, FunctionName, var, path)
            '支持.NET编写的函数
        End If
    End Function
    Private Sub SolveRootSteffensen(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal Error_ As String, ByVal loopn As String, ByVal name_ As String)
        'Steffensen法解非线性方程
        Dim index_ As Integer = GetSymIndex(f)
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        x0 = GetSymMatrix(x0)
        Error_ = GetSymMatrix(Error_)
        loopn = GetSymMatrix(loopn)
        f = Run_Function.SolveRootSteffensen(f, x, x0, Error_, loopn)
        ' A non-empty result from Run_Function is displayed through DispError; an empty result
        ' means failure.
        If f <> "" Then
            DispError(f)
        Else
            DispContant("请仔细检查你的输入是否有误")
        End If
    End Sub
    Private Sub SolveRootNewton(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal error_ As String, ByVal loopn As String, ByVal loopk As String, ByVal name_ As String)
        'Newton迭代法解一元非线性方程
        '求解给定方程fun(x)=0方程的解(求一元函数的零点).
        '用法: x=SolveRootNewton(fun,x,x0,error,n)
        '输    入:  f(x)：函数f(x)的表达式
        '              x：变量
        '          x0:  迭代初值
        '             error:  迭代精度
        '          loopn  迭代次数
        'loopk 设置求导迭代次数
        Dim index_ As Integer
        index_ = GetSymIndex(f)
        If index_ <> -1 Then
            f = SymsMath(1, index_)
        End If
        x0 = GetSymMatrix(x0)
        error_ = GetSymMatrix(error_)
        loopn = GetSymMatrix(loopn)
        loopk = GetSymMatrix(loopk)
        ' An empty result signals failure; otherwise the text is displayed through DispError.
        f = Run_Function.SolveRootNewton(f, x, x0, error_, loopn, loopk)
        If f = "" Then
            DispContant("执行出错,请仔细检查你的表达式是否有误")
        Else
            DispError(f)
        End If
    End Sub
    Private Sub ExpressIsOK(ByVal ar() As String, ByVal name_ As String)
        '检查字符串是否符合表达式的规则
        Dim i As Integer = ar.Length
        Dim index_ As Integer
        ' One column per input, left as 0 unless the expression passes SimpleIsOK. For ("1+2",
        ' "1+"), the stored row could be [1, 0], in input order. With no inputs, the array has
        ' zero columns.
        Dim TempK(,) As Double = New Double(0, i - 1) {}
        Do While i > 0
            i -= 1
            index_ = GetSymIndex(ar(i))
            If index_ >= 0 Then ar(i) = SymsMath(1, index_)
            If Run_Function.SimpleIsOK(ar(i)) Then
                TempK(0, i) = 1
            End If
        Loop
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).K1 = TempK
        显示矩阵(TempK, 1, i)
    End Sub
    Private Sub ValueMapping(ByVal a As String, ByVal down_ As String, ByVal up_ As String, ByVal name_ As String, ByRef Type_ As Integer)
        'Sigmoid 映射 Type_=0  分段线性化映射 Type_=1
        Dim Down, Up As Double
        Dim index, m As Integer
        Dim R1(,) As Double = New Double(0, 0) {}

        ' A literal becomes a 1×1 array with m=1; a matrix variable's data and m are copied.
        index = GetMathIndex(a)
        If index = -1 Then
            '简单数值
            Try
                R1(0, 0) = CDbl(a)
            Catch ex As Exception
                DispContant("参数" & a & "无法识别")
                Exit Sub
            End Try
            m = 1
        Else
            Math1(index).GetK(R1)
            m = Math1(index).m
        End If
        Try
            Up = CDbl(up_)
            Down = CDbl(down_)
        Catch ex As Exception
            DispContant(ex.Message)
            Exit Sub
        End Try
        ' Type_ 0 maps the whole array, -1 uses the column routine, and any other value uses the
        ' row routine. R1 is then stored under name_ with the same m.
        If Type_ = 0 Then
            Run_Function.Math_Matrix_ValueMapping(R1, m, Up, Down)
        ElseIf Type_ = -1 Then
            Run_Function.Math_Matrix_ValueMappingCol(R1, m, Up, Down)
        Else
            Run_Function.Math_Matrix_ValueMappingRow(R1, m, Up, Down)
        End If
        index = MathIndex(name_)
        Math1(index).m = m
        Math1(index).SetK(R1)
        显示矩阵(R1, m, index)
    End Sub
    Private Sub FormNumber_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops get the Copy effect; other data leaves the effect at None, so the drop
        ' is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub FormNumber_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim f As String
        Try
            ' Only the first dropped file is used. Data that is not a file list throws and is
            ' ignored.
            f = e.Data.GetData(DataFormats.FileDrop)(0)
            If My.Computer.FileSystem.FileExists(f) = False Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        ' Index 0 is left empty and the dropped path goes in index 1 for ImportData.
        Dim ss(1) As String
        ss(1) = f
        ImportData(ss, Button_Express.Enabled, "")
    End Sub

End Class
