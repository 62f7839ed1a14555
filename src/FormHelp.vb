''' <summary>
''' Shows help pages chosen from three places: a contents tree parsed from help.info, a sorted index
''' of the dot-less file names under the Help folder, and a regex full-text search. Colorful turns
''' the chosen text file into coloured HTML for the embedded browser. Each page loaded through a
''' list selection or a clicked link is pushed onto the PageLink history, which the back and forward
''' buttons walk. IsOpen and OpenSum coordinate code-driven selections with the browser's Navigated
''' and DocumentCompleted events, so a page the code shows itself is not handled again as a clicked
''' link. Window size, splitter position and page font persist in Set.ini.
''' </summary>
Public Class FormHelp
    ''' <summary>
    ''' LoadShow resolves this at start-up: first against tree tooltips, then against index paths by
    ''' suffix, and last as a file under the help folder.
    ''' </summary>
    Public SetText As String '欲显示的帮助文档
    ''' <summary>
    ''' Ends with \Calculator\ while LoadInfo reads help.info, and with \Calculator\Help\
    ''' afterwards. Every page path, the Set.ini location and the relative paths handed to FindNew
    ''' are built on the later value.
    ''' </summary>
    Private ApplicationPath As String  '目录路径
    ''' <summary>
    ''' Row 0 holds the lowercase name used for sorting and prefix lookup, row 1 the full path, and
    ''' row 2 the name as shown. Column k matches row k of ListView_Index.
    ''' </summary>
    Private IndexName(2, 1000) As String '建立索引值
    ''' <summary>
    ''' Highest column index currently allocated in IndexName; LoadF raises it by 100 when a new
    ''' entry would pass it.
    ''' </summary>
    Private IndexN As Integer = 1000 '索引个数
    ''' <summary>
    ''' Matches a tree group such as Title:file[...] whose body may nest more brackets. The
    ''' balancing group Open is pushed on each [ and popped on each ], and (?(Open)(?!)) rejects a
    ''' match with any unclosed [. Matches are non-overlapping, so nested groups stay inside their
    ''' parent's match for CallRun to recurse into.
    ''' </summary>
    Private reg As New System.Text.RegularExpressions.Regex("[\u4E00-\u9FA5a-z\dA-Z\.\-_\\:]+\[(?>[^\[\]]+|\[(?<Open>)|\](?<-Open>))*(?(Open)(?!))\]")
    ''' <summary>
    ''' While this is False, the next Navigated event is ignored. FindNode and FindIndex clear it
    ''' around a selection so the page load that selection causes is not treated as a clicked link.
    ''' DocumentCompleted and NewWindow are among the places that set it again.
    ''' </summary>
    Private IsOpen As Boolean = True '是否已打开
    ''' <summary>
    ''' History of full file paths or web addresses; entries above PageSum are stale forward
    ''' history. The handlers that append to it grow it by 1000 slots when the next index would pass
    ''' its end.
    ''' </summary>
    Private PageLink(1000) As String '加载新页面时返回的链接
    ''' <summary>
    ''' Index of the last valid forward entry; recording a new page sets it to the current index,
    ''' which drops the forward history.
    ''' </summary>
    Private PageSum As Integer '访问过的页面总数
    ''' <summary>
    ''' Stays -1 until the first page is recorded; the selection handlers test for -1 before reading
    ''' PageLink.
    ''' </summary>
    Private PageCurrentIndex As Integer '当前打开页面
    ''' <summary>
    ''' Row k of ListView_Search shows the file at IndexName column SearchIndex(k). Form1_Load sizes
    ''' it to the index count.
    ''' </summary>
    Private SearchIndex() As Integer = New Integer(0) {} '搜索的索引的ID
    ''' <summary>
    ''' Counts DocumentCompleted events since Navigated last handled a link; a second one enters the
    ''' external-open and step-back branch of WebBrowser_Obj_DocumentCompleted.
    ''' </summary>
    Private OpenSum As Integer = 0 '被打开的次数

    ''' <summary>
    ''' MouseLeftDown and CtrlDown together enable moving the form by dragging over the lists with
    ''' Ctrl held. MouseLocation and MeLocation are the cursor and form positions captured when Ctrl
    ''' went down.
    ''' </summary>
    Private MouseLeftDown As Boolean = False '鼠标左键状态
    Private CtrlDown As Boolean = False '控制键状态
    Private MouseLocation As Point '鼠标的位置
    Private MeLocation As Point '窗体的位置
    Private reg_Green As New System.Text.RegularExpressions.Regex("\/\*((?!\*\/)(?s).)*\*\/|\/\/.*|\/\*((?!\*\/)(?s).)*")
    ''' <summary>
    ''' Double-quoted runs with no inner quote, line breaks included.
    ''' </summary>
    Private reg_Red As New System.Text.RegularExpressions.Regex("""((?!"")(?s).)*""")
    ''' <summary>
    ''' An identifier of two or more characters, then optional spaces, then an opening parenthesis
    ''' that the lookahead leaves out of the match.
    ''' </summary>
    Private reg_DarkRed As New System.Text.RegularExpressions.Regex("(?i)[a-z][a-z\d_]+ *(?=\()")
    ''' <summary>
    ''' One or two CJK characters directly before a colon.
    ''' </summary>
    Private reg_Blue As New System.Text.RegularExpressions.Regex("\b[\u4E00-\u9FA5]{1,2}(?=\:)")
    ''' <summary>
    ''' Greedy within a line, so it spans from the first &lt; to the last &gt; on that line and can
    ''' take several tags plus the text between them. Used to keep tags out of search matching.
    ''' </summary>
    Private RegS As New System.Text.RegularExpressions.Regex("<.+>")
    ''' <summary>
    ''' Colours for comments, strings, calls and labels, in that order. Form1_Load fills them before
    ''' any page is rendered.
    ''' </summary>
    Private color4(3) As String
    ''' <summary>
    ''' Working buffer: callers put raw file text here, call Colorful, hand the HTML to the browser,
    ''' then clear it.
    ''' </summary>
    Private Code As String
    ''' <summary>
    ''' Font for rendered pages; it is also saved as FontName and FontSize in Set.ini.
    ''' </summary>
    Private FontColor As Font
    Private LinkS(2, 0) As String
    Private LinkS2(1, 0) As String
    ''' <summary>
    ''' A {...} span on one line: the link markup written as {text&lt;target&gt;}.
    ''' </summary>
    Private RegLink As New System.Text.RegularExpressions.Regex("{[^\n}]+}")
    ''' <summary>
    ''' Number of LinkS columns filled during the current Colorful call; RegSearchIndex counts the
    ''' same for LinkS2.
    ''' </summary>
    Private RegIndex As Integer
    Private RegSearchIndex As Integer
    Private Reg_Search As System.Text.RegularExpressions.Regex
    ''' <summary>
    ''' Set only around Colorful in ListView_Search_SelectedIndexChanged, so only pages opened from
    ''' the search list get their hits highlighted.
    ''' </summary>
    Private IsSearch As Boolean = False
    ''' <summary>
    ''' Resize drag state, set on MouseEnter at a panel edge. H_x is the mouse X or Y at that
    ''' moment, H_x0 the form's Left or Top, and H_w its Width or Height.
    ''' </summary>
    Private H_x As Integer
    Private H_x0 As Integer
    Private H_w As Integer

    ''' <summary>
    ''' 到文件的父目录并选中指定文件
    ''' </summary>
    ''' <param name="FilePath">文件路径</param>
    ''' <remarks></remarks>
    Public Function GotoFileAndSelectFile(ByVal FilePath As String) As Boolean
        ' Explorer receives /n,/select,"path", which opens the parent folder with the file
        ' selected; the quotes keep a path with spaces whole. A failure to start the process
        ' returns False instead of throwing.
        Try
            FilePath = "/n,/select,""" & FilePath & """"
            Process.Start("explorer.exe", FilePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Wraps a comment match in the first colour unless the match already lies inside a colour
    ''' span. Code still holds the input of the running Replace call, so match.Index points into it.
    ''' InStr is 1-based, so the search starts one character after the match begins. If a
    ''' &lt;/FONT&gt; follows with no &lt;FONT c before it, the match sits inside an earlier span
    ''' and is returned unchanged. Since &lt; was escaped before colouring, these tags can only be
    ''' ones a colour pass inserted.
    ''' </summary>
    Private Function Green(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim LocationEnd As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim LocationEnd2 As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim S As String = match.Value
        If LocationEnd > 0 Then
            If LocationEnd2 > 0 And LocationEnd2 < LocationEnd Then
                S = "<FONT color=""" & color4(0) & """>" & S & "</FONT>"
            End If
        Else
            S = "<FONT color=""" & color4(0) & """>" & S & "</FONT>"
        End If
        Return S
    End Function
    Private Function Red(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim LocationEnd As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim LocationEnd2 As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim S As String = match.Value
        If LocationEnd > 0 Then
            If LocationEnd2 > 0 And LocationEnd2 < LocationEnd Then
                S = "<FONT color=""" & color4(1) & """>" & S & "</FONT>"
            End If
        Else
            S = "<FONT color=""" & color4(1) & """>" & S & "</FONT>"
        End If
        Return S
    End Function
    ''' <summary>
    ''' Same inside-a-span test as Green, using the call colour.
    ''' </summary>
    Private Function DarkRed(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim LocationEnd As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim LocationEnd2 As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim S As String = match.Value
        If LocationEnd > 0 Then
            If LocationEnd2 > 0 And LocationEnd2 < LocationEnd Then
                S = "<FONT color=""" & color4(2) & """>" & S & "</FONT>"
            End If
        Else
            S = "<FONT color=""" & color4(2) & """>" & S & "</FONT>"
        End If
        Return S
    End Function
    ''' <summary>
    ''' Same test as Green, using the label colour. Labels run last, so a label inside a comment,
    ''' string or call span keeps that earlier colour.
    ''' </summary>
    Private Function Blue(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim LocationEnd As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim LocationEnd2 As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim S As String = match.Value
        If LocationEnd > 0 Then
            If LocationEnd2 > 0 And LocationEnd2 < LocationEnd Then
                S = "<FONT color=""" & color4(3) & """>" & S & "</FONT>"
            End If
        Else
            S = "<FONT color=""" & color4(3) & """>" & S & "</FONT>"
        End If
        Return S
    End Function
    ''' <summary>
    ''' Wraps every search hit in markers. The markers become highlight tags only after escaping, so
    ''' the highlight tags are not escaped.
    ''' </summary>
    Private Function SearchCall(ByVal match As System.Text.RegularExpressions.Match) As String
        Return "#s#" & match.Value & "#e#"
    End Function

    ''' <summary>
    ''' Runs the search only on the text between "@n@" placeholders, so the placeholders stay intact.
    ''' </summary>
    Private Function SearchOutside(ByVal S As String) As String
        ' Regex.Split also returns the text captured by the pattern's group, so even indices hold
        ' plain text and odd indices hold placeholders: ab@0@cd gives ab, @0@, cd.
        Dim Parts() As String = System.Text.RegularExpressions.Regex.Split(S, "(@\d+@)")
        ' Stepping by 2 searches only the plain text. Adjacent placeholders produce an empty
        ' element between them, which keeps this parity.
        For jNum As Integer = 0 To Parts.Length - 1 Step 2
            Parts(jNum) = Reg_Search.Replace(Parts(jNum), AddressOf SearchCall)
        Next
        Return String.Join("", Parts)
    End Function

    '关键词上色
    Private Sub Colorful()
        ' LinkS itself was shrunk back at the end of the previous call; only its count needs
        ' resetting here.
        RegIndex = 0
        If IsSearch Then
            '如果是搜索上色，先替换掉标签，然后自后向前搜索字符串，次序完全相反（以免字符串重复）
            RegSearchIndex = 0
            ' Each tag-like span becomes an @n@ placeholder recorded in LinkS2, so the search can
            ' neither match inside tags nor insert markers into them.
            Code = RegS.Replace(Code, AddressOf RegLinkCall2)
            Code = SearchOutside(Code)
            While (RegSearchIndex > 0)
                RegSearchIndex -= 1
                Code = Code.Replace(LinkS2(0, RegSearchIndex), LinkS2(1, RegSearchIndex))
            End While
            ' Shrinks the table back to one column for the next search render.
            ReDim LinkS2(1, 0)
        End If
        ' Link markup becomes @n@ placeholders before escaping and colouring. A placeholder holds
        ' only @ and digits, which no later replacement or colour pattern changes, so it survives
        ' until restored below.
        Code = RegLink.Replace(Code, AddressOf RegLinkCall)
        ' &, < and > become two-character markers, so the colour passes see none of the page's own
        ' markup and the InStr tests in Green and the others find only inserted tags.
        Code = Code.Replace("&", "￥^") '防止HTM漏洞
        Code = Code.Replace("<", "$^") '防止HTM漏洞
        Code = Code.Replace(">", "-^") '防止HTM漏洞

        ' Order matters: comments are coloured first, so strings and calls inside them are found
        ' inside a span and left alone; strings come before calls for the same reason.
        Code = reg_Green.Replace(Code, AddressOf Green) '注释，用绿色
        Code = reg_Red.Replace(Code, AddressOf Red) '常量，用红色
        Code = reg_DarkRed.Replace(Code, AddressOf DarkRed) '函数，用深红色
        Code = reg_Blue.Replace(Code, AddressOf Blue) '用蓝色标记方法块
        '防止正则表达式跟标记混淆
        Code = Code.Replace("<FONT color", "<FONTcolor")
        ' Tabs and spaces become non-breaking spaces, so the browser keeps indentation instead of
        ' collapsing whitespace.
        Code = Code.Replace(vbTab, "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp") '允许制表符自动增加
        Code = Code.Replace(" ", "&nbsp;") '允许空格自动增加
        ' The tag's space comes back only after spaces have become "&nbsp;"; otherwise that pass
        ' would break the tag.
        Code = Code.Replace("<FONTcolor", "<FONT color")
        ' Carriage returns are dropped before line feeds are handled, so a CRLF file gives one
        ' break per line. Each line feed then starts a zero-margin paragraph.
        Code = Code.Replace(vbCr, "") '回车不用替换
        Code = Code.Replace(vbLf, "&nbsp<P style=""MARGIN:0cm 0cm 0pt"">")


        ' The markers turn back into entities only after all colouring, so the page shows &, < and
        ' > literally without them ever being read as markup.
        Code = Code.Replace("$^", "&lt;")
        Code = Code.Replace("-^", "&gt;")
        Code = Code.Replace("￥^", "&amp;")

        '恢复连接
        While RegIndex > 0
            RegIndex -= 1
            If LinkS(1, RegIndex) = "" Then
                Code = Code.Replace(LinkS(0, RegIndex), "<p><img src=""" & LinkS(2, RegIndex) & """>")
            Else
                Code = Code.Replace(LinkS(0, RegIndex), "<A href=""" & LinkS(2, RegIndex) & """>" & LinkS(1, RegIndex) & "</A>")
            End If
        End While

        If IsSearch Then
            ' The markers around each hit become the highlight tags; the hit keeps the text it matched.
            Code = Code.Replace("#s#", "<font color=""#ff0000"" style=""background-color: rgb(255, 255, 0);""><b>")
            Code = Code.Replace("#e#", "</b></font>")
        End If


        ' Wraps the result in a div carrying FontColor's family and size, so a font change only
        ' needs a re-render.
        Code = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & FontColor.Name.ToString & ";FONT-SIZE:" & FontColor.Size.ToString & "pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>" & Code & "</div>"
        '向量归0
        ReDim LinkS(2, 0)
    End Sub

    '连接，转为特定格式
    Private Function RegLinkCall(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim Jnum As Integer = LinkS.Length \ 3
        If RegIndex >= Jnum Then
            Jnum += 16
            ReDim Preserve LinkS(2, Jnum)
        End If
        Dim S As String = match.Value
        LinkS(0, RegIndex) = "@" & RegIndex.ToString & "@"
        Jnum = S.IndexOf("<")
        If Jnum = -1 Then
            Return S
        End If
        ' The text lies between { and <; the target runs from after < up to the last two
        ' characters. For {Help<a.htm>} (13 characters), < is at index 5, so the text is Mid(S, 2,
        ' 4) = Help and the target Mid(S, 7, 5) = a.htm. For {<pic.png>}, the text is empty, which
        ' marks an image.
        LinkS(1, RegIndex) = Mid(S, 2, Jnum - 1)
        Jnum = Jnum + 2
        LinkS(2, RegIndex) = Mid(S, Jnum, S.Length - Jnum - 1)
        S = LinkS(0, RegIndex)
        RegIndex = RegIndex + 1
        Return S
    End Function

    Private Function RegLinkCall2(ByVal match As System.Text.RegularExpressions.Match) As String
        Dim Jnum As Integer = LinkS2.Length \ 2
        If RegSearchIndex >= Jnum Then
            Jnum += 16
            ReDim Preserve LinkS2(1, Jnum)
        End If
        Dim S As String = match.Value
        LinkS2(0, RegSearchIndex) = "@" & RegSearchIndex.ToString & "@"
        LinkS2(1, RegSearchIndex) = S
        S = LinkS2(0, RegSearchIndex)
        RegSearchIndex = RegSearchIndex + 1
        Return S
    End Function

    ''' <summary>
    ''' With IsClose True, writes the window size, left panel width and page font to Set.ini in
    ''' ApplicationPath as Key:value lines; otherwise reads them back. Form1_Load calls the reading
    ''' side after LoadInfo, so the file lives in the Help folder.
    ''' </summary>
    Private Sub CloseOpen(ByVal IsClose As Boolean)
        Dim Path As String
        Dim S As String = ""
        Path = ApplicationPath & "Set.ini"
        If IsClose Then
            S = S & "Width:" & Me.Width.ToString & vbCrLf
            S = S & "Height:" & Me.Height.ToString & vbCrLf
            S = S & "LeftSize:" & SplitContainer1.Panel1.Width.ToString & vbCrLf
            S = S & "FontName:" & FontColor.FontFamily.Name & vbCrLf
            S = S & "FontSize:" & FontColor.Size.ToString & vbCrLf
            My.Computer.FileSystem.WriteAllText(Path, S, False, System.Text.Encoding.UTF8)
        Else
            If My.Computer.FileSystem.FileExists(Path) Then
                ' Any failure while reading or applying a value is swallowed, and the remaining
                ' settings keep their current values.
                Try
                    ' The text is lowercased so the lookbehinds can use lowercase keys. Each key
                    ' is read on its own, and a missing key keeps the current setting.
                    S = My.Computer.FileSystem.ReadAllText(Path, System.Text.Encoding.UTF8).ToLower
                    '设置窗体长宽
                    Dim reg As New System.Text.RegularExpressions.Regex("(?<=width:)\d+")
                    Path = reg.Match(S).Value
                    Dim jNum As Integer
                    Dim ListFont As String
                    If Path <> "" Then
                        jNum = CInt(Path)
                        ' Width is kept between 400 and 90% of the screen width: on a 1920-pixel
                        ' screen, 2000 becomes 1728 and 300 becomes 400. The upper bound is tested
                        ' first, so it wins on screens narrower than about 445 pixels.
                        If jNum > My.Computer.Screen.Bounds.Width * 0.9 Then
                            jNum = CInt(My.Computer.Screen.Bounds.Width * 0.9)
                        ElseIf jNum < 400 Then
                            jNum = 400
                        End If
                        Me.Width = jNum
                    End If
                    reg = New System.Text.RegularExpressions.Regex("(?<=height:)\d+")
                    Path = reg.Match(S).Value
                    If Path <> "" Then
                        jNum = CInt(Path)
                        ' Height uses the same bounds against the screen height.
                        If jNum > My.Computer.Screen.Bounds.Height * 0.9 Then
                            jNum = CInt(My.Computer.Screen.Bounds.Height * 0.9)
                        ElseIf jNum < 400 Then
                            jNum = 400
                        End If
                        Me.Height = jNum
                    End If
                    reg = New System.Text.RegularExpressions.Regex("(?<=leftsize:)\d+")
                    Path = reg.Match(S).Value
                    If Path <> "" Then
                        ' The splitter position is applied as stored, without bounds.
                        SplitContainer1.SplitterDistance = CInt(Path)
                    End If
                    ' Because . matches \r, the captured name ends with the carriage return of its
                    ' CrLf line; the Mid call below drops that last character.
                    reg = New System.Text.RegularExpressions.Regex("(?<=fontname:).+")
                    Path = reg.Match(S).Value
                    If Path <> "" Then
                        ListFont = Path
                    Else
                        ListFont = TreeView_Contents.Font.Name
                    End If
                    reg = New System.Text.RegularExpressions.Regex("(?<=fontsize:).+")
                    Path = reg.Match(S).Value
                    If Path <> "" Then
                        ' The size is parsed as Double, then narrowed to Single for the Font
                        ' constructor. The font is rebuilt only when a size is present.
                        Dim F As Single = CSng(CDbl(Path))
                        ListFont = Mid(ListFont, 1, ListFont.Length - 1)
                        FontColor = New System.Drawing.Font(ListFont, F, FontStyle.Regular)
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses help.info into the contents tree and builds the index from the Help folder. When
    ''' help.info is missing, nothing is loaded, but ApplicationPath still ends up pointing at the
    ''' Help folder.
    ''' </summary>
    Private Sub LoadInfo()
        Dim Fnode As New TreeNode
        ApplicationPath = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & "\Calculator\"
        Dim Path As String = ApplicationPath & "help.info"
        If My.Computer.FileSystem.FileExists(Path) Then '路径存在
            Dim reg As New System.Text.RegularExpressions.Regex("\n+")
            ' Read with the system default encoding, as every help page is below.
            Dim S As String = My.Computer.FileSystem.ReadAllText(Path, System.Text.Encoding.Default)
            ' Flattens the file into one line. Spaces are removed, runs of line feeds become
            ' commas, then commas next to [ or ] are dropped. For example, Title:file[ then
            ' Child:c.htm then ] on three lines becomes Title:file[Child:c.htm].
            S = S.Replace(" ", "")
            S = reg.Replace(S, ",")
            S = S.Replace(vbCr, "")
            reg = New System.Text.RegularExpressions.Regex(",(?=[\[\]])")
            S = reg.Replace(S, "")
            reg = New System.Text.RegularExpressions.Regex("(?<=[\[\]]),")
            S = reg.Replace(S, "")
            ' CallRun fills a detached root node; its children are then copied into an array and
            ' added to the TreeView as the top-level entries.
            CallRun(Fnode, S)
            Dim TreeList(Fnode.Nodes.Count - 1) As TreeNode
            Dim jNum As Integer
            Dim kNum As Integer
            For jNum = 0 To Fnode.Nodes.Count - 1
                TreeList(jNum) = Fnode.Nodes(jNum)
            Next
            TreeView_Contents.Nodes.AddRange(TreeList)
            '载入索引
            jNum = -1
            ' jNum starts at -1 and comes back as the index of the last entry, so the loop adds
            ' one numbered row per indexed file, in sorted order.
            LoadF(ApplicationPath & "Help\", jNum)
            For kNum = 0 To jNum
                ListView_Index.Items.Add((kNum + 1).ToString)
                ListView_Index.Items(kNum).SubItems.Add(IndexName(2, kNum))
            Next
        End If
        ApplicationPath = ApplicationPath & "Help\"
    End Sub

    ''' <summary>
    ''' Adds every file without a dot in its name under f, subfolders included, to IndexName, and
    ''' keeps the table sorted by lowercase name with an insertion step. i is the index of the last
    ''' filled column, shared through ByRef across the recursion.
    ''' </summary>
    Private Sub LoadF(ByVal f As String, ByRef i As Integer)
        Dim FilePath As String
        Dim FileInfo As System.IO.FileInfo
        For Each FilePath In My.Computer.FileSystem.GetFiles(f)
            FileInfo = My.Computer.FileSystem.GetFileInfo(FilePath)
            If FileInfo.Name.IndexOf(".") = -1 Then
                Dim Name As String = FileInfo.Name.ToLower
                Dim jNum As Integer = i
                i = i + 1
                ' Grows the table 100 columns at a time. ReDim Preserve can only resize the last
                ' dimension, which is the one holding entries.
                If i > IndexN Then
                    IndexN = IndexN + 100
                    ReDim Preserve IndexName(2, IndexN)
                End If
                ' The new entry is written after the last one, then swapped backwards past every
                ' larger name. With alpha and delta stored, beta lands at 2, swaps with delta and
                ' stops at alpha, giving alpha, beta, delta. The comparison follows the project's
                ' Option Compare setting.
                IndexName(0, i) = Name
                IndexName(1, i) = FilePath
                IndexName(2, i) = FileInfo.Name
                Dim S As String
                While jNum >= 0
                    If Name >= IndexName(0, jNum) Then
                        Exit While
                    End If
                    S = IndexName(0, jNum)
                    IndexName(0, jNum) = IndexName(0, jNum + 1)
                    IndexName(0, jNum + 1) = S
                    S = IndexName(1, jNum)
                    IndexName(1, jNum) = IndexName(1, jNum + 1)
                    IndexName(1, jNum + 1) = S
                    S = IndexName(2, jNum)
                    IndexName(2, jNum) = IndexName(2, jNum + 1)
                    IndexName(2, jNum + 1) = S
                    jNum = jNum - 1
                End While
            End If
        Next
        ' Subfolders are scanned after the files of f, but the insertion keeps a single global
        ' order.
        For Each FilePath In My.Computer.FileSystem.GetDirectories(f)
            LoadF(FilePath, i)
        Next
    End Sub

    ''' <summary>
    ''' Builds child nodes of Fnode from a flattened help.info fragment. Each top-level group
    ''' name:file[...] becomes a node whose body is parsed recursively. What is left after removing
    ''' the groups is a comma-separated list of leaf name:file items. The part after the colon
    ''' becomes ToolTipText, which later serves as the page path relative to the help folder.
    ''' </summary>
    Private Sub CallRun(ByRef Fnode As TreeNode, ByRef s0 As String)
        Dim CharNum(0) As String
        Dim regGroup(0) As String
        Dim FNode0 As TreeNode
        Dim jNum As Integer
        Dim Num As Integer
        Dim S As String
        For Each Match As System.Text.RegularExpressions.Match In reg.Matches(s0)
            S = Match.Value
            jNum = S.IndexOf("[")
            ' The header is split at colons. A tooltip is set only when there is exactly one
            ' colon, so an entry with no file part, or with extra colons, gets none.
            regGroup = Mid(S, 1, jNum).Split(":"c)
            FNode0 = New TreeNode
            FNode0.Text = regGroup(0)
            If regGroup.Length = 2 Then
                FNode0.ToolTipText = regGroup(1)
            End If
            ' The body lies between [ and the final ]. With [ at 0-based index j, it starts at
            ' 1-based position j + 2 and has S.Length - (j + 2) characters; for A:a[B], that is
            ' Mid(S, 5, 1) = B.
            jNum = jNum + 2
            CallRun(FNode0, Mid(S, jNum, S.Length - jNum))
            Fnode.Nodes.Add(FNode0)
        Next
        ' Removing all groups leaves this level's leaves. A trailing comma is dropped so Split
        ' gives no empty last item, and any other empty names are skipped below.
        S = reg.Replace(s0, "")
        If S.EndsWith(",") Then
            S = Mid(S, 1, S.Length - 1)
        End If
        CharNum = S.Split(","c)
        Num = CharNum.Length - 1
        For jNum = 0 To Num
            regGroup = CharNum(jNum).Split(":"c)
            If regGroup(0) <> "" Then
                FNode0 = New TreeNode
                FNode0.Text = regGroup(0)
                If regGroup.Length = 2 Then
                    FNode0.ToolTipText = regGroup(1)
                End If
                Fnode.Nodes.Add(FNode0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Settings are saved before closing, so they reflect the final size and font.
    ''' </summary>
    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        CloseOpen(True)
        Me.Close()
    End Sub

    Private Sub Button_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Hides the form to the notification area; NotifyIcon1_MouseClick brings it back.
    ''' </summary>
    Private Sub Button_topan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_topan.Click
        Me.Hide()
        NotifyIcon1.Visible = True
    End Sub

    ''' <summary>
    ''' After default handling, a WM_NCHITTEST answer of client area is changed to caption. Pressing
    ''' and dragging on the form's own surface then moves the window as a title bar would.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        MyBase.WndProc(m)
        '  WM_NCHITTEST       132
        ' HTBORDER           18
        ' HTCAPTION	          2		Win32.HTCAPTION
        ' HTCLIENT           1
        ' HTNOWHERE          0
        ' 0x84
        If (m.Msg = 132 And m.Result = CType(1, IntPtr)) Then
            m.Result = CType(2, IntPtr)
        End If

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        SplitContainer1.Refresh()
    End Sub

    ''' <summary>
    ''' Depth-first search for the node whose lowercased ToolTipText equals s; callers pass s
    ''' lowercased. f is late-bound, so a TreeView or a TreeNode can be the starting point through
    ''' its Nodes property. On a hit, IsOpen is cleared before selecting, so the page that
    ''' AfterSelect loads is not handled again by WebBrowser_Obj_Navigated.
    ''' </summary>
    Private Function FindNode(ByRef f As Object, ByRef s As String) As Boolean
        For Each f0 As System.Windows.Forms.TreeNode In f.Nodes
            If f0.ToolTipText.ToLower = s Then
                IsOpen = False
                Application.DoEvents()
                TreeView_Contents.SelectedNode = f0
                f0.EnsureVisible()
                Return True
            End If
            If FindNode(f0, s) Then 'True then exit for
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Looks for the index entry whose full path ends with s, scanning from the last entry, so
    ''' among paths sharing the suffix, the one latest in sort order wins. Switching to the index
    ''' tab and selecting the row runs ListView_Index_SelectedIndexChanged, which loads the page.
    ''' Row and IndexName column indexes agree because LoadInfo added the rows in table order.
    ''' </summary>
    Private Function FindIndex(ByRef s As String) As Boolean
        Dim jNum As Integer = ListView_Index.Items.Count
        While jNum > 0
            jNum -= 1
            If IndexName(1, jNum).ToLower.EndsWith(s) Then
                TabControl1.SelectedIndex = 1
                Application.DoEvents()
                If ListView_Index.SelectedItems.Count <> 0 Then
                    ListView_Index.SelectedItems(0).Selected = False
                End If
                ListView_Index.Items(jNum).Selected = True
                ListView_Index.Items(jNum).EnsureVisible()
                IsOpen = False
                Return True
            End If
        End While
        Return False
    End Function

    ''' <summary>
    ''' Opens SetText at start-up. It is tried first as a contents entry and then as an index entry,
    ''' where the selection handlers load and record the page. Failing both, it is tried as a file
    ''' under the help folder, which is loaded and recorded here.
    ''' </summary>
    Private Sub LoadShow()
        If SetText <> "" Then
            '先在目录中查找，然后在索引中查找，最后查看文件是否存在
            If FindNode(TreeView_Contents, SetText.ToLower) = False Then
                If FindIndex(SetText.ToLower) = False Then
                    SetText = ApplicationPath & SetText
                    If My.Computer.FileSystem.FileExists(SetText) Then
                        Code = My.Computer.FileSystem.ReadAllText(SetText, System.Text.Encoding.Default)
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        Code = ""
                        ' Form1_Load calls this with PageCurrentIndex at -1, so the first entry
                        ' goes to slot 0 without growing PageLink.
                        PageCurrentIndex = PageCurrentIndex + 1
                        PageLink(PageCurrentIndex) = SetText
                        PageSum = PageCurrentIndex
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Start-up order matters. FontColor is set before LoadInfo, and CloseOpen(False) may replace
    ''' it. LoadInfo sets ApplicationPath, which CloseOpen needs to find Set.ini. The colours,
    ''' PageCurrentIndex and SearchIndex must be ready before LoadShow can render a page.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '按钮字体
        Button_Down.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Button_Down.Font.Size)
        Button_Up.Font = Button_Down.Font
        Button1.Font = Button_Down.Font
        Button2.Font = Button1.Font
        '设置容器与内容相同的字体
        TabControl1.Font = New Font(Button1.Font.FontFamily, TabControl1.Font.Size)
        ListView_Index.Font = New Font(Button1.Font.FontFamily, ListView_Index.Font.Size)
        TreeView_Contents.Font = ListView_Index.Font
        ListView_Search.Font = ListView_Index.Font
        CheckBox_Reg.Font = ListView_Index.Font
        CheckBox_Search2.Font = ListView_Index.Font
        TextBox_Index.Font = ListView_Index.Font

        FontColor = TreeView_Contents.Font
        LoadInfo()
        CloseOpen(False)
        WebBrowser_Obj.DocumentText = "" '其实是显示空白页
        '初始化颜色4
        color4(0) = "#009900"
        color4(1) = "#ee2200"
        color4(2) = "#aa00bb"
        color4(3) = "#222299"
        PageCurrentIndex = -1 '初始化为-1
        ' One slot per index entry, the most a search can return.
        ReDim SearchIndex(ListView_Index.Items.Count - 1)
        LoadShow()
    End Sub

    ''' <summary>
    ''' Loads the page whose relative path is the selected node's ToolTipText; a node without one,
    ''' or with a missing file, shows an empty page. Reselecting the page that is already current
    ''' and shown returns early without touching history. That early return lets back, forward and
    ''' FindNew select the matching node without adding entries.
    ''' </summary>
    Private Sub TreeView_Contents_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView_Contents.AfterSelect
        '用户单击树形菜单时，定位相应文件
        If TreeView_Contents.SelectedNode.ToolTipText <> "" Then
            Dim Path As String = ApplicationPath & TreeView_Contents.SelectedNode.ToolTipText
            If My.Computer.FileSystem.FileExists(Path) Then
                If PageCurrentIndex <> -1 Then
                    If PageLink(PageCurrentIndex) = Path And (WebBrowser_Obj.DocumentText <> "") Then
                        '如果文件重复显示，则无需再次读取
                        Exit Sub
                    End If
                End If
                Code = My.Computer.FileSystem.ReadAllText(Path, System.Text.Encoding.Default)
                '设置前景色
                Colorful()
                '保存页面
                If PageCurrentIndex + 1 = PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex = PageCurrentIndex + 1
                PageLink(PageCurrentIndex) = Path
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
        Else
            Code = ""
        End If
        WebBrowser_Obj.DocumentText = Code
        Code = ""
    End Sub

    ''' <summary>
    ''' Same loading and history steps as the tree handler, for an index row; the row index is the
    ''' IndexName column.
    ''' </summary>
    Private Sub ListView_Index_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_Index.SelectedIndexChanged
        If ListView_Index.SelectedItems.Count > 0 Then
            Dim f As String = IndexName(1, ListView_Index.SelectedItems(0).Index)
            If My.Computer.FileSystem.FileExists(f) Then
                If PageCurrentIndex <> -1 Then
                    If PageLink(PageCurrentIndex) = f Then
                        '如果文件重复显示，则无需再次读取
                        Exit Sub
                    End If
                End If
                Code = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.Default)
                '设置前景色
                Colorful()
                '保存页面
                If PageCurrentIndex + 1 = PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex = PageCurrentIndex + 1
                PageLink(PageCurrentIndex) = f
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
            WebBrowser_Obj.DocumentText = Code
            Code = ""
        End If
    End Sub

    ''' <summary>
    ''' Handles navigation started by clicking a link in a rendered page. While IsOpen is False, the
    ''' event comes from a page the code set itself and is ignored.
    ''' </summary>
    Private Sub WebBrowser_Obj_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser_Obj.Navigated
        If IsOpen Then
            IsOpen = False
            OpenSum = 0
            Dim S As String = e.Url.ToString.ToLower
            If S = "blank" Then
                IsOpen = True
                Exit Sub
            End If
            ' Strips a leading about: (six characters), so about:basics becomes basics. The rest
            ' is then treated as a web address, an .htm or .html file, or a help page path.
            If S.StartsWith("about:") Then
                S = Mid(S, 7, S.Length - 6)
            End If
            ' A web address is navigated to in the browser and recorded. The TempNew block is also
            ' reached by GoTo from the two branches below, to record a page without repeating the
            ' current entry.
            If S.StartsWith("http") Or S.StartsWith("www.") Then
                WebBrowser_Obj.Navigate(S)
TempNew:        If PageCurrentIndex <> -1 Then
                    If PageLink(PageCurrentIndex) = S Then
                        '如果文件重复显示，则无需再次读取
                        Exit Sub
                    End If
                End If
                If PageCurrentIndex + 1 = PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex = PageCurrentIndex + 1
                PageLink(PageCurrentIndex) = S
                PageSum = PageCurrentIndex
            Else
                ' An HTML link is resolved against FormNumber.ApplicationDirectoryName. If that
                ' file exists, it is handed to xdg-open and the current history page is rendered
                ' again in the browser. Otherwise the browser navigates to the link and the link
                ' is recorded.
                If S.EndsWith(".html") Or S.EndsWith(".htm") Then
                    Dim Path As String = FormNumber.ApplicationDirectoryName & S
                    If My.Computer.FileSystem.FileExists(Path) Then
                        Process.Start("xdg-open", """" & Path & """")
                        Code = My.Computer.FileSystem.ReadAllText(PageLink(PageCurrentIndex), System.Text.Encoding.Default)
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        WebBrowser_Obj.Refresh()
                        Code = ""
                    Else
                        WebBrowser_Obj.Navigate(S)
                        GoTo TempNew
                    End If
                Else
                    ' Any other link is taken as a help page path, and FindNew first tries to
                    ' select it in the current tab.
                    Dim jNum As Integer = PageCurrentIndex
                    FindNew(S) '不一定找得到
                    ' The selection handler has already loaded and recorded the page.
                    If PageCurrentIndex <> jNum Then
                        Exit Sub
                    End If
                    ' Otherwise the path is read under the help folder, rendered, and recorded
                    ' through TempNew with its full path, the same form the list handlers store.
                    S = ApplicationPath & S
                    If My.Computer.FileSystem.FileExists(S) Then
                        Code = My.Computer.FileSystem.ReadAllText(S, System.Text.Encoding.Default)
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        WebBrowser_Obj.Refresh()
                        Code = ""
                        GoTo TempNew
                    End If
                    ' Nothing was opened, so link handling is re-armed for the next click.
                    IsOpen = True
                End If
            End If
        End If
    End Sub

    '在当前选项卡中定位与页面对应的项
    Private Sub FindNew(ByRef s As String)
        ' Selects the entry for the lowercase relative path s in the tab that is showing. Tab 0
        ' searches the contents tree and tab 1 the index. Any other tab searches the results list:
        ' each row maps to a file through SearchIndex, and rows are matched by path suffix from
        ' the last one. Selecting an item runs its selection handler, which skips reloading when
        ' that page is already current.
        Dim JNum As Integer
        If TabControl1.SelectedIndex = 0 Then
            If FindNode(TreeView_Contents, s) Then
                Exit Sub
            End If
        ElseIf TabControl1.SelectedIndex = 1 Then
            If FindIndex(s) Then
                Exit Sub
            End If
        Else
            JNum = ListView_Search.Items.Count
            While JNum > 0
                JNum -= 1
                If IndexName(1, SearchIndex(JNum)).ToLower.EndsWith(s) Then
                    If ListView_Search.SelectedItems.Count <> 0 Then
                        ListView_Search.SelectedItems(0).Selected = False
                    End If
                    Application.DoEvents()
                    ListView_Search.Items(JNum).Selected = True
                    ListView_Search.Items(JNum).EnsureVisible()
                    Exit Sub
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Blocks new browser windows and re-arms link handling.
    ''' </summary>
    Private Sub WebBrowser_Obj_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser_Obj.NewWindow
        e.Cancel = True
        IsOpen = True
    End Sub

    '下载完成
    Private Sub WebBrowser_Obj_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser_Obj.DocumentCompleted
        ' Each completion re-arms link handling, adds to OpenSum and calls Stop on the browser.
        IsOpen = True
        OpenSum = OpenSum + 1
        WebBrowser_Obj.Stop()
        ' On a second completion before Navigated resets the counter, and only if the current
        ' entry is a web address: the address goes to xdg-open with errors ignored, and history
        ' steps back one entry. A local file there is re-rendered and reselected through FindNew;
        ' a web address is navigated to again with link handling off.
        If OpenSum > 1 Then
            OpenSum = 0
            Dim S As String = PageLink(PageCurrentIndex)
            If S.StartsWith("http") Or S.StartsWith("www") Then
                Try '要以默认浏览器打开
                    Process.Start("xdg-open", """" & PageLink(PageCurrentIndex) & """")
                Catch ex As Exception
                End Try
                If PageCurrentIndex > 0 Then
                    PageSum = PageSum - 1
                    PageCurrentIndex = PageCurrentIndex - 1
                    S = PageLink(PageCurrentIndex)
                    If My.Computer.FileSystem.FileExists(S) Then
                        Code = My.Computer.FileSystem.ReadAllText(S, System.Text.Encoding.Default)
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        Code = ""
                        ' Turns the full path into the lowercase path relative to ApplicationPath,
                        ' as tooltips and index suffixes use. With ApplicationPath of length L,
                        ' Mid starts at L + 1 and keeps the last S.Length - L characters, so
                        ' ...\Help\sub\a gives sub\a.
                        S = Mid(S, ApplicationPath.Length + 1, S.Length - ApplicationPath.Length).ToLower
                        FindNew(S)
                    Else
                        If S.ToLower.StartsWith("www") Or S.ToLower.StartsWith("http") Then
                            IsOpen = False
                            WebBrowser_Obj.Navigate(S)
                        End If
                    End If
                End If
            End If
            OpenSum = 0
        End If
    End Sub

    ''' <summary>
    ''' Back: lowers the current index and shows that entry without changing history. FindNew then
    ''' selects its list item, whose handler returns early because that page is already current.
    ''' </summary>
    Private Sub Button_Up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Up.Click
        If PageCurrentIndex > 0 Then
            PageCurrentIndex = PageCurrentIndex - 1
            Dim S As String = PageLink(PageCurrentIndex)
            If My.Computer.FileSystem.FileExists(S) Then
                Code = My.Computer.FileSystem.ReadAllText(S, System.Text.Encoding.Default)
                Colorful()
                WebBrowser_Obj.DocumentText = Code
                Code = ""
                S = Mid(S, ApplicationPath.Length + 1, S.Length - ApplicationPath.Length).ToLower
                FindNew(S)
            Else
                If S.ToLower.StartsWith("www") Or S.ToLower.StartsWith("http") Then
                    IsOpen = False
                    WebBrowser_Obj.Navigate(S)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forward: moves up as far as PageSum, the last entry recorded; otherwise works like
    ''' Button_Up_Click.
    ''' </summary>
    Private Sub Button_Down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Down.Click
        If PageCurrentIndex < PageSum And PageCurrentIndex >= 0 Then
            PageCurrentIndex = PageCurrentIndex + 1
            Dim S As String = PageLink(PageCurrentIndex)
            If My.Computer.FileSystem.FileExists(S) Then
                Code = My.Computer.FileSystem.ReadAllText(S, System.Text.Encoding.Default)
                Colorful()
                WebBrowser_Obj.DocumentText = Code
                Code = ""
                S = Mid(S, ApplicationPath.Length + 1, S.Length - ApplicationPath.Length).ToLower
                FindNew(S)
            Else
                If S.ToLower.StartsWith("www") Or S.ToLower.StartsWith("http") Then
                    IsOpen = False
                    WebBrowser_Obj.Navigate(S)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a font change, the current page is re-rendered. The index is raised by one so
    ''' Button_Up_Click steps back onto the same entry: 3 becomes 4, then 3 again, reloading
    ''' PageLink(3) with the new font.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fd As New FontDialog
        fd.Font = FontColor
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FontColor = fd.Font
            If PageCurrentIndex <> -1 Then
                PageCurrentIndex = PageCurrentIndex + 1
                Button_Up_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub Button_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Search.Click
        Dim S As String = ComboBox_Search.Text
        ' Rejects a search made only of spaces, but the text is then searched as typed.
        S = S.Replace(" ", "")
        If S = "" Then
            MessageBox.Show("本程序不对空字符串进行搜索")
            Exit Sub
        End If
        '搜索字符串加入可选择的集合
        S = ComboBox_Search.Text
        ' Adds the text to the dropdown unless it is already there. A hit sets jNum to 1, so that
        ' a match at item 0, which would leave jNum at 0, is not taken for no match.
        Dim jNum As Integer = ComboBox_Search.Items.Count
        While jNum > 0
            jNum -= 1
            If ComboBox_Search.Items(jNum) = S Then
                jNum = 1
                Exit While
            End If
        End While
        If jNum < 1 Then
            ComboBox_Search.Items.Add(S)
        End If
        ' Search2 narrows the previous results; Search scans the whole index.
        If CheckBox_Search2.Checked Then
            Search2(S)
        Else
            Search(S)
        End If
    End Sub

    ''' <summary>
    ''' Keeps only those previous results whose text, with tag-like spans removed by RegS, matches
    ''' the new pattern. Results are compacted in place in SearchIndex. The write position SearchNum
    ''' never passes the read position jNum, and each slot is read before it can be overwritten.
    ''' </summary>
    Private Sub Search2(ByVal s As String)
        '在上次的搜索结果中搜索
        Dim Num As Integer = ListView_Search.Items.Count - 1
        Dim SearchNum As Integer = -1 '载入按钮的数量
        ListView_Search.Items.Clear()
        ' Without the regex box, only case-insensitivity is added. The text is still parsed as a
        ' pattern, and one that fails to compile ends the search with a message.
        If CheckBox_Reg.Checked = False Then
            s = "(?i)" & s
        End If
        Try
            Reg_Search = New System.Text.RegularExpressions.Regex(s) '如果出错将不能搜索
        Catch ex As Exception
            MessageBox.Show("本程序不支持此字符串的搜索")
            Exit Sub
        End Try
        For jNum As Integer = 0 To Num
            s = IndexName(1, SearchIndex(jNum))
            s = My.Computer.FileSystem.ReadAllText(s, System.Text.Encoding.Default)
            s = RegS.Replace(s, "")
            If Reg_Search.IsMatch(s) Then
                SearchNum = SearchNum + 1
                SearchIndex(SearchNum) = SearchIndex(jNum)
                ListView_Search.Items.Add((SearchNum + 1).ToString)
                ListView_Search.Items(SearchNum).SubItems.Add(IndexName(2, SearchIndex(jNum)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans every indexed file, with tag-like spans removed, and lists those the pattern matches.
    ''' SearchIndex records each hit's IndexName column so result rows map back to files.
    ''' </summary>
    Private Sub Search(ByVal s As String)
        '顺次搜索
        Dim Num As Integer = ListView_Index.Items.Count - 1
        Dim SearchNum As Integer = -1 '载入按钮的数量
        ListView_Search.Items.Clear()
        If CheckBox_Reg.Checked = False Then
            s = "(?i)" & s
        End If
        Try
            Reg_Search = New System.Text.RegularExpressions.Regex(s) '如果出错将不能搜索
        Catch ex As Exception
            MessageBox.Show("本程序不支持此字符串的搜索")
            Exit Sub
        End Try
        For jNum As Integer = 0 To Num
            s = My.Computer.FileSystem.ReadAllText(IndexName(1, jNum), System.Text.Encoding.Default)
            s = RegS.Replace(s, "")
            If Reg_Search.IsMatch(s) Then
                SearchNum = SearchNum + 1
                SearchIndex(SearchNum) = jNum
                ListView_Search.Items.Add((SearchNum + 1).ToString)
                ListView_Search.Items(SearchNum).SubItems.Add(IndexName(2, jNum))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads a search result like the other list handlers, but with IsSearch set during Colorful so
    ''' Reg_Search hits are highlighted. IsSearch is cleared right after, so other pages render
    ''' without highlighting.
    ''' </summary>
    Private Sub ListView_Search_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_Search.SelectedIndexChanged
        If ListView_Search.SelectedItems.Count > 0 Then
            Dim f As String = IndexName(1, SearchIndex(ListView_Search.SelectedItems(0).Index))
            If My.Computer.FileSystem.FileExists(f) Then
                If PageCurrentIndex <> -1 Then
                    If PageLink(PageCurrentIndex) = f Then
                        '如果文件重复显示，则无需再次读取
                        Exit Sub
                    End If
                End If
                Code = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.Default)
                '设置前景色
                IsSearch = True
                Colorful()
                IsSearch = False
                '保存页面
                If PageCurrentIndex + 1 >= PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex = PageCurrentIndex + 1
                PageLink(PageCurrentIndex) = f
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
            WebBrowser_Obj.DocumentText = Code
            Code = ""
        End If
    End Sub

    ''' <summary>
    ''' Picks a resize mode when the mouse enters the left panel: within 6 pixels of its left edge,
    ''' horizontal; within 6 pixels of its bottom, vertical. It also records the starting mouse
    ''' coordinate and form bounds for SplitContainer1_Panel1_MouseMove.
    ''' </summary>
    Private Sub SplitContainer1_Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.Panel1.MouseEnter
        ' p is the screen position of the panel's bottom-left corner.
        Dim p As Point = SplitContainer1.Panel1.PointToScreen(New Point(0, SplitContainer1.Panel1.Height))
        If System.Windows.Forms.Control.MousePosition.X <= p.X + 6 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeWE
            H_x0 = Me.Left
            H_x = System.Windows.Forms.Control.MousePosition.X
            H_w = Me.Width
        ElseIf System.Windows.Forms.Control.MousePosition.Y >= p.Y - 6 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeNS
            H_x0 = Me.Top
            H_x = System.Windows.Forms.Control.MousePosition.Y
            H_w = Me.Height
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub SplitContainer1_Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.Panel2.MouseLeave, SplitContainer1.Panel1.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Dragging the left edge keeps the right edge fixed: Left moves by the mouse delta and Width
    ''' shrinks by it. For example, with start X 100, Left 50 and Width 800, moving to X 90 gives J
    ''' = -10, Left 40 and Width 810. Dragging the bottom changes only Height.
    ''' </summary>
    Private Sub SplitContainer1_Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitContainer1.Panel1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then '判断按了哪个键
            Dim J As Integer
            If Me.Cursor = System.Windows.Forms.Cursors.SizeWE Then
                J = Control.MousePosition.X - H_x
                Me.Left = H_x0 + J
                Me.Width = H_w - J
                Application.DoEvents()
            ElseIf Me.Cursor = System.Windows.Forms.Cursors.SizeNS Then
                J = Control.MousePosition.Y - H_x
                Me.Height = H_w + J
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the left panel, for the right edge and bottom; p is the panel's bottom-right corner.
    ''' </summary>
    Private Sub SplitContainer1_Panel2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.Panel2.MouseEnter
        Dim p As Point = SplitContainer1.Panel2.PointToScreen(New Point(SplitContainer1.Panel2.Width, SplitContainer1.Panel2.Height))
        If System.Windows.Forms.Control.MousePosition.X >= p.X - 6 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeWE
            H_x0 = Me.Left
            H_x = System.Windows.Forms.Control.MousePosition.X
            H_w = Me.Width
        ElseIf System.Windows.Forms.Control.MousePosition.Y >= p.Y - 6 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeNS
            H_x0 = Me.Top
            H_x = System.Windows.Forms.Control.MousePosition.Y
            H_w = Me.Height
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Dragging the right edge changes only Width, so the left edge stays where it is.
    ''' </summary>
    Private Sub SplitContainer1_Panel2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitContainer1.Panel2.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then '判断按了哪个键
            Dim J As Integer
            If Me.Cursor = System.Windows.Forms.Cursors.SizeWE Then
                J = Control.MousePosition.X - H_x
                Me.Width = H_w + J
                Application.DoEvents()
            ElseIf Me.Cursor = System.Windows.Forms.Cursors.SizeNS Then
                J = Control.MousePosition.Y - H_x
                Me.Height = H_w + J
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the form hidden by Button_topan_Click.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        '显示主窗体
        Me.Show()
        NotifyIcon1.Visible = False
    End Sub

    ''' <summary>
    ''' Draws the selected node with a dark khaki background; other nodes use default drawing.
    ''' </summary>
    Private Sub TreeView_Contents_DrawNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeView_Contents.DrawNode
        If e.Node.IsSelected Then
            e.Graphics.FillRectangle(Brushes.DarkKhaki, e.Bounds)
            e.Graphics.DrawString(e.Node.Text, TreeView_Contents.Font, Brushes.Black, e.Bounds.Location)
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Selects the first index row whose lowercase name starts with the typed text, spaces removed.
    ''' Since IndexName is sorted, that is the alphabetically first match, and selecting it loads
    ''' the page through ListView_Index_SelectedIndexChanged.
    ''' </summary>
    Private Sub TextBox_Index_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Index.TextChanged
        Dim S As String = TextBox_Index.Text.Replace(" ", "").ToLower
        If S <> "" Then
            For jNum As Integer = 0 To ListView_Index.Items.Count - 1
                If IndexName(0, jNum).StartsWith(S) Then
                    If ListView_Index.SelectedItems.Count <> 0 Then
                        ListView_Index.SelectedItems(0).Selected = False
                    End If
                    Application.DoEvents()
                    ListView_Index.Items(jNum).Selected = True
                    ListView_Index.Items(jNum).EnsureVisible()
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared by both lists: selected rows get a dark khaki background.
    ''' </summary>
    Private Sub ListView_Index_DrawSubItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListView_Index.DrawSubItem, ListView_Search.DrawSubItem
        If e.Item.Selected Then
            e.Graphics.FillRectangle(Brushes.DarkKhaki, e.Bounds) '加前景色
            e.DrawText()
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys pressed in the browser move the selection in the active tab, and the selection
    ''' handlers load the newly selected page. Left and Up go backwards, Right and Down go forwards,
    ''' and both wrap around.
    ''' </summary>
    Private Sub WebBrowser_Obj_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebBrowser_Obj.PreviewKeyDown
        '树形菜单
        If e.KeyValue = Keys.Left Or e.KeyValue = Keys.Up Then
            If TabControl1.SelectedIndex = 0 Then
                If TreeView_Contents.Nodes.Count <> 0 Then
                    Dim MNode As System.Windows.Forms.TreeNode
                    Dim LNum As Integer
                    Application.DoEvents()
                    If TreeView_Contents.SelectedNode Is Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                    Else
                        If Not TreeView_Contents.SelectedNode.PrevNode Is Nothing Then
                            TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.PrevNode '前移一个同级树节点，
                        ElseIf TreeView_Contents.SelectedNode.Level <> 0 Then
                            TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.Parent
                        Else
                            LNum = TreeView_Contents.Nodes.Count - 1 '移到最低层的同级节点
                            MNode = TreeView_Contents.Nodes(LNum) '最后的同级节点
                            LNum = MNode.Nodes.Count
                            While LNum <> 0
                                MNode = MNode.Nodes(LNum - 1)
                                LNum = MNode.Nodes.Count
                            End While
                            TreeView_Contents.SelectedNode = MNode
                        End If
                    End If
                    TreeView_Contents.SelectedNode.EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 2 Then
                If ListView_Search.SelectedItems.Count = 0 Then
                    If ListView_Search.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Search.Items(0).Selected = True
                        ListView_Search.Items(0).EnsureVisible()
                    End If
                Else
                    Dim jNum As Integer = ListView_Search.SelectedItems(0).Index
                    ListView_Search.SelectedItems(0).Selected = False '取消选择，便于颜色设置
                    Application.DoEvents()
                    ' Moving up from the first row wraps to the last one.
                    If jNum = 0 Then
                        jNum = ListView_Search.Items.Count - 1
                    Else
                        jNum = jNum - 1
                    End If
                    ListView_Search.Items(jNum).Selected = True
                    ListView_Search.Items(jNum).EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 1 Then '索引
                If ListView_Index.SelectedItems.Count = 0 Then
                    If ListView_Index.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Index.Items(0).Selected = True
                        ListView_Index.Items(0).EnsureVisible()
                    End If
                Else
                    Dim jNum As Integer = ListView_Index.SelectedItems(0).Index
                    ListView_Index.SelectedItems(0).Selected = False '取消选择，便于颜色设置
                    Application.DoEvents()
                    If jNum = 0 Then
                        jNum = ListView_Index.Items.Count - 1
                    Else
                        jNum = jNum - 1
                    End If
                    ListView_Index.Items(jNum).Selected = True
                    ListView_Index.Items(jNum).EnsureVisible()
                End If
            End If
        ElseIf e.KeyValue = Keys.Right Or e.KeyValue = Keys.Down Then
            If TabControl1.SelectedIndex = 0 Then
                If TreeView_Contents.Nodes.Count <> 0 Then
                    Dim MNode As System.Windows.Forms.TreeNode
                    Application.DoEvents()
                    If TreeView_Contents.SelectedNode Is Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                    Else
                        ' Forward order is depth-first: first child, else next sibling, else the
                        ' next sibling of the nearest ancestor that has one. If the climb reaches
                        ' a top-level node with no next sibling, selection wraps to the first
                        ' top-level node.
                        If TreeView_Contents.SelectedNode.Nodes.Count <> 0 Then '有下级子节点
                            TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.Nodes(0)
                        ElseIf Not TreeView_Contents.SelectedNode.NextNode Is Nothing Then
                            TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.NextNode '后移一个同级树节点
                        Else
                            MNode = TreeView_Contents.SelectedNode '移到最高层同级节点的下一个同级节点
                            While MNode.Level <> 0
                                MNode = MNode.Parent
                                If Not MNode.NextNode Is Nothing Then
                                    TreeView_Contents.SelectedNode = MNode.NextNode
                                    Exit While
                                End If
                            End While
                            If MNode.NextNode Is Nothing Then
                                TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                            End If
                        End If
                    End If
                    TreeView_Contents.SelectedNode.EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 2 Then
                If ListView_Search.SelectedItems.Count = 0 Then
                    If ListView_Search.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Search.Items(0).Selected = True
                        ListView_Search.Items(0).EnsureVisible()
                    End If
                Else
                    Dim jNum As Integer = ListView_Search.SelectedItems(0).Index
                    ListView_Search.SelectedItems(0).Selected = False '取消选择，便于颜色设置
                    Application.DoEvents()
                    ' Moving down from the last row wraps to the first one.
                    If jNum = ListView_Search.Items.Count - 1 Then
                        jNum = 0
                    Else
                        jNum = jNum + 1
                    End If
                    ListView_Search.Items(jNum).Selected = True
                    ListView_Search.Items(jNum).EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 1 Then '索引
                If ListView_Index.SelectedItems.Count = 0 Then
                    If ListView_Index.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Index.Items(0).Selected = True
                        ListView_Index.Items(0).EnsureVisible()
                    End If
                Else
                    Dim jNum As Integer = ListView_Index.SelectedItems(0).Index
                    ListView_Index.SelectedItems(0).Selected = False '取消选择，便于颜色设置
                    Application.DoEvents()
                    If jNum = ListView_Index.Items.Count - 1 Then
                        jNum = 0
                    Else
                        jNum = jNum + 1
                    End If
                    ListView_Index.Items(jNum).Selected = True
                    ListView_Index.Items(jNum).EnsureVisible()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a fixed web address with xdg-open.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Process.Start("xdg-open", "http://blog.example/author/")
    End Sub

    ''' <summary>
    ''' Double-clicking an entry shows its file selected in Explorer, if the file exists; the index
    ''' and search lists do the same below.
    ''' </summary>
    Private Sub TreeView_Contents_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView_Contents.DoubleClick
        If Not TreeView_Contents.SelectedNode Is Nothing Then
            Dim S As String = ApplicationPath & TreeView_Contents.SelectedNode.ToolTipText
            If My.Computer.FileSystem.FileExists(S) Then
                GotoFileAndSelectFile(S)
            End If
        End If
    End Sub

    Private Sub ListView_Index_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_Index.DoubleClick
        If ListView_Index.SelectedItems.Count > 0 Then
            Dim S As String = IndexName(1, ListView_Index.SelectedItems(0).Index)
            If My.Computer.FileSystem.FileExists(S) Then
                GotoFileAndSelectFile(S)
            End If
        End If
    End Sub

    Private Sub ListView_Search_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_Search.DoubleClick
        If ListView_Search.SelectedItems.Count > 0 Then
            Dim S As String = IndexName(1, SearchIndex(ListView_Search.SelectedItems(0).Index))
            If My.Computer.FileSystem.FileExists(S) Then
                GotoFileAndSelectFile(S)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl-drag move: the form follows the cursor's offset from the position captured when Ctrl
    ''' went down. With Ctrl pressed at cursor (500, 300) and the form at (100, 100), moving the
    ''' cursor to (520, 310) puts the form at (120, 110).
    ''' </summary>
    Private Sub TreeView_Contents_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView_Contents.MouseMove, ListView_Index.MouseMove, TabPage3.MouseMove, ListView_Search.MouseMove
        If MouseLeftDown And CtrlDown Then
            Me.Left = MeLocation.X + System.Windows.Forms.Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + System.Windows.Forms.Cursor.Position.Y - MouseLocation.Y
        End If
    End Sub

    ''' <summary>
    ''' Ctrl down arms Ctrl-drag and captures the cursor and form positions; any other key disarms
    ''' it. The SizeAll cursor appears only when the mouse is also down.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, TreeView_Contents.KeyDown, ListView_Index.KeyDown, ListView_Search.KeyDown
        If e.KeyValue = Keys.ControlKey Then
            If MouseLeftDown Then
                Me.Cursor = System.Windows.Forms.Cursors.SizeAll
            End If
            CtrlDown = True
            MouseLocation = System.Windows.Forms.Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
        Else
            If CtrlDown And MouseLeftDown Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
            CtrlDown = False
        End If
    End Sub

    ''' <summary>
    ''' Releasing any key ends Ctrl-drag.
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp, TreeView_Contents.KeyUp, ListView_Index.KeyUp, ListView_Search.KeyUp
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        CtrlDown = False
    End Sub

    Private Sub Form1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        '防止卡住，前一个表达式拖动窗体时，产生卡死，
        '后一个表达式，Y轴移动后，轻轻滑动到X轴，不会产生Y轴相对左边为0的效果，将造成整个窗体高度将非常小
        MouseLeftDown = False
        CtrlDown = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Releasing the mouse ends the drag; the cursor is reset only if a drag was in progress.
    ''' </summary>
    Private Sub TreeView_Contents_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView_Contents.MouseUp, ListView_Index.MouseUp, ListView_Search.MouseUp, TabPage3.MouseUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        MouseLeftDown = False
    End Sub

    ''' <summary>
    ''' Any mouse button sets MouseLeftDown, since the button is not checked.
    ''' </summary>
    Private Sub TreeView_Contents_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView_Contents.MouseDown, ListView_Index.MouseDown, ListView_Search.MouseDown, TabPage3.MouseDown
        MouseLeftDown = True
        If CtrlDown Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeAll
        End If
    End Sub

    ''' <summary>
    ''' Enter in the search box runs the same search as the button.
    ''' </summary>
    Private Sub ComboBox_Search_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Search.KeyDown
        If e.KeyValue = Keys.Enter Then
            Button_Search_Click(Nothing, Nothing)
        End If
    End Sub
End Class
