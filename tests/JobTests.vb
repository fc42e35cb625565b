Imports System.Drawing.Imaging

''' <summary>
''' One test for each job of the library, each through WP_DL_ResultSample or a view class as a caller uses it.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub GetToolNames_ListsEachMarkingOnItsOwnLine()
        ' Names come in the order the markings were added, each followed by vbNewLine, the last
        ' too.
        Assert.Equal("Localize" & vbNewLine & "Read" & vbNewLine & "Classify" & vbNewLine & "Analyze" & vbNewLine, MakeResult().GetToolNames())
    End Sub

    <Fact>
    Public Sub LocalizeResult_CopiesEveryView()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatBlueToolResult("Localize"))
        Dim views As List(Of WP_DL_IBlueView) = result.GetBlueViews()
        Assert.Equal({"a", "b"}, views.Select(Function(v) v.P_Group))
        With views(0)
            ' View a is the one with a mask; OrientedFeatures was set and ScaledFeatures left
            ' False.
            Assert.Equal("a invalid", .P_InvalidMessage)
            Assert.True(.P_HasMask)
            Assert.True(.P_OrientedFeatures)
            Assert.False(.P_ScaledFeatures)
            Assert.Equal({"af1", "af2"}, .P_Features.Select(Function(f) f.P_Name))
            ' Feature i of the sample scores i / 10 and sits at (i, 2i): for i = 2, 0.2 at (2,4).
            Assert.Equal(0.2, .P_Features(1).P_Score)
            Assert.Equal(New Windows.Point(2, 4), .P_Features(1).P_Position)
            Dim match As WP_DL_IMatch = .P_Matches(1)
            ' Match i scores i / 5, so 0.4 for the second; P_ModeName carries the match's
            ' ModelName.
            Assert.Equal("am2", match.P_ModeName)
            Assert.Equal(0.4, match.P_Score)
            Assert.Equal({New Windows.Point(2, 0), New Windows.Point(0, 2), New Windows.Point(2, 2)}, match.P_Points)
            ' The pose terms go to the Matrix in order M11, M12, M21, M22, OffsetX, OffsetY; the
            ' sample sets only M11 = i and OffsetY = -i, giving (2,0,0,0,0,-2).
            Assert.Equal(New Windows.Media.Matrix(2, 0, 0, 0, 0, -2), match.P_Pose)
            ' Each sample match holds only the feature of its own index.
            Assert.Equal("af2", match.P_Features.Single().P_Name)
        End With
    End Sub

    <Fact>
    Public Sub ReadResult_IsHeldBesideTheLocalizeResult()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatBlueToolResult())
        ' Read goes to its own list: making it after Localize must leave the Localize views a and
        ' b in place.
        Assert.True(result.CreatBlueReadToolResult())
        Assert.Equal({"rf1", "rf2"}, result.GetBlueReadViews().Single().P_Features.Select(Function(f) f.P_Name))
        Assert.Equal({"a", "b"}, result.GetBlueViews().Select(Function(v) v.P_Group))
    End Sub

    <Fact>
    Public Sub ClassifyResult_CopiesTagsAndBestTag()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatGreenToolResult())
        With result.GetGreenViews().Single()
            ' bad wins with 0.7 over good's 0.3, and the tags keep the sample's order, color and
            ' score.
            Assert.Equal("bad", .P_BestTag.P_Name)
            Assert.Equal(0.7, .P_BestTag.P_Score)
            Assert.Equal({"good #00FF00 0.3", "bad #FF0000 0.7"}, .P_Tags.Select(Function(t) t.P_Name & " " & t.P_Color & " " & t.P_Score))
            Assert.Equal(0.5, .P_Threshold)
            Assert.True(.P_Exclusive)
        End With
    End Sub

    <Fact>
    Public Sub AnalyzeResult_CopiesScoreRegionsAndMaps()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatRedToolResult())
        With result.GetRedViews().Single()
            Assert.Equal(0.8, .P_Score)
            Assert.Equal({0.2, 0.6}, {.P_Threshold.P_Lower, .P_Threshold.P_Upper})
            Assert.Equal({"r1", "r2"}, .P_Regions.Select(Function(r) r.P_Name))
            ' Region r2 was given area 9 and deviation 0.4; r1 alone has a center and one inner
            ' ring of two points.
            Assert.Equal({9.0, 0.4}, {.P_Regions(1).P_Area, .P_Regions(1).P_Deviation})
            Assert.Equal(New Windows.Point(1, 1), .P_Regions(0).P_Center)
            Assert.Equal({New Windows.Point(5, 5), New Windows.Point(8, 5), New Windows.Point(5, 8)}, .P_Regions(1).P_Outer)
            Assert.Equal({New Windows.Point(1, 1), New Windows.Point(1, 2)}, .P_Regions(0).P_Inners.Single())
            Assert.Equal(6, .P_HeatMap.P_Width)
            Assert.Equal({"s1 2", "s2 4"}, .P_ScoreMaps.Select(Function(m) m.P_Name & " " & m.P_Scale))
        End With
    End Sub

    <Fact>
    Public Sub CreatToolResult_FillsTheListOfTheMarkingsToolType()
        Dim sample As ISample = MakeSample()
        Dim renamed As New ISample
        For Each pair As KeyValuePair(Of String, IMarking) In sample.Markings
            renamed.Markings.Add("tool " & pair.Key, pair.Value)
        Next
        Dim result As New WP_DL_ResultSample(renamed, Nothing)
        Assert.True(result.CreatToolResult("tool Localize"))
        Assert.Equal(2, result.GetBlueViews().Count)
        Assert.Null(result.GetBlueReadViews())
        Assert.True(result.CreatToolResult("tool Read"))
        Assert.Equal("r", result.GetBlueReadViews().Single().P_Group)
        Assert.True(result.CreatToolResult("tool Classify"))
        Assert.Equal("bad", result.GetGreenViews().Single().P_BestTag.P_Name)
        Assert.True(result.CreatToolResult("tool Analyze"))
        Assert.Equal(2, result.GetRedViews().Single().P_Regions.Count)
    End Sub

    <Fact>
    Public Sub RecordAndGraphics_IncludeTheAnalyzeHeatMaps()
        Dim result As WP_DL_ResultSample = MakeResult()
        Assert.True(result.CreatBlueToolResult("Localize", True))
        Assert.IsType(Of Records.BlueToolRecord)(result.GetRecord())
        ' With True the record is built: graphics come view by view, a before b, each as two
        ' feature labels then two match polygons.
        Assert.Equal("af1;af2;1,0 0,1 1,1;2,0 0,2 2,2;bf1;bf2;1,0 0,1 1,1;2,0 0,2 2,2", Describe(result.GetGraphics()))
        Assert.True(result.CreatToolResult("Analyze", True))
        Assert.IsType(Of Records.RedToolRecord)(result.GetRecord())
        ' Analyze gives the two region polygons and then the 6-wide heat map; RedToolRecord adds
        ' heat maps only once SetHeatMapGraphicsVisibility(True) has refilled it.
        Assert.Equal("0,0 2,0 0,2;5,5 8,5 5,8;image 6", Describe(result.GetGraphics()))
    End Sub

    <Fact>
    Public Sub ViewGraphics_AreMadeFromEachViewsResults()
        Dim result As WP_DL_ResultSample = MakeResult()
        result.CreatBlueToolResult()
        result.CreatGreenToolResult()
        result.CreatRedToolResult()
        ' Index 1 is view b, so its labels are bf1 and bf2.
        With result.GetBlueViews()(1)
            Assert.Equal("bf1;bf2", Describe(.GetGraphicsFromAllFeatures()))
            Assert.Equal("bf2", Describe(.GetGraphicFromFeature(1)))
            Assert.Equal("1,0 0,1 1,1;2,0 0,2 2,2", Describe(.GetGraphicsFromAllMatchs()))
            Assert.Equal("2,0 0,2 2,2", Describe(.GetGraphicFromMatch(1)))
        End With
        With result.GetGreenViews().Single()
            ' Tag graphics read as name and score; the best tag's is bad 0.7.
            Assert.Equal("good 0.3;bad 0.7", Describe(.GetGraphicsFromAllTags()))
            Assert.Equal("bad 0.7", Describe(.GetGraphicFromBestTag()))
        End With
        With result.GetRedViews().Single()
            Assert.Equal("0,0 2,0 0,2;5,5 8,5 5,8", Describe(.GetGraphicsFromAllRegions()))
            Assert.Equal("5,5 8,5 5,8", Describe(.GetGraphicsFromRegion(1)))
        End With
    End Sub

    <Fact>
    Public Sub GraphicsOfAToolsLastRun_ComeFromTheNamedSubRecord()
        Dim tool As New PlainTool With {.InputImage = Image(2, 2, PixelFormat.Format24bppRgb)}
        tool.Graphics.Add(New LabelGraphic("first", Pt(1, 1)))
        tool.Graphics.Add(New LabelGraphic("second", Pt(2, 2)))
        ' PlainTool files its graphics as sub-records of InputImage in the order added, and the
        ' one-argument call reads them back as first;second.
        Assert.Equal("first;second", Describe(WP_DL_ResultSample.GetGraphicsFromCogToolLastRun(tool)))
    End Sub

    <Fact>
    Public Sub ImageSnapshots_CopyTheBitmapsSizesAndLayout()
        Dim result As WP_DL_ResultSample = MakeResult()
        result.CreatBlueToolResult()
        result.CreatRedToolResult()
        With result.GetBlueViews()(0).P_Mask
            ' Row steps follow the bitmap rule of bytes per row rounded up to a multiple of 4: the
            ' 5x3 24-bit mask has 15 bytes, stepped to 16; the 6x4 32-bit heat map has 24 and the
            ' 2x2 one 8.
            Assert.Equal({5, 3, 3, 16}, {.P_Width, .P_Heitght, .P_Channels, .P_Lock.P_Step})
            ' Depth8 because 24 bits over 3 channels, like 32 over 4, gives 8 bits per channel,
            ' under 16.
            Assert.Equal(WP_DL_ImageChannelDepth.Depth8, .P_ChannelDepth)
            Assert.NotEqual(IntPtr.Zero, .P_Lock.P_PixelData)
            Assert.Equal(PixelFormat.Format24bppRgb, .P_Bitmap.PixelFormat)
        End With
        With result.GetRedViews().Single()
            ' 32bppArgb is in neither of IImage's 1- or 3-channel cases, so it counts 4 channels.
            Assert.Equal({6, 4, 4, 24}, {.P_HeatMap.P_Width, .P_HeatMap.P_Heitght, .P_HeatMap.P_Channels, .P_HeatMap.P_Lock.P_Step})
            Assert.Equal(WP_DL_ImageChannelDepth.Depth8, .P_HeatMap.P_ChannelDepth)
            Dim map As WP_DL_IImage = .P_ScoreMaps(1).P_Data
            Assert.Equal({2, 2, 4, 8}, {map.P_Width, map.P_Heitght, map.P_Channels, map.P_Lock.P_Step})
        End With
    End Sub

    <Fact>
    Public Sub ViewPoseAndSize_AreCopied()
        Dim view As New WP_DL_IView(BlueView("a"))
        ' Samples set the view's pose terms to 1 through 6 and its size to 7 by 8, so the copy
        ' must keep that order.
        Assert.Equal(New Windows.Media.Matrix(1, 2, 3, 4, 5, 6), view.P_Pose)
        Assert.Equal(New Windows.Size(7, 8), view.P_Size)
    End Sub

End Class
