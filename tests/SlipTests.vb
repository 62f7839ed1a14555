''' <summary>Slips of the first commit typed into the matrix console.</summary>
Public Class SlipTests
    <Fact>
    Public Sub MatricesOverSeveralLinesAndScriptLinesEachRun()
        ' a ";" on an earlier line does not start the statement of a matrix typed over two lines
        TypeMatrix("saq=[1,2;3,4]")
        TypeMatrix("sam=[1 2", True)
        Assert.StartsWith("sam =", TypeMatrix("3 4]", True))
        Assert.Equal(New Double(,) {{1, 2}, {3, 4}}, ValueOf("sam"))
        ' a "]" with no "[" on a console of one line has no earlier lines to search
        TypeMatrix("sam]")
        ' a user function file, run as the start-up argument's file is, with one statement a line
        Dim dir As String = OnUi(Function() Calculator().ApplicationDirectoryName) & "DefineFunction\Matrix\"
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(dir & "sascript.txt", "sarow=[1 2" & vbCrLf & "3 4]" & vbCrLf & "saval=7" & vbCrLf & "satwice=saval*2" & vbCrLf)
        Try
            TypeMatrix("sascript(0)")
            Assert.Equal(New Double(,) {{1, 2}, {3, 4}}, ValueOf("sarow"))
            Assert.Equal(New Double(,) {{14}}, ValueOf("satwice"))
        Finally
            IO.File.Delete(dir & "sascript.txt")
        End Try
    End Sub

    <Fact>
    Public Sub NormVarianceQuantileAndBetaOfMatrices()
        TypeMatrix("sanm=[4 -2 1;3 6 -4;2 1 8]")
        Assert.Equal(31, TypeValues("sanorm=norm(sanm,1)")(0)(0), 10)
        ' Σx²p - (Σxp)² = 4.9 - 2.1²
        TypeMatrix("sax=[1,2,3]")
        TypeMatrix("sap=[0.2,0.5,0.3]")
        Assert.Equal(0.49, TypeValues("savar=var(sax,sap)")(0)(0), 10)
        ' the median of an even count averages the two middle values
        TypeMatrix("sad6=[6 2 4 1 5 3]")
        Assert.Equal(3.5, TypeValues("saqt=dataanalysisquantile(0.5,sad6)")(0)(0), 10)
        Assert.Equal(2, TypeValues("saqt=dataanalysisquantile(0.5,sax)")(0)(0), 10)
        ' a scalar first argument keeps the matrix's shape; B(0.5,4) = 32/35
        TypeMatrix("sab=[1 2;3 4]")
        TypeMatrix("sabeta=beta(0.5,sab)")
        Assert.Equal(2, ValueOf("sabeta").GetLength(0))
        Assert.Equal(32 / 35, ValueOf("sabeta")(1, 1), 10)
    End Sub

    <Fact>
    Public Sub SortNumberStoresIntoTheVariableItNames()
        TypeMatrix("sasort=[3 1 2]")
        TypeMatrix("sasort=sortnumber(sasort)")
        ' get looks the name up from the first entry
        Assert.Equal({1.0}, TypeValues("saget=get(sasort,1,1)")(0))
    End Sub
End Class
