Partial Public Class ClassMatrix
    '计算矩阵表达式 (+ - * / \ % ^、括号、转置 '、逐元素函数), 结果存入 FormNumber 的变量 Name_, 返回其索引; 表达式有误返回 -1
    Public Function MatrixExpress(ByVal Express As String, ByVal Name_ As String) As Integer
        Dim r(,) As Double = EvalMatrixExpress(Express, Function(n As String)
                                                            Dim i As Integer = FormNumber.GetMathIndex(n)
                                                            Return If(i = -1, Nothing, FormNumber.Math1(i))
                                                        End Function)
        If r Is Nothing Then Return -1
        Dim k As Integer = FormNumber.MathIndex(Name_)
        FormNumber.Math1(k).m = r.GetLength(0)
        FormNumber.Math1(k).SetK(r)
        Return k
    End Function
End Class
