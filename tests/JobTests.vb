''' <summary>
''' One test a job of shared/JOBS.md, each through WP_DL_ResultSample as a caller uses it.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub Job1_GetToolNames_ListsEachMarkingOnItsOwnLine()
        Dim sample As New ISample
        sample.Markings.Add("Localize", New IMarking With {.ToolType = ToolType.Localize})
        sample.Markings.Add("Classify", New IMarking With {.ToolType = ToolType.Classify})
        Dim result As New WP_DL_ResultSample(sample, Nothing)
        Assert.Equal("Localize" & vbNewLine & "Classify" & vbNewLine, result.GetToolNames())
    End Sub

End Class
