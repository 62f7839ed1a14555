Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ClassMatrix
    '文件的散列值(大写十六进制): 1 MD5, 2 SHA1, 3 SHA256, 4 SHA384, 5 SHA512, 6 RIPEMD160
    Public Function File_Own_MD5(ByVal FilePath As String, ByVal Type_ As Integer) As String
        Dim h As HashAlgorithm
        Select Case Type_
            Case 1 : h = MD5.Create()
            Case 2 : h = SHA1.Create()
            Case 3 : h = SHA256.Create()
            Case 4 : h = SHA384.Create()
            Case 5 : h = SHA512.Create()
            Case Else : h = New RIPEMD160Managed()
        End Select
        Using fs As FileStream = File.OpenRead(FilePath)
            Return BitConverter.ToString(h.ComputeHash(fs)).Replace("-", "")
        End Using
    End Function

    '把文件 Source 用 GZip 压缩为 Target
    Public Sub GZipCompress(ByVal Source As String, ByVal Target As String)
        Using i As FileStream = File.OpenRead(Source), o As FileStream = File.Create(Target), z As New GZipStream(o, CompressionMode.Compress)
            i.CopyTo(z)
        End Using
    End Sub

    '把 GZip 文件 Source 解压为 Target
    Public Sub GZipDeCompress(ByVal Source As String, ByVal Target As String)
        Using i As FileStream = File.OpenRead(Source), z As New GZipStream(i, CompressionMode.Decompress), o As FileStream = File.Create(Target)
            z.CopyTo(o)
        End Using
    End Sub

    '打开文件所在目录并选中该文件; 无法启动文件管理器时返回 False
    Public Function GotoFileAndSelectFile(ByVal FilePath As String) As Boolean
        Try
            Process.Start("explorer.exe", "/n,/select,""" & FilePath & """")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '读出 html 文件(SaveAsHtml 所存)中的正文: 每个段落一行, 去掉标签, 还原 &nbsp &lt; &gt; &amp; 等
    Public Function OpenHtml(ByVal FilePath As String) As String
        Dim s As String = File.ReadAllText(FilePath, Encoding.Default)
        s = Regex.Replace(s, "(?i)<(p|br)\b[^>]*>", vbLf)
        s = Regex.Replace(s, "<[^>]*>", "")
        If s.StartsWith(vbLf) Then s = s.Substring(1)
        s = Regex.Replace(s, "&nbsp;?", " ")
        Return Net.WebUtility.HtmlDecode(s)
    End Function

    '把矩阵变量以文本变量文件的格式追加到文件末尾
    Public Sub Write_Text(ByVal FilePath As String, ByVal A As Matrix)
        File.AppendAllText(FilePath, VarFileText(Nothing, New Matrix() {A}, Nothing), Encoding.UTF8)
    End Sub

#Region "变量文件: 文本(.txt) 与二进制流(.stream)"
    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Private Shared Function R(ByVal x As Double) As String
        Return x.ToString("R", Inv)
    End Function

    '文本格式: matrix{ a=[1 2<换行>3 4] } symbol{ s=文本(\ 换行转义) } plural{ z=1+2i }, 每块末行为 "}"
    Friend Function VarFileText(ByVal Syms As IList(Of String()), ByVal Mats As IList(Of Matrix), ByVal Plus As IList(Of Plural)) As String
        Dim sb As New StringBuilder
        If Mats IsNot Nothing AndAlso Mats.Count > 0 Then
            sb.Append("matrix{" & vbCrLf)
            For Each A As Matrix In Mats
                sb.Append(A.Name & "=[")
                For i As Integer = 0 To A.K1.GetLength(0) - 1
                    If i > 0 Then sb.Append(vbCrLf)
                    For j As Integer = 0 To A.K1.GetLength(1) - 1
                        If j > 0 Then sb.Append(" ")
                        sb.Append(R(A.K1(i, j)))
                    Next
                Next
                sb.Append("]" & vbCrLf)
            Next
            sb.Append("}" & vbCrLf)
        End If
        If Syms IsNot Nothing AndAlso Syms.Count > 0 Then
            sb.Append("symbol{" & vbCrLf)
            For Each s As String() In Syms
                sb.Append(s(0) & "=" & If(s(1), "").Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n") & vbCrLf)
            Next
            sb.Append("}" & vbCrLf)
        End If
        If Plus IsNot Nothing AndAlso Plus.Count > 0 Then
            sb.Append("plural{" & vbCrLf)
            For Each p As Plural In Plus
                Dim im As String = R(p.Imag)
                sb.Append(p.Name & "=" & R(p.Real) & If(im.StartsWith("-"), "", "+") & im & "i" & vbCrLf)
            Next
            sb.Append("}" & vbCrLf)
        End If
        Return sb.ToString()
    End Function

    '解析 VarFileText 的文本; 格式不对时抛出 FormatException
    Friend Sub ParseVarFileText(ByVal Text As String, ByVal Syms As List(Of String()), ByVal Mats As List(Of Matrix), ByVal Plus As List(Of Plural))
        For Each blk As Match In Regex.Matches(Text.Replace(vbCrLf, vbLf), "(?ms)^(matrix|symbol|plural)\{\n(.*?)^\}")
            Dim body As String = blk.Groups(2).Value
            Select Case blk.Groups(1).Value
                Case "matrix"
                    For Each mm As Match In Regex.Matches(body, "([^\s=\[\]]+)=\[([^\]]*)\]")
                        Dim rows() As String = mm.Groups(2).Value.Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                        Dim cells As String()() = rows.Select(Function(x) x.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
                        Dim K(rows.Length - 1, cells(0).Length - 1) As Double
                        For i As Integer = 0 To rows.Length - 1
                            If cells(i).Length <> cells(0).Length Then Throw New FormatException(mm.Groups(1).Value)
                            For j As Integer = 0 To cells(i).Length - 1
                                K(i, j) = Double.Parse(cells(i)(j), Globalization.NumberStyles.Float, Inv)
                            Next
                        Next
                        Mats.Add(New Matrix With {.Name = mm.Groups(1).Value, .m = rows.Length, .K1 = K})
                    Next
                Case "symbol"
                    For Each ln As String In body.Split(ChrW(10))
                        Dim k As Integer = ln.IndexOf("=")
                        If k < 1 Then Continue For
                        Dim v As String = Regex.Replace(ln.Substring(k + 1), "\\(.)", Function(e) If(e.Groups(1).Value = "n", vbLf, If(e.Groups(1).Value = "r", vbCr, e.Groups(1).Value)))
                        Syms.Add(New String() {ln.Substring(0, k), v})
                    Next
                Case Else
                    For Each mm As Match In Regex.Matches(body, "(?m)^([^=\n]+)=(.+?)([+-](?:[\d.]+(?:[eE][+-]?\d+)?|Infinity|NaN))i$")
                        Plus.Add(New Plural(Double.Parse(mm.Groups(2).Value, Globalization.NumberStyles.Float, Inv), Double.Parse(mm.Groups(3).Value.TrimStart("+"c), Globalization.NumberStyles.Float, Inv)) With {.Name = mm.Groups(1).Value})
                    Next
            End Select
        Next
    End Sub

    Private Const StreamMagic As String = "CalcVariables1"

    '二进制流: 标识串, 再依次为符号(名, 文本)、矩阵(名, 行, 列, 各元素)、复数(名, 实部, 虚部), 各段前为个数
    Friend Sub WriteVarStream(ByVal FilePath As String, ByVal Syms As IList(Of String()), ByVal Mats As IList(Of Matrix), ByVal Plus As IList(Of Plural))
        Using w As New BinaryWriter(File.Create(FilePath), Encoding.UTF8)
            w.Write(StreamMagic)
            w.Write(Syms.Count)
            For Each s As String() In Syms
                w.Write(s(0)) : w.Write(If(s(1), ""))
            Next
            w.Write(Mats.Count)
            For Each A As Matrix In Mats
                w.Write(A.Name) : w.Write(A.K1.GetLength(0)) : w.Write(A.K1.GetLength(1))
                For Each v As Double In A.K1
                    w.Write(v)
                Next
            Next
            w.Write(Plus.Count)
            For Each p As Plural In Plus
                w.Write(p.Name) : w.Write(p.Real) : w.Write(p.Imag)
            Next
        End Using
    End Sub

    '读 WriteVarStream 写的文件; 不是这种文件时返回 False
    Friend Function ReadVarStream(ByVal FilePath As String, ByVal Syms As List(Of String()), ByVal Mats As List(Of Matrix), ByVal Plus As List(Of Plural)) As Boolean
        Using rd As New BinaryReader(File.OpenRead(FilePath), Encoding.UTF8)
            Try
                If rd.ReadString() <> StreamMagic Then Return False
                For i As Integer = 1 To rd.ReadInt32()
                    Syms.Add(New String() {rd.ReadString(), rd.ReadString()})
                Next
                For i As Integer = 1 To rd.ReadInt32()
                    Dim name As String = rd.ReadString(), m As Integer = rd.ReadInt32(), n As Integer = rd.ReadInt32()
                    Dim K(m - 1, n - 1) As Double
                    For a As Integer = 0 To m - 1
                        For b As Integer = 0 To n - 1
                            K(a, b) = rd.ReadDouble()
                        Next
                    Next
                    Mats.Add(New Matrix With {.Name = name, .m = m, .K1 = K})
                Next
                For i As Integer = 1 To rd.ReadInt32()
                    Plus.Add(New Plural With {.Name = rd.ReadString(), .Real = rd.ReadDouble(), .Imag = rd.ReadDouble()})
                Next
            Catch ex As Exception
                Return False
            End Try
        End Using
        Return True
    End Function
#End Region
End Class
