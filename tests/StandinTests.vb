Imports System.Windows.Forms

''' <summary>
''' The program's calls to outside hosts, run through the program against the stand-ins in stubs/,
''' which append what they were asked to $STANDIN_LOG.
''' </summary>
Public Class StandinTests
    '每个测试一个新的记录文件
    Private Shared Function NewLog() As String
        Dim log As String = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("STANDIN_LOG", log)
        Return log
    End Function

    <Fact>
    Public Sub MatlabTakesTheVariablesThenEveryLineUntilOff()
        Dim log As String = NewLog()
        TypeMatrix("sdm=[1,2;3,4]")
        TypeMatrix("matlab(on)")
        Dim sent As String = IO.File.ReadAllText(log)
        Assert.Contains("Matlab.Application MinimizeCommandWindow", sent)
        Assert.Contains("Execute format long;", sent)
        Assert.Contains(vbCrLf & "sdm=[1 2 ;3 4 ];", sent)
        ' While on, a typed line goes to Execute (its answer is shown through DispContant).
        TypeMatrix("sdx=sdm*2")
        Assert.EndsWith("Matlab.Application Execute sdx=sdm*2" & vbLf, IO.File.ReadAllText(log))
        ' A second on sends nothing; off quits.
        TypeMatrix("matlab(on)")
        Assert.EndsWith("Execute sdx=sdm*2" & vbLf, IO.File.ReadAllText(log))
        TypeMatrix("matlab(off)")
        Assert.EndsWith("Execute sdx=sdm*2" & vbLf & "Matlab.Application Quit" & vbLf, IO.File.ReadAllText(log))
        ' Off: lines are the calculator's own again.
        Assert.Matches("3\.0+\s+5\.0+\s+7\.0+\s+9\.0+", TypeMatrix("sdy=sdm*2+1"))
        Assert.DoesNotContain("sdy=", IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub ShutdownTimeSetInTheOptionsClosesTheWindowAndAsksForShutdown()
        Dim log As String = NewLog()
        Dim states As New List(Of Boolean)
        Dim closed As Boolean
        ' A FormNumber of its own on its own UI thread, since Timer_Tick closes it.
        Dim t As New Threading.Thread(
            Sub()
                Dim f As FormNumber = plugin.My.MyProject.Forms.FormNumber
                Dim s As FormSet = plugin.My.MyProject.Forms.FormSet
                AddHandler f.Shown,
                    Sub()
                        s.Show()
                        s.CheckBox_CloseSystem.Checked = True
                        s.TextBox_CloseSystem.Text = "24:0:0"
                        states.Add(f.CloseTimer.Enabled)
                        Dim at As Date = Now.AddSeconds(2)
                        s.TextBox_CloseSystem.Text = at.Hour & ":" & at.Minute & ":" & at.Second
                        s.CheckBox_CloseSystem.Checked = False
                        states.Add(f.CloseTimer.Enabled)
                        s.CheckBox_CloseSystem.Checked = True
                        states.Add(f.CloseTimer.Enabled)
                        Assert.Equal(at.Hour & ":" & at.Minute & ":" & at.Second, f.CloseTime)
                    End Sub
                Application.Run(f)
                closed = f.IsDisposed
                s.Dispose()
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Assert.True(t.Join(20000))
        Assert.Equal({False, False, True}, states.ToArray())
        Assert.True(closed)
        Assert.Equal("shutdown.exe -s -t 0" & vbLf, IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub PluginMenuListsOnlyTheAssemblyPluginAndOpensIt()
        Dim f = Calculator()
        Dim items = OnUi(Function() f.Tool_Plugin.DropDownItems.Cast(Of ToolStripItem).ToArray())
        ' The Calculator folder also holds data files; only the plug-in gets an item.
        Assert.Equal({"添加……", "示例插件"}, items.Select(Function(x) x.Text).ToArray())
        Assert.EndsWith("SamplePlugin.dll", items(1).ToolTipText)
        OnUi(Function()
                 items(1).PerformClick()
                 Return True
             End Function)
        Dim w = OnUi(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Text = "示例插件"))
        Assert.NotNull(w)
        OnUi(Function()
                 w.Close()
                 Return True
             End Function)
    End Sub
End Class
