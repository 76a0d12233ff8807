''' <summary>The rules in Module2 that every job rests on.</summary>
Public Class Module2Tests
    <Fact>
    Public Sub GetPathFolderKeepsTheFolderWithItsSeparator()
        Dim Separator = IO.Path.DirectorySeparatorChar
        Assert.Equal("a" & Separator & "b" & Separator, GetPathFolder("a" & Separator & "b" & Separator & "Weld.dll"))
    End Sub

    <Fact>
    Public Sub GetAngleCoversEachQuadrant()
        ' GetAngle gives the direction of (x, y) seen from the last two arguments, in 0 to 2π: (4,
        ' 1) from (3, 2) is the step (1, -1), so 7π/4.
        Assert.Equal(Math.PI / 4, GetAngle(1, 1, 0, 0), 9)
        Assert.Equal(3 * Math.PI / 4, GetAngle(-1, 1, 0, 0), 9)
        Assert.Equal(5 * Math.PI / 4, GetAngle(-1, -1, 0, 0), 9)
        Assert.Equal(7 * Math.PI / 4, GetAngle(4, 1, 3, 2), 9)
    End Sub

    <Fact>
    Public Sub GetSplitTextSeparatesMarksFromPlainRuns()
        ' Text between two backslashes is one mark kept with its backslashes; a lone backslash
        ' stays in a plain run, and empty text gives Nothing.
        Assert.Equal({"ab", "\cd\", "ef"}, GetSplitText("ab\cd\ef"))
        Assert.Equal({"\к\", "5", "\Ra6,3\"}, GetSplitText("\к\5\Ra6,3\"))
        Assert.Equal({"a\b"}, GetSplitText("a\b"))
        Assert.Null(GetSplitText(""))
    End Sub

    <Fact>
    Public Sub SavedLinesLoadBackAndAnEmptyFileGivesNothing()
        Dim Folder = IO.Path.GetTempPath()
        SaveData(Folder, "weld-test.dat", {"Верх", "", "0,25", "False"})
        Assert.Equal({"Верх", "", "0,25", "False"}, LoadStringData(Folder, "weld-test.dat"))
        ' An empty file loads as Nothing rather than an empty array.
        SaveData(Folder, "weld-test.dat", New String() {})
        Assert.Null(LoadStringData(Folder, "weld-test.dat"))
    End Sub
End Class
