Imports System.Windows.Forms

Public Class FormTests
    <Fact>
    Public Sub FindWrapsRoundBothWaysAndReportsNotFound()
        Using f As New FormFind, rich As New RichTextBox
            rich.Text = "Ab cd AB ef ab"
            f.rich = rich
            f.TextBox_Find.Text = "ab"
            rich.Select(7, 0)
            Assert.True(f.FindText(True))
            Assert.Equal(12, rich.SelectionStart)
            Assert.True(f.FindText(True))
            Assert.Equal(0, rich.SelectionStart)
            Assert.True(f.FindText(False))
            Assert.Equal(12, rich.SelectionStart)
            Assert.True(f.FindText(False))
            Assert.Equal(6, rich.SelectionStart)
            f.TextBox_Find.Text = "zz"
            Assert.False(f.FindText(True))
            Assert.Equal(6, rich.SelectionStart)
        End Using
    End Sub

    <Fact>
    Public Sub AxisRangeRoundsOutToTicksAndWidensFlatData()
        Dim lo, hi As Double
        Assert.Equal(0.2, FormFPlot.AxisRange({0.3, 2.7, 1}, lo, hi), 12)
        Assert.Equal(0.2, lo, 12)
        Assert.Equal(2.8, hi, 12)
        FormFPlot.AxisRange({5, 5, Double.NaN}, lo, hi)
        Assert.Equal(4, lo)
        Assert.Equal(6, hi)
    End Sub

    <Fact>
    Public Sub SingleMatrixIsPlottedAgainstItsIndex()
        Dim m As New Matrix With {.m = 2}
        m.SetK(New Double(,) {{7, 8}, {9, 10}})
        Using f As New FormFPlot
            f.x = {m}
            Dim c = f.Curves()
            Assert.Equal(New Double() {1, 2, 3, 4}, c(0)(0))
            Assert.Equal(New Double() {7, 8, 9, 10}, c(0)(1))
        End Using
    End Sub
End Class
