Imports GalvaVik.Designer.CodeGenerator

Public Class TextUtilsTests

    <Fact>
    Public Sub IndentWithNewLinesPutsFourSpacesALevelThenTheLineBreaks()
        ' Two indent levels of four spaces give the eight spaces before "x", and the count 1 adds
        ' one vbCrLf after it.
        Assert.Equal("        x" & vbCrLf, TextUtils.IndentWithNewLines(2, "x", 1))
    End Sub

    <Fact>
    Public Sub ReplaceCharWithAlsoReplacesQuestionMarksAlreadyThere()
        ' The "." and the "?" already in the input both become "--", and empty input gives Nothing
        ' rather than "".
        Assert.Equal("a--b--c", TextUtils.ReplaceCharWith("a.b?c", "."c, "--"))
        Assert.Null(TextUtils.ReplaceCharWith("", "."c, "--"))
    End Sub

    <Fact>
    Public Sub LpadZerosPadsToTheTotalSize()
        Assert.Equal("007", DBDeploymentTools.lpadZeros("7", 3))
        Assert.Equal("123", DBDeploymentTools.lpadZeros("123", 3))
    End Sub

    <Fact>
    Public Sub ReplaceCharByStringEndsWhenTheNewStringHoldsAQuestionMark()
        ' Running on another task with a five-second wait makes a call that never returns fail the
        ' test instead of hanging it.
        Dim replace As Task(Of String) = Task.Run(Function() DBDeploymentTools.replaceCharByString("a.b", "."c, "?"))
        Assert.True(replace.Wait(5000))
        Assert.Equal("a?b", replace.Result)
    End Sub

End Class
