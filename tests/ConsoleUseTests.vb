Imports System.Windows.Forms

Public Class ConsoleUseTests
    <Fact>
    Public Sub MenuOpenLoadsTheSelectedFile()
        ' With an existing path selected, 打开 loads it without a dialog. 保存 always asks for a
        ' name, so it is not clicked; a dialog the wrong handler shows is closed so the run goes on.
        Dim f = Calculator(), path As String = IO.Path.Combine(IO.Path.GetTempPath, "fbopen.txt")
        IO.File.WriteAllText(path, "fbo=1" & vbLf & "loaded by open")
        Dim shut As New Timer With {.Interval = 3000}
        AddHandler shut.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form).Where(Function(w) w.Modal).ToArray(), Sub(w) w.Close())
        Dim text As String = OnUi(Function()
                                      shut.Start()
                                      f.RichTextBox_math1.Text = path
                                      f.RichTextBox_math1.SelectAll()
                                      f.ToolStripMenuItem18.PerformClick()
                                      shut.Dispose()
                                      Return f.RichTextBox_math1.Text
                                  End Function)
        IO.File.Delete(path)
        Assert.Matches("^fbo=1\r?\nloaded by open", text)
    End Sub

    <Fact>
    Public Sub SurfrotaWithoutStepCountTurnsInEightSteps()
        TypeMatrix("fbsx=[0 1 2]")
        TypeMatrix("fbsy=[1 1 1]")
        TypeMatrix("fbsz=[0 0 0]")
        TypeMatrix("surfrota(fbsx,fbsy,fbsz,90)")
        Assert.Equal(9, OnUi(Function() Calculator().Math1(Calculator().GetMathIndex("rota_y")).m))
        TypeMatrix("fbs0=[0 0 0]")
        TypeMatrix("surfrota(fbsy,fbs0,fbsx,6.28318530717959)")
        Assert.All(ValueOf("rota_x").Cast(Of Double)(), Sub(v) Assert.Equal(1.0, v))
    End Sub

    <Fact>
    Public Sub FillNumberGame4FindsAnswersThroughFractions()
        TypeMatrix("fbg=[3 3 8 8]")
        Assert.Equal("fbga = ""8/(3-(8/3))=24""", TypeMatrix("fbga=fillnumbergame4(fbg,24,0,5)"))
        TypeMatrix("fbg=[1 49 49]")
        Assert.Contains("1/49*49=1", TypeMatrix("fillnumbergame(fbg,1,0,9)"))
    End Sub

    <Fact>
    Public Sub KeypadBackspaceAndEnterActOnTheActiveConsole()
        Dim f = Calculator()
        Dim r() As String = OnUi(Function()
                                     f.Panel_Key.Show()
                                     f.RichTextBox_math1.Text = "fbk=2+33"
                                     f.RichTextBox_math1.SelectionStart = f.RichTextBox_math1.TextLength
                                     f.Button2.PerformClick()
                                     f.Button3.PerformClick()
                                     f.Button_Express.PerformClick()
                                     f.RichTextBox_express.Text = "2+3"
                                     f.RichTextBox_express.SelectionStart = f.RichTextBox_express.TextLength
                                     f.Button3.PerformClick()
                                     f.Button_Matrix.PerformClick()
                                     f.Panel_Key.Hide()
                                     Return {f.RichTextBox_math1.Text, f.RichTextBox_express.Text}
                                 End Function)
        Assert.Matches("^fbk=2\+3\s+fbk =\s+\[ 5\.0+ \]\r?\n$", r(0))
        Assert.Matches("^2\+3\s+ans = 5\r?\n$", r(1))
    End Sub
End Class
