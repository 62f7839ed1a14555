Imports System.IO
Imports System.Text

Partial Public Class ClassMatrix
    '按下标取 FormNumber 的符号、矩阵、复数变量(下标数组可为 Nothing)
    Private Sub GatherVars(ByVal SymArray() As Integer, ByVal MathArray() As Integer, ByVal PluralArray() As Integer, ByVal Syms As List(Of String()), ByVal Mats As List(Of Matrix), ByVal Plus As List(Of Plural))
        If SymArray IsNot Nothing Then
            For Each i As Integer In SymArray
                Syms.Add(New String() {FormNumber.SymsMath(0, i), FormNumber.SymsMath(1, i)})
            Next
        End If
        If MathArray IsNot Nothing Then
            For Each i As Integer In MathArray
                If FormNumber.Math1(i) IsNot Nothing Then Mats.Add(FormNumber.Math1(i))
            Next
        End If
        If PluralArray IsNot Nothing Then
            For Each i As Integer In PluralArray
                If FormNumber.PluralRunData(i) IsNot Nothing Then Plus.Add(FormNumber.PluralRunData(i))
            Next
        End If
    End Sub

    '把读到的变量设为 FormNumber 的变量; Names 中有非空名字时只取这些名字, Kinds: 1 符号与矩阵, 2 复数, 3 全部
    Private Sub ImportVars(ByVal Syms As List(Of String()), ByVal Mats As List(Of Matrix), ByVal Plus As List(Of Plural), ByVal Names() As String, ByVal Kinds As Integer)
        Dim want As New HashSet(Of String)
        If Names IsNot Nothing Then
            For Each s As String In Names
                If Not String.IsNullOrEmpty(s) Then want.Add(s)
            Next
        End If
        If (Kinds And 1) <> 0 Then
            For Each s As String() In Syms
                If want.Count = 0 OrElse want.Contains(s(0)) Then
                    Dim i As Integer = FormNumber.SymIndex(s(0))
                    FormNumber.SymsMath(1, i) = s(1)
                End If
            Next
            For Each A As Matrix In Mats
                If want.Count = 0 OrElse want.Contains(A.Name) Then
                    Dim i As Integer = FormNumber.MathIndex(A.Name)
                    FormNumber.Math1(i).m = A.m
                    FormNumber.Math1(i).K1 = A.K1
                End If
            Next
        End If
        If (Kinds And 2) <> 0 Then
            For Each p As Plural In Plus
                If want.Count = 0 OrElse want.Contains(p.Name) Then
                    Dim i As Integer = FormNumber.PluralIndex(p.Name)
                    FormNumber.PluralRunData(i).Real = p.Real
                    FormNumber.PluralRunData(i).Imag = p.Imag
                End If
            Next
        End If
    End Sub

    '把选中的变量写成文本变量文件(覆盖)
    Public Sub Txt_Write(ByVal FilePath As String, ByVal SymArray() As Integer, ByVal MathArray() As Integer, ByVal PluralArray() As Integer)
        Dim s As New List(Of String()), m As New List(Of Matrix), p As New List(Of Plural)
        GatherVars(SymArray, MathArray, PluralArray, s, m, p)
        File.WriteAllText(FilePath, VarFileText(s, m, p), Encoding.UTF8)
    End Sub

    '读入文本变量文件里的全部变量
    Public Sub Txt_Read(ByVal FilePath As String)
        Dim s As New List(Of String()), m As New List(Of Matrix), p As New List(Of Plural)
        Try
            ParseVarFileText(File.ReadAllText(FilePath), s, m, p)
        Catch ex As FormatException
            FormNumber.DispContant("变量文件格式有误:" & FilePath)
            Exit Sub
        End Try
        ImportVars(s, m, p, Nothing, 3)
    End Sub

    '把选中的变量写成二进制变量流文件
    Public Sub SK_Write(ByVal FilePath As String, ByVal SymArray() As Integer, ByVal MathArray() As Integer, ByVal PluralArray() As Integer)
        Dim s As New List(Of String()), m As New List(Of Matrix), p As New List(Of Plural)
        GatherVars(SymArray, MathArray, PluralArray, s, m, p)
        WriteVarStream(FilePath, s, m, p)
    End Sub

    '读入变量流文件: IsMatrix 为 True 时取符号与矩阵, 否则取复数; Names 有非空名字时只取这些变量
    Public Sub SK_Read(ByVal FilePath As String, ByVal Names() As String, ByVal IsMatrix As Boolean)
        Dim s As New List(Of String()), m As New List(Of Matrix), p As New List(Of Plural)
        If Not ReadVarStream(FilePath, s, m, p) Then
            FormNumber.DispContant("变量文件格式有误:" & FilePath)
            Exit Sub
        End If
        ImportVars(s, m, p, Names, If(IsMatrix, 1, 2))
    End Sub
End Class
