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

    '清空框后输入line并按回车，返回这一行之后新出现的文本；变量留在程序里，只有显示清空
    Private Function Type(ByVal box As RichTextBox, ByVal line As String, ByVal handler As Action(Of Object, KeyEventArgs)) As String
        Return OnUi(Function()
                        box.Clear()
                        box.AppendText(line)
                        Dim start As Integer = box.TextLength
                        handler(box, New KeyEventArgs(Keys.Enter))
                        Application.DoEvents()
                        Return box.Text.Substring(Math.Min(start, box.TextLength)).Trim()
                    End Function)
    End Function

    '矩阵控制台
    Public Function TypeMatrix(ByVal line As String) As String
        Dim f As FormNumber = Calculator()
        Return Type(f.RichTextBox_math1, line, AddressOf f.RichTextBox_math1_KeyDown)
    End Function

    '复数控制台
    Public Function TypeComplex(ByVal line As String) As String
        Dim f As FormNumber = Calculator()
        Return Type(f.RichTextBox_express, line, AddressOf f.RichTextBox_express_KeyDown)
    End Function

    '以给定的输出名调用FormNumber的方法(结果要显示)，返回其间控制台新出现的文本，随后删掉这段文本
    Public Function RunCaller(ByVal outs As String, ByVal name As String, ParamArray args() As Object) As String
        Return OnUi(Function()
                        Dim f As FormNumber = Calculator(), box As RichTextBox = f.RichTextBox_math1
                        Dim start As Integer = box.TextLength, hl As Boolean = f.IsHighlightF
                        f.Names = outs.Split(","c)
                        GetType(FormNumber).GetField("IsDispConstant", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
                        f.IsHighlightF = False
                        Try
                            GetType(FormNumber).GetMethod(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args)
                        Finally
                            f.IsHighlightF = hl
                        End Try
                        Dim added As String = box.Text.Substring(Math.Min(start, box.TextLength))
                        '在Mono上选中控制台末尾一段再替换有时越界，所以整段重设文本
                        box.Text = box.Text.Substring(0, Math.Min(start, box.TextLength))
                        Return added
                    End Function)
    End Function

    '矩阵变量按行展开的值
    Public Function MatrixValues(ByVal name As String) As Double()
        Return OnUi(Function()
                        Dim f As FormNumber = Calculator(), k As Integer = f.GetMathIndex(name)
                        If k = -1 Then Throw New Exception("no matrix " & name & " after: " & f.RichTextBox_math1.Text)
                        Dim m As Matrix = f.Math1(k)
                        Dim r As New List(Of Double)
                        For i As Integer = 0 To m.m - 1
                            For j As Integer = 0 To m.K1.Length \ m.m - 1
                                r.Add(m.K1(i, j))
                            Next
                        Next
                        Return r.ToArray()
                    End Function)
    End Function
End Module
