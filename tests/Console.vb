Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Job tests go through the program as a user does: FormNumber, its default instance, runs as
''' the main form of its own UI thread, and lines are typed into its consoles through their
''' KeyDown handlers on that thread.
''' </summary>
Public Module ConsoleInput
    Private Main As FormNumber
    Private ReadOnly Shown As New Threading.ManualResetEvent(False)

    Public Function Calculator() As FormNumber
        SyncLock Shown
            If Main Is Nothing Then
                Dim t As New Threading.Thread(Sub()
                                                  Main = plugin.My.MyProject.Forms.FormNumber
                                                  AddHandler Main.Shown, Sub() Shown.Set()
                                                  Application.Run(Main)
                                              End Sub)
                t.SetApartmentState(Threading.ApartmentState.STA)
                t.IsBackground = True
                t.Start()
                Shown.WaitOne()
            End If
        End SyncLock
        Return Main
    End Function

    '在程序的界面线程上执行
    Public Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Calculator().Invoke(f), T)
    End Function

    '关闭满足条件的已打开窗口
    Public Sub CloseForms(ByVal which As Func(Of Form, Boolean))
        OnUi(Function()
                 For Each w In Application.OpenForms.Cast(Of Form).Where(which).ToArray()
                     w.Close()
                 Next
                 Return True
             End Function)
    End Sub

    '清空框后(keep时不清空)输入line并按回车，返回这一行之后新出现的文本；变量留在程序里，只有显示清空
    Private Function Type(ByVal box As RichTextBox, ByVal line As String, ByVal handler As Action(Of Object, KeyEventArgs), Optional ByVal keep As Boolean = False) As String
        Return OnUi(Function()
                        If Not keep Then box.Clear()
                        box.AppendText(line)
                        Dim start As Integer = box.TextLength
                        handler(box, New KeyEventArgs(Keys.Enter))
                        Application.DoEvents()
                        Return box.Text.Substring(Math.Min(start, box.TextLength)).Trim()
                    End Function)
    End Function

    '矩阵控制台
    Public Function TypeMatrix(ByVal line As String, Optional ByVal keep As Boolean = False) As String
        Dim f As FormNumber = Calculator()
        Return Type(f.RichTextBox_math1, line, AddressOf f.RichTextBox_math1_KeyDown, keep)
    End Function

    '复数控制台
    Public Function TypeComplex(ByVal line As String) As String
        Dim f As FormNumber = Calculator()
        Return Type(f.RichTextBox_express, line, AddressOf f.RichTextBox_express_KeyDown)
    End Function

    '输入line(输出写在"="前, 可为[a,b,...]), 确认第一个输出已显示, 返回各输出变量按行展开的值
    Public Function TypeValues(ByVal line As String) As Double()()
        Dim shown As String = TypeMatrix(line)
        Dim names() As String = line.Substring(0, line.IndexOf("=")).Trim("["c, "]"c).Split(","c)
        Assert.True(shown.StartsWith(names(0) & " ="), line & " -> " & shown)
        Return names.Select(Function(n) ValueOf(n).Cast(Of Double).ToArray()).ToArray()
    End Function

    '矩阵变量name的值
    Public Function ValueOf(ByVal name As String) As Double(,)
        Return OnUi(Function() Calculator().Math1(Calculator().GetMathIndex(name)).K1)
    End Function

    '逐个元素比较, 误差不超过tol
    Public Sub Near(ByVal expected() As Double, ByVal actual() As Double, ByVal tol As Double)
        Assert.Equal(expected.Length, actual.Length)
        For i As Integer = 0 To expected.Length - 1
            Assert.True(Math.Abs(expected(i) - actual(i)) <= tol, "element " & i & ": " & actual(i) & " <> " & expected(i))
        Next
    End Sub
End Module
