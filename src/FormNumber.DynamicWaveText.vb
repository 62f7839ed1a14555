' Implements three commands of the number form and one font helper, all of which read their
' arguments from the form's tables of matrix and string variables. PrintText writes literal text,
' string variables and matrix variables to a text file. DynamicWave1D checks its wave arguments,
' writes them to a temporary data file, puts that path and a generated If/ElseIf function body
' into a script template, runs the script and reads the numbers it returns. MapToString turns
' drawn text, or a picture the user picks, into a picture made of characters. Each command stores
' its result in the variable named by Names(0) and then displays it, so that name must already
' resolve to a variable.
Imports System.Text.RegularExpressions
Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
#Region "文件读写"
    ''' 输出文本
    Private Sub PrintText(ByRef var() As String)
        ' var(0) is the target file name, or a string variable whose content is the path, and
        ' var(1) to var(j) are the items to print; j starts as the last index and may drop by one
        ' when the last entry is a mode flag.
        Dim Temp As String, i As Integer, n As Boolean = True, x As Integer
        Dim j As Integer = -1, IsOK As Integer
        Dim k As Integer, M As Integer
        Temp = var(0)  '获取文件的名称
        j = var.Length - 1
        ' The last entry is read as a flag only when there are at least three entries. With {file,
        ' a, "0"}, the flag "0" selects overwrite and j becomes 1, so only a is printed. Any value
        ' other than "0", "1" or "2" leaves j unchanged: the entry is printed and the output is
        ' appended.
        If j > 1 Then
            Dim s1 As String = GetSymMatrix(var(j))
            If s1 = "1" Then  '表示后面还有一个表示是否追加的参数
                n = True      '同时确定最后应该打印的数据数
                j = j - 1
            ElseIf s1 = "0" Then
                n = False
                j = j - 1
            ElseIf s1 = "2" Then
                j = j - 1
                n = True
                Dim fileDialog As SaveFileDialog = New SaveFileDialog()
                fileDialog.Filter = "*.txt|*.txt"
                ' The default name joins the current year, month, day, hour and minute with
                ' underscores and does not pad them, so 9 stays "9".
                fileDialog.FileName = Now.Year.ToString + "_" + Now.Month.ToString + "_" + Now.Day.ToString + "_" + Now.Hour.ToString + "_" + Now.Minute.ToString
                If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Temp = fileDialog.FileName
                    ' The chosen path is used as it is, so the string-variable lookup and the
                    ' existence check below are skipped.
                    GoTo StartWrite
                Else
                    ' A cancelled dialog stores 0 as the result and writes nothing.
                    IsOK = 0
                    GoTo StoreResult
                End If
            End If
        End If
        x = GetSymIndex(Temp) '确定是否为字符型变量
        If x <> -1 Then Temp = SymsMath(1, x)
        ' A missing file is first created empty; if that fails, the result is 0 and nothing is
        ' written.
        If My.Computer.FileSystem.FileExists(Temp) = False Then '判断文件是否存在，不存在则创建
            Try
                My.Computer.FileSystem.WriteAllText(Temp, "", False) '文件不存在，创建文件
            Catch ex As Exception
                IsOK = 0
                GoTo StoreResult
            End Try
        End If
        'j 是最后一个参数的索引，即最后一个要打印的数据是 var(j)
        'Content用于存放要写入的文本
StartWrite:
        Dim Content As String = ""
        Dim Len As Integer = 0
        ' The result 1 is stored only if every write below completes.
        IsOK = 1
        ' Each item is tried first as a matrix variable, then as a string variable written as name
        ' = "content", and otherwise as literal text on its own line.
        For x = 1 To j '确定j的值
            k = GetMathIndex(var(x))
            If k = -1 Then
                k = GetSymIndex(var(x))
                If k = -1 Then
                    Content = Content + var(x) + vbCrLf
                Else
                    Content = Content + var(x) + " = " + """" + SymsMath(1, k) + """" + vbCrLf
                End If
            Else
                ' With Math1(k).m = 2 and a 6-element K1, M1 = 1 and M2 = 2, so rows 0 and 1 are
                ' written as K1(i,0),K1(i,1), followed by K1(i,2) without a trailing comma.
                Dim M1 As Integer = Math1(k).m - 1
                Dim M2 As Integer = Math1(k).K1.Length \ Math1(k).m - 1

                ' i的循环表示第n行，M表示第m列
                Content = Content + var(x)
                ' When M1 is 0, the values follow "= [ " on the same line; otherwise the rows
                ' start on the next line, one row per line.
                If M1 = 0 Then
                    Content = Content + " = [ " '非方阵数
                Else
                    Content = Content + " = [ " + vbCrLf
                End If
                For i = 0 To M1 '第n行
                    For M = 0 To M2 - 1  '第m列
                        Content = Content + Math1(k).K1(i, M).ToString() + ","
                        Len = Len + 1
                        ' Len counts elements across all entries. After more than 512 of them the
                        ' pending text is written with mode n, so the string stays short; later
                        ' writes append to it.
                        If Len > 512 Then
                            My.Computer.FileSystem.WriteAllText(Temp, Content, n) '这里计算结果，用变量
                            ' After the first flush, n is forced to True so that later flushes and
                            ' the final write append instead of replacing text already written,
                            ' even in overwrite mode.
                            n = True
                            Len = 0
                            Content = ""
                        End If
                    Next
                    ' The last column gets no comma and is not counted in Len.
                    Content = Content + Math1(k).K1(i, M2).ToString()
                    If i = M1 Then
                        Content = Content + "  ]" + vbCrLf
                    Else
                        Content = Content + vbCrLf  '方阵分行
                    End If
                Next
            End If
        Next
        ' If no flush happened, this single write is the one that applies the append or overwrite
        ' choice.
        My.Computer.FileSystem.WriteAllText(Temp, Content, n) '这里不能添加变量进行计算
StoreResult:
        ' The status, 1 when written and 0 when cancelled or the file could not be created, is
        ' stored as a single value with m = 1 in the Names(0) variable and then shown.
        k = MathIndex(Names(0))
        Math1(k).m = 1
        Math1(k).K1(0, 0) = IsOK
        显示矩阵(Math1(k).K1, 1, k)
    End Sub
#End Region
    ''' <summary>
    ''' Each per-function argument (speed, direction, application point, period, start and end time)
    ''' may be a number, a one-element matrix variable, or a matrix variable with exactly one
    ''' element per comma-separated function in f. A single value is copied to every function. The
    ''' computed values are shaped like the matrix held in M1.
    ''' </summary>
    Private Sub DynamicWave1D(ByVal x0 As String, ByVal t0 As String, ByVal ModeLVar As String, ByVal f As String, _
                              ByVal WaveSpeed As String, ByVal DirectionIsLeftToRight As String, ByVal ApplayX As String, _
                              ByVal PeriodTime As String, _
                              ByVal StartTime As String, _
                              ByVal EndTime As String)
        Dim p() As Double = New Double() {0}, pn() As Double = New Double() {0} 'pn 用于表示波速
        Dim p0() As Double = New Double() {0}, p1() As Double = New Double() {0}
        Dim Temp1() As Double = New Double() {0} 'Temp1 用于表示作用点
        Dim Temp2() As Double = New Double() {0} 'Temp2 用于表示方向
        Dim Temp3() As Double = New Double() {0} 'Temp3 用于表示周期
        Dim w(0, 4) As Double
        Dim x(0) As String
        Dim Vars(0) As String
        Dim Temp0 As String, Temp84 As String
        Dim i As Integer = -1, j As Integer = -1
        '进行文件检查
        Temp0 = ApplicationDirectoryName + "DynamicWave1D.sym"
        ' The script template DynamicWave1D.sym must exist in the application directory, or
        ' nothing is computed.
        If My.Computer.FileSystem.FileExists(Temp0) = False Then
            DispContant("文件丢失:" + Temp0)
            Exit Sub
        End If
        Dim M As Double, Temp4 As Double
        'x0可以小于0
        i = GetMathIndex(x0) '获取x0作用点
        ' x0 is either a matrix variable, whose element (0,0) is taken, or a literal number.
        If i <> -1 Then
            M = Math1(i).K1(0, 0)
        Else
            Try
                M = CDbl(x0)
            Catch ex As Exception
                DispContant("第1个参数有误")
                Exit Sub
            End Try
        End If
        '获取模型的特征点
        'w(0，0)最小值，w(0,1)是最大值,w(0,2)表示坐标类型，1表示x，2表示y，0表示z
        'w(0,3)表示m/n=1表示X=常数
        'w(0,4),表示是主方向，1表示主方向
        i = GetMathIndex(ModeLVar)
        ' The model variable must be 1 by 5. Arrays are reference types, so w shares the
        ' variable's array, and the rounding of w(0,2) to w(0,4) further down also changes the
        ' stored variable.
        If i = -1 OrElse (Math1(i).K1.Length <> 5 Or Math1(i).m <> 1) Then
            DispContant("第3个参数必须为1*5的矩阵变量")
            Exit Sub
        Else
            w = Math1(i).K1
        End If
        'x0是开始的坐标
        'ModeLVar 是模型坐标变量
        'F可以为多个函数，以逗号分隔
        'DirectionIsLeftToRight = true 表示方向相同false相反
        'x0,t0 可能为变量或参数
        'ApplyX 为作用点，可为数值或矩阵变量
        'PeriodTime 变化周期
        'StartTime 开始时间
        'EndTime结束时间
        i = GetSymIndex(f)
        If i <> -1 Then f = SymsMath(1, i)
        ' f may be a string variable; its content is split on commas into one expression per
        ' function.
        x = f.Split(",")
        Dim sn As Integer
        Vars(0) = "x"
        Temp84 = ""
        sn = x.Length - 1
        For i = 0 To sn
            Temp84 = Temp84 + SymFunction(x(i), Vars, "") + vbCrLf
            ' Each expression is passed to SymFunction with x as its variable and then replaced by
            ' its GetShortFunctionExpress form, which is the text that goes into the generated
            ' script.
            x(i) = Run_Function.GetShortFunctionExpress(x(i))
        Next
        ' sn is the last function index, and every per-function array is resized to hold sn + 1
        ' values.
        ReDim Temp1(sn)
        ReDim Temp2(sn)
        ReDim Temp3(sn)
        ReDim p0(sn)
        ReDim p1(sn)
        ReDim pn(sn)
        i = GetMathIndex(t0)
        Dim M1 As Matrix, M2 As Matrix
        ' A matrix variable t0 is flattened into p and kept in M1 for the result's shape; a number
        ' becomes the single value p(0), and M1 is created with m = 1.
        If i <> -1 Then
            M1 = Math1(i)
            p = Run_Function.CopyArry2DTo1D(M1.K1)
        Else
            Try
                p(0) = CDbl(t0)
            Catch ex As Exception
                DispContant("第2个参数有误")
                Exit Sub
            End Try
            M1 = New Matrix
            M1.m = 1
        End If
        i = GetMathIndex(WaveSpeed)
        If i = -1 Then
            Try
                Temp4 = CDbl(WaveSpeed)
                ' Only the wave speed must be positive at this point; the period is checked after
                ' all arrays are filled.
                If Temp4 <= 0 Then
                    DispContant("第5个参数必须大于0")
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第5个参数有误")
                Exit Sub
            End Try
            For i = 0 To sn
                pn(i) = Temp4
            Next
        Else
            M2 = Math1(i)
            ' One element is copied to every function; otherwise the element count must equal the
            ' function count, so three functions accept a 1- or 3-element matrix but reject one
            ' with 2 elements.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    pn(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、5个参数不对应")
                Exit Sub
            Else
                pn = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If

        i = GetMathIndex(DirectionIsLeftToRight)
        If i = -1 Then
            Try
                Temp4 = CDbl(DirectionIsLeftToRight)
            Catch ex As Exception
                DispContant("第6个参数有误")
                Exit Sub
            End Try
            For i = 0 To sn
                Temp2(i) = Temp4
            Next

        Else
            M2 = Math1(i)
            ' Same rule as for the wave speed, applied to the direction.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    Temp2(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、6个参数不对应")
                Exit Sub
            Else
                Temp2 = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If
        i = GetMathIndex(ApplayX)
        If i = -1 Then
            Try
                Temp4 = CDbl(ApplayX)
            Catch ex As Exception
                DispContant("第7个参数有误")
                Exit Sub
            End Try

            For i = 0 To sn
                Temp1(i) = Temp4
            Next

        Else
            M2 = Math1(i)
            ' Same rule, applied to the application points.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    Temp1(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、7个参数不对应")
                Exit Sub
            Else
                Temp1 = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If
        '确定周期  
        i = GetMathIndex(PeriodTime)
        If i = -1 Then
            Try
                Temp4 = CDbl(PeriodTime)
            Catch ex As Exception
                DispContant("第8个参数有误")
                Exit Sub
            End Try

            For i = 0 To sn
                Temp3(i) = Temp4
            Next

        Else
            M2 = Math1(i)
            ' Same rule, applied to the periods.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    Temp3(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、8个参数不对应")
                Exit Sub
            Else
                Temp3 = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If
        i = GetMathIndex(StartTime)
        If i = -1 Then
            Try
                Temp4 = CDbl(StartTime)
            Catch ex As Exception
                DispContant("第9个参数有误")
                Exit Sub
            End Try

            For i = 0 To sn
                p0(i) = Temp4
            Next

        Else
            M2 = Math1(i)
            ' Same rule, applied to the start times.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    p0(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、9个参数不对应")
                Exit Sub
            Else
                p0 = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If
        i = GetMathIndex(EndTime)
        If i = -1 Then
            Try
                Temp4 = CDbl(EndTime)
            Catch ex As Exception
                DispContant("第10个参数有误")
                Exit Sub
            End Try

            For i = 0 To sn
                p1(i) = Temp4
            Next

        Else
            M2 = Math1(i)
            ' Same rule, applied to the end times.
            If M2.K1.Length = 1 Then
                For j = 0 To sn
                    p1(j) = M2.K1(0, 0)
                Next
            ElseIf M2.K1.Length <> x.Length Then
                DispContant("第4、10个参数不对应")
                Exit Sub
            Else
                p1 = Run_Function.CopyArry2DTo1D(M2.K1)
            End If
        End If
        '进行数据转换
        sn = x.Length - 1
        For i = 0 To sn
            ' Every period must be positive. A reversed start and end pair is swapped, so start 5
            ' and end 2 become 2 and 5, and the direction is rounded to a whole number.
            If Temp3(i) <= 0 Then
                DispContant("第8个参数数据必须大于0")
                Exit Sub
            End If
            If p0(i) > p1(i) Then
                Temp4 = p1(i)
                p1(i) = p0(i)
                p0(i) = Temp4
            End If
            Temp2(i) = CInt(Temp2(i))
        Next
        ' The flags in w are rounded so that the equality tests below match exactly; for example,
        ' 0.9999 becomes 1.
        i = CInt(w(0, 4))
        w(0, 4) = i
        w(0, 2) = CInt(w(0, 2))
        w(0, 3) = CInt(w(0, 3))
        '先确定Temp1的作用点是否在模型范围之内
        If w(0, 4) = -1 Then '这时Temp1 表示X坐标，t小的显示
            If M > w(0, 0) Then
                DispContant("第1个参数的坐标不在模型范围内")
            End If
            For i = 0 To sn
                If Temp1(i) > w(0, 0) Then
                    DispContant("第7个参数有作用点不在模型范围内")
                    Exit Sub
                End If
            Next
        ElseIf w(0, 4) = 1 Then  'X表示y 坐标大的显示小
            If M < w(0, 1) Then
                DispContant("第1个参数的坐标不在模型范围内")
            End If
            For i = 0 To sn
                If Temp1(i) < w(0, 0) Then
                    DispContant("第7个参数有作用点不在模型范围内")
                    Exit Sub
                End If
            Next
        ElseIf w(0, 4) = 0 Then  '在Z的方向上
            If w(0, 0) > w(0, 1) Then
                Temp4 = w(0, 0) : w(0, 0) = w(0, 1) : w(0, 1) = Temp4
            End If
            If M > w(0, 1) Or M < w(0, 0) Then
                DispContant("第1个参数的坐标不在模型范围内")
            End If
            For i = 0 To sn
                If Temp1(i) < w(0, 0) Or Temp1(i) > w(0, 1) Then
                    DispContant("第7个参数有作用点不在模型范围内")
                    Exit Sub
                End If
            Next
        Else
            w(0, 4) = 2
        End If
        Dim Temp86 As String
        ' The data file starts with six sections in this order: speed, start, end, period,
        ' application point and direction. Each section is a comma-terminated list with one value
        ' per function, closed by ";"; two functions with speed 3 give "3,3,;".
        Temp86 = Run_Function.GetTempFilePath()
        Dim Temp87 As String = ""
        'define 波速
        For i = 0 To sn
            Temp87 = Temp87 + pn(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        'define 开始时间
        For i = 0 To sn
            Temp87 = Temp87 + p0(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        'define 结束时间
        For i = 0 To sn
            Temp87 = Temp87 + p1(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        'define 周期
        For i = 0 To sn
            Temp87 = Temp87 + Temp3(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        'define 作用点(x坐标)
        For i = 0 To sn
            Temp87 = Temp87 + Temp1(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        'define fi的应用方向
        For i = 0 To sn
            Temp87 = Temp87 + Temp2(i).ToString() + ","
        Next
        Temp87 = Temp87 + ";"
        ' 将参数写入波函数的文件中
        My.Computer.FileSystem.WriteAllText(Temp86, Temp87, False, System.Text.Encoding.UTF8)
        ' 数据1的数据,
        Temp87 = M.ToString() + "," ' 将w的数据写入文挡
        For i = 0 To 4
            Temp87 = Temp87 + w(0, i).ToString() + ","
        Next
        Temp87 = Temp87 + ";" ' 文件的最后总是加上;
        My.Computer.FileSystem.WriteAllText(Temp86, Temp87, True, System.Text.Encoding.UTF8) ' 不覆盖文件
        '数据2的数据

        Temp87 = ""
        ' The time values follow as the last list, written in chunks of 512 values; this list ends
        ' with a comma and has no ";".
        sn = p.Length - 1
        Dim Temp85 As Integer = 0
        For i = 0 To sn
            Temp87 = Temp87 + p(i).ToString() + ","
            Temp85 = Temp85 + 1
            If Temp85 >= 512 Then '可以忽略,这里可以不写入太多的内容，否则会丢失
                Temp85 = 0
                My.Computer.FileSystem.WriteAllText(Temp86, Temp87, True, System.Text.Encoding.UTF8)
                Temp87 = ""
            End If
        Next
        '将剩余的内容写入文件

        My.Computer.FileSystem.WriteAllText(Temp86, Temp87, True, System.Text.Encoding.UTF8)

        ' The generated body selects function i with an If/ElseIf chain. With two functions it
        ' reads If i=0, y=f0, ElseIf i=1, y=f1, End If, each on its own line.
        Temp87 = "If i=0 " + vbCrLf + "y=" + x(0) + vbCrLf
        For i = 1 To x.Length - 1
            Temp87 = Temp87 + "ElseIf i=" + i.ToString() + vbCrLf + "y=" + x(i) + vbCrLf
        Next
        Temp87 = Temp87 + "End If"
        ' 下面读取代码文件，并放入数据的文件名
        Temp0 = My.Computer.FileSystem.ReadAllText(Temp0, System.Text.Encoding.Default)
        ' 在代码中搜索@P,然后替换
        Temp0 = Temp0.Replace("@P", Temp86)
        ' The template is read with the system default encoding, @P is replaced by the data file
        ' path and @F by the chain, and the result is run; an empty return from RunCode counts as
        ' failure.
        Temp0 = Temp0.Replace("@F", Temp87)
        Temp0 = RunCode(Temp0, False)
        If Temp0 = "" Then
            DispContant("运算出错")
            Exit Sub
        Else
            ' The returned path names a comma-separated result file, which is read, deleted and
            ' placed row by row into the Names(0) variable. With M1.m = 2 and 6 time values, i = 1
            ' and j = 2, so x(0) to x(2) fill row 0 and x(3) to x(5) fill row 1.
            Temp87 = My.Computer.FileSystem.ReadAllText(Temp0, System.Text.Encoding.UTF8)
            My.Computer.FileSystem.DeleteFile(Temp0)
            x = Temp87.Split(",")
            Dim Index As Integer = MathIndex(Names(0)) '获取变量的索引
            i = M1.m - 1
            j = M1.K1.Length \ M1.m - 1
            ReDim Math1(Index).K1(i, j)
            Dim k As Integer = 0
            For n1 = 0 To i
                For n2 = 0 To j
                    Math1(Index).K1(n1, n2) = CDbl(x(k))
                    k = k + 1
                Next
            Next
            i += 1
            Math1(Index).m = i
            显示矩阵(Math1(Index).K1, i, Index)
        End If
    End Sub
    ''' <summary>
    ''' Family names are compared without regard to case. A match builds a font with the given name,
    ''' size and style; no match returns the form's own font, and the requested size and style are
    ''' not used.
    ''' </summary>
    Public Function FindFont(ByRef fName As String, ByRef Size As Single, _
                             ByRef Typei As FontStyle) As Font
        Dim TempStr As String = fName.ToLower()
        For Each x As FontFamily In FontFamily.Families
            If x.Name.ToLower = TempStr Then
                Return New Font(fName, Size, Typei)
            End If
        Next
        Return Me.Font
    End Function
    '将一个字符串转换为矩阵  
    '0时：obj 必须为一个字符串变量的内容或字符串本身 如果为""，则打开文挡
    Sub MapToString(ByVal obj As String, ByVal FontSize As String, _
                    ByVal n0 As String, _
                    ByVal FillString0 As String, _
                    ByVal SpaceString0 As String)
        'fsize 字符大小
        '垂直分辩率， 最大64
        '水平分辩率
        Dim Temp(0) As String, fill(0) As String
        ' Builds a bitmap in one of two ways: from obj drawn as black text on white, or, when obj
        ' is empty, from a picture file the user picks. The bitmap, a row count, space characters
        ' and fill characters go to Run_Function.MapToString.
        Dim bmp As System.Drawing.Bitmap
        Dim k As Integer, n As Integer, IsText_Filename As Boolean
        Dim n1 As Integer, n2 As Integer
        Dim regexp As Regex = New Regex(".")
        Dim fz As Integer ' 字母大小
        ' The font size is 72 when empty or not a number, and any value below 5 becomes 5.
        If FontSize = "" Then
            fz = 72
        Else
            FontSize = GetSymMatrix(FontSize)
            Try
                fz = CInt(FontSize)
                If fz < 5 Then fz = 5
            Catch ex As Exception
                fz = 72
            End Try
        End If
        k = GetSymIndex(obj) '确定obj 是否需要进行处理
        If k <> -1 Then obj = SymsMath(1, k)
        If obj <> "" Then
            ' This 400 by 400 bitmap is used only to measure the text; a second bitmap of the
            ' measured size, rounded, receives the drawing.
            bmp = New Bitmap(400, 400) ';实例化一个Bitmap
            Dim g As Graphics = Graphics.FromImage(bmp)  '
            Dim qw As Font = New Font(Me.Font.FontFamily.Name, fz)
            Dim size1 As SizeF = g.MeasureString(obj, qw)
            bmp = New Bitmap(CInt(size1.Width), CInt(size1.Height)) ';实例化一个Bitmap
            g = Graphics.FromImage(bmp)  '
            g.Clear(Color.White) '清楚背景
            g.DrawString(obj, qw, Brushes.Black, 0, 0) 'os1写入bmp
            g.Save()
            IsText_Filename = True
        Else
            'obj="" 打开文件
            Dim openfiledialog1 As OpenFileDialog
            openfiledialog1 = New OpenFileDialog()
            openfiledialog1.Filter = "*.图片|*.PNG;*.JPG;*.JPEG;*.BMP;*.TIFF;*.GIF"
            If openfiledialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    bmp = Bitmap.FromFile(openfiledialog1.FileName)
                Catch ex As Exception
                    DispContant("错误的图片文件")
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If
            '打开图片文件，赋予bmp
            Dim n3(,) As Double, Temp2(,) As Double
            ' Each pixel's ARGB value goes into n3 and is passed to ImageToGray with weights
            ' 0.299, 0.587 and 0.114. The values left in Temp2 are written back as pixel colors,
            ' so bmp itself holds the converted picture.
            ReDim n3(bmp.Width - 1, bmp.Height - 1), Temp2(bmp.Width - 1, bmp.Height - 1)
            For n1 = 0 To bmp.Width - 1
                For n2 = 0 To bmp.Height - 1 '高度
                    n3(n1, n2) = bmp.GetPixel(n1, n2).ToArgb()
                Next
            Next
            Run_Function.ImageToGray(n3, 0.299, 0.587, 0.114, Temp2)

            For n1 = 0 To bmp.Width - 1
                For n2 = 0 To bmp.Height - 1 '高度
                    n3(n1, n2) = bmp.GetPixel(n1, n2).ToArgb()
                    bmp.SetPixel(n1, n2, Color.FromArgb(CInt(Temp2(n1, n2))))
                Next
            Next

            IsText_Filename = False
        End If

        ' The row count n defaults to the picture height capped at 64. A given value is made
        ' positive, and 0 or a non-number becomes 64. Only the default is capped, so an explicit
        ' 100 stays 100.
        If n0 = "" Then
            n = bmp.Height
            If n > 64 Then n = 64
        Else
            n0 = GetSymMatrix(n0)
            Try
                n = Abs(CInt(n0))
                If n = 0 Then n = 64
            Catch ex As Exception
                n = 64
            End Try
        End If

        If SpaceString0 = "" Then
            Temp(0) = " "
        Else

            k = GetSymIndex(SpaceString0) '判断是否为字符型变量
            If k <> -1 Then SpaceString0 = SymsMath(1, k)
            If SpaceString0 = "" Then
                Temp(0) = " "
            Else

                ' The characters of the space string are stored in reverse order, so "ab" gives
                ' Temp = {"b","a"}. The pattern "." skips line feeds, so those are dropped.
                k = regexp.Matches(SpaceString0).Count - 1
                ReDim Temp(k)
                For Each mynum As Match In regexp.Matches(SpaceString0)
                    Temp(k) = mynum.Value
                    k -= 1
                Next
            End If
        End If
        'the length of "Temp" is changed
        If FillString0 = "" Then
            fill(0) = "a"
        Else

            k = GetSymIndex(FillString0) '判断是否为字符型变量
            If k <> -1 Then FillString0 = SymsMath(1, k)
            If FillString0 = "" Then
                fill(0) = "a"
            Else

                'get fill()
                k = regexp.Matches(FillString0).Count - 1
                ReDim fill(k)
                For Each mynum As Match In regexp.Matches(FillString0)
                    fill(k) = mynum.Value
                    k -= 1
                Next

            End If
        End If

        ' The column count keeps the picture's aspect ratio: a 200 by 100 picture with n = 50
        ' gives xc = 100.
        Dim xc As Integer = CInt((bmp.Width * n) / bmp.Height)
        Dim myreturn As String = Run_Function.MapToString(bmp, xc, n, Temp, fill, IsText_Filename)
        ' The returned text, preceded by a line break, becomes the value of the string variable
        ' named by Names(0) and is displayed.
        k = SymIndex(Names(0)) '获取变量的值 
        SymsMath(1, k) = vbCrLf + myreturn
        DispSyms(k)

    End Sub
End Class
