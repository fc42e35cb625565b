''' <summary>
''' The error paths that the jobs rest on, one grouped test each.
''' </summary>
Public Class ErrorPathTests

    <Fact>
    Public Sub CreatCalls_ReturnFalse_ForAnUnknownNameOrAnotherToolType()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.False(result.CreatToolResult("Missing"))
        Assert.False(result.CreatBlueToolResult("Missing"))
        Assert.False(result.CreatBlueReadToolResult("Classify"))
        Assert.False(result.CreatGreenToolResult("Analyze"))
        Assert.False(result.CreatRedToolResult("Localize"))
    End Sub

    <Fact>
    Public Sub GraphicGetters_GiveNothing_ForAnIndexOutOfRange()
        Dim result As WP_DL_ResultSample = MakeResult()
        ' The Creat calls come first so the view lists exist; every view holds two items of each
        ' kind, so 2 and -1 are both out of range.
        result.CreatBlueToolResult()
        result.CreatRedToolResult()
        Assert.Null(result.GetBlueViews()(0).GetGraphicFromFeature(2))
        Assert.Null(result.GetBlueViews()(0).GetGraphicFromMatch(-1))
        Assert.Null(result.GetRedViews()(0).GetGraphicsFromRegion(2))
    End Sub

    <Fact>
    Public Sub Getters_GiveNothing_BeforeTheirCreatCall()
        Dim result As WP_DL_ResultSample = MakeResult()
        ' Only the Classify result is made, and without the record flag, so every other view list,
        ' the record and the graphics stay Nothing.
        result.CreatGreenToolResult()
        Assert.Null(result.GetBlueViews())
        Assert.Null(result.GetBlueReadViews())
        Assert.Null(result.GetRedViews())
        Assert.Null(result.GetRecord())
        Assert.Null(result.GetGraphics())
    End Sub

    <Fact>
    Public Sub MaskAndHeatMap_StayNothing_WhenTheViewHasNone()
        Dim blue As New WP_DL_IBlueView(New IBlueView)
        Dim red As New WP_DL_IRedView(New IRedView)
        Assert.False(blue.P_HasMask)
        Assert.Null(blue.P_Mask)
        Assert.False(red.P_HasHeatMap)
        Assert.Null(red.P_HeatMap)
    End Sub

    <Fact>
    Public Sub CreatWithoutRecord_KeepsTheEarlierRecordAndGraphics()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatToolResult("Classify", True))
        Dim record As ICogRecord = result.GetRecord()
        Dim graphics As CogGraphicCollection = result.GetGraphics()
        ' And, not AndAlso: every Creat call runs.
        Assert.True(result.CreatBlueToolResult() And result.CreatBlueReadToolResult() And result.CreatGreenToolResult() And
                    result.CreatRedToolResult() And result.CreatToolResult("Analyze"))
        ' Assert.Same compares references: the calls without True must leave the record and
        ' graphics from the Classify call in place, neither rebuilt nor cleared.
        Assert.Same(record, result.GetRecord())
        Assert.Same(graphics, result.GetGraphics())
    End Sub

    <Fact>
    Public Sub GraphicsFromCogToolLastRun_Throws_ForAMissingName()
        ' The named lookup in ICogRecords uses First, which throws when no sub-record has that
        ' name; ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() WP_DL_ResultSample.GetGraphicsFromCogToolLastRun(New PlainTool, "Missing"))
    End Sub

End Class
