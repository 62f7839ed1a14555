Imports System.Windows.Forms

''' <summary>
''' Jobs that rest on the Calculator data folder: the IntergalRun.sym template and the RunCode
''' helpers of KeyWord.sk, VB user functions through DefineFunction.sym, help pages opened by a
''' bare name, and Constant.txt read at start-up.
''' </summary>
Public Class DataTests
    Private Shared Function Dir() As String
        Return OnUi(Function() Calculator().ApplicationDirectoryName)
    End Function

    <Fact>
    Public Sub InlineIntegralsAndLowerCaseHelpersCompileIntoFormulaCode()
        Dim f = Calculator()
        Dim call_ As String = "", code As String = ""
        Dim r As String = OnUi(Function()
                                   f.IntergalIndex = 0 : f.IntegralCodeReturn = ""
                                   call_ = f.Reg_Integral_0.Replace("integral(x*y,0,2)+integral(sin(x)/2,0,3.14159265358979)", AddressOf f.IntegralFunctionReplace)
                                   code = f.IntegralCodeReturn
                                   Return f.RunCode("Public Function Main() As String" & vbCrLf & "Dim y As Double = 3" & vbCrLf &
                                                    "Return CStr(" & call_ & ")" & vbCrLf & "End Function" & vbCrLf & code, True)
                               End Function)
        ' y is a free variable of the first integrand, so it becomes the generated function's parameter
        Assert.Equal("SKIntegral1(y)+SKIntegral2()", call_)
        Assert.Contains("SKIntegral1(ByVal y As Double)", code)
        ' ∫x·3 dx over [0,2] = 6, ∫sin(x)/2 over [0,π] = 1
        Assert.Equal(7, CDbl(r), 10)
        ' the helpers of KeyWord.sk: acosh(1)=0, lg(100)=2, cot·tan=1, rounding(2.5)=3, round(2.5)=2, max=4, acoth(3)=ln(2)/2
        r = OnUi(Function() f.RunCode("Public Function Main() As String" & vbCrLf &
                                      "Return CStr(acosh(1)+lg(100)+cot(0.7)*tan(0.7)+rounding(2.5)+round(2.5)+max(-1,4)+2*acoth(3)-ln(2))" & vbCrLf &
                                      "End Function", True))
        Assert.Equal(12, CDbl(r), 12)
    End Sub

    <Fact>
    Public Sub VbUserFunctionsTakeMatricesAndReturnMatricesOrText()
        Dim vb As String = Dir() & "DefineFunction\VBNET\"
        IO.Directory.CreateDirectory(vb)
        IO.File.WriteAllText(vb & "scaleby.vb", "Public Function ScaleBy(ByVal a(,) As Double, ByVal k As Double) As Double(,)" & vbCrLf &
            "Dim r(a.GetUpperBound(0), a.GetUpperBound(1)) As Double" & vbCrLf &
            "For i As Integer = 0 To a.GetUpperBound(0)" & vbCrLf & "For j As Integer = 0 To a.GetUpperBound(1)" & vbCrLf &
            "r(i, j) = a(i, j) * k" & vbCrLf & "Next" & vbCrLf & "Next" & vbCrLf & "Return r" & vbCrLf & "End Function")
        IO.File.WriteAllText(vb & "hyp.vb", "Public Function Hyp(ByVal a As Double, ByVal b As Double) As Double" & vbCrLf &
            "Return sqrt(a*a+b*b)" & vbCrLf & "End Function")
        Try
            TypeMatrix("um=[1 2 3;4 5 6]")
            Dim f = Calculator()
            Assert.StartsWith("uk =", TypeMatrix("uk=scaleby(um,3)"))
            Dim k(,) As Double = ValueOf("uk")
            Assert.Equal(New Double(,) {{3, 6, 9}, {12, 15, 18}}, k)
            ' a non-matrix result is kept as text
            Assert.Contains("uh = ""5""", TypeMatrix("uh=hyp(3,4)"))
        Finally
            IO.File.Delete(vb & "scaleby.vb")
            IO.File.Delete(vb & "hyp.vb")
        End Try
    End Sub

    Private Shared Function WaitHelp(ByVal page As String) As Boolean
        For n As Integer = 1 To 60
            Threading.Thread.Sleep(100)
            Dim found As Boolean = OnUi(Function()
                                            For Each h In Application.OpenForms.OfType(Of FormHelp)().ToArray()
                                                Dim node = h.TreeView_Contents.SelectedNode
                                                If node IsNot Nothing AndAlso node.ToolTipText = page Then
                                                    h.Close()
                                                    Return True
                                                End If
                                            Next
                                            Return False
                                        End Function)
            If found Then Return True
        Next
        Return False
    End Function

    <Fact>
    Public Sub BareCommandNamesOpenTheirHelpPagesAndAreReserved()
        TypeMatrix("det")
        Assert.True(WaitHelp("矩阵运算\det"))
        Assert.Contains("det(a)", IO.File.ReadAllText(Dir() & "Help\矩阵运算\det"))
        ' a trailing 2 opens the page of the first branch, which names both
        TypeComplex("asin2")
        Assert.True(WaitHelp("算式解析\asin"))
        Assert.Contains("asin2", IO.File.ReadAllText(Dir() & "Help\算式解析\asin"))
        ' ln opens the page of log
        TypeComplex("ln")
        Assert.True(WaitHelp("算式解析\log"))
        ' a name of the list can not be a variable
        TypeMatrix("det=3")
        Assert.Equal(-1, OnUi(Function() Calculator().GetMathIndex("det")))
        ' every name of both lists has its page
        Dim kw As String = IO.File.ReadAllText(Dir() & "KeyWord.sk")
        For Each n In Text.RegularExpressions.Regex.Match(kw, "(?<=Matrix_Key_Pop=【)[^】]+").Value.Replace(vbCrLf, "").Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.True(IO.File.Exists(Dir() & "Help\矩阵运算\" & n), n)
        Next
    End Sub

    <Fact>
    Public Sub ConstantTxtSetsThresholdsAndPredefinesVariables()
        Dim f = Calculator()
        Assert.True(OnUi(Function() f.MatrixZeroIsOpen And f.PluralZeroIsOpen))
        Assert.Equal(0.0000000000000001, OnUi(Function() f.MatrixZero))
        Dim path As String = Dir() & "Constant.txt", shipped As String = IO.File.ReadAllText(path)
        Try
            IO.File.WriteAllText(path, shipped.Replace("matrix{", "matrix{" & vbLf & "cm=[1 2" & vbLf & "3 4]") _
                                               .Replace("symbol{", "symbol{" & vbLf & "cf=x^2+1") _
                                               .Replace("plural{", "plural{" & vbLf & "cz=1+2*i"), Text.Encoding.UTF8)
            OnUi(Function() GetType(FormNumber).GetMethod("Load_Main", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing))
        Finally
            IO.File.WriteAllText(path, shipped, Text.Encoding.UTF8)
        End Try
        Assert.Equal(New Double(,) {{1, 2}, {3, 4}}, ValueOf("cm"))
        Assert.Matches("ans =\s+\[ 10\.0+ \]", TypeMatrix("sum(cm)"))
        Assert.Equal("ans = 2 + 4i", TypeComplex("cz*2"))
        Assert.Equal("x^2+1", OnUi(Function()
                                       Dim s = f.SymsMath
                                       Return Enumerable.Range(0, s.GetLength(1)).Where(Function(k) s(0, k) = "cf").Select(Function(k) s(1, k)).Single()
                                   End Function))
    End Sub
End Class
