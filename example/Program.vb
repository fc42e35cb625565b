''' <summary>
''' Plays the vision application that calls the library: it builds a sample with the stand-ins of
''' stubs/, as the runtime would hand it over, and prints what the library makes of it.
''' </summary>
Module Program

    ''' <summary>
    ''' Builds one marking per tool type, wraps them with the image in WP_DL_ResultSample, runs
    ''' every tool by name with its record, then prints each kind of view and its graphics; the view
    ''' loops come after the Creat loop because each view getter gives Nothing until its Creat call
    ''' has run.
    ''' </summary>
    Sub Main()
        ' The same image is the Localize mask and the result's image, so PrintView shows that mask
        ' as 64x48.
        Dim image As New IImage(New Drawing.Bitmap(64, 48))
        Dim sample As New ISample
        With sample.Markings
            ' Localize gets features hole1 and hole2 and matches model1 and model2, each from
            ' BlueView.
            .Add("Localize", Marking(ToolType.Localize, BlueView("hole", image)))
            ' Read has no mask, so its PrintView line ends in mask none.
            .Add("Read", Marking(ToolType.Read, BlueView("A", Nothing)))
            ' The best tag is bad, whose 0.7 beats good's 0.3.
            .Add("Classify", Marking(ToolType.Classify, New IGreenView With {.Threshold = 0.5, .Tags = New List(Of ITag) From {
                New ITag With {.Name = "good", .Score = 0.3, .Color = "#00FF00"}, New ITag With {.Name = "bad", .Score = 0.7, .Color = "#FF0000"}}}))
            ' Regions of area 1*2 = 2 and 5*3 = 15; the single score map is the one that index 0
            ' reads in the Analyze loop.
            .Add("Analyze", Marking(ToolType.Analyze, New IRedView With {.Score = 0.8, .HeatMap = New IImage(New Drawing.Bitmap(16, 12)),
                .Threshold = New Interval With {.Lower = 0.2, .Upper = 0.6}, .Regions = New List(Of IRegion) From {Region(1, 2), Region(5, 3)},
                .ScoreMaps = New List(Of IMap) From {New IMap With {.Name = "score", .Scale = 4, .Data = New IImage(New Drawing.Bitmap(8, 6))}}}))
        End With

        Dim result As New WP_DL_ResultSample(sample, image)
        ' GetToolNames ends each name with a line break, the last included, so Write rather than
        ' WriteLine avoids a blank line.
        Console.Write("Tools:" & vbNewLine & result.GetToolNames())
        For Each name As String In sample.Markings.Keys
            ' Passing True also builds the record, so the count printed after each call belongs to
            ' that tool: for Localize, two feature labels and two match polygons, 4.
            Console.WriteLine("{0}: CreatToolResult = {1}, record graphics = {2}", name, result.CreatToolResult(name, True), result.GetGraphics().Count)
        Next
        ' Concat needs both lists, which exist only because the loop above ran Localize and Read;
        ' each view here has two features and two matches.
        For Each view As WP_DL_IBlueView In result.GetBlueViews().Concat(result.GetBlueReadViews())
            PrintView(view)
            For Each feature As WP_DL_IFeature In view.P_Features
                Console.WriteLine("  feature {0}: score {1} at {2}", feature.P_Name, feature.P_Score, feature.P_Position)
            Next
            For Each match As WP_DL_IMatch In view.P_Matches
                Console.WriteLine("  match {0}: score {1} at {2}, {3} points", match.P_ModeName, match.P_Score, match.P_Position, match.P_Points.Count)
            Next
            ' Index 0 exists in every view here, so both Given calls print one; an index out of
            ' range gives Nothing and would print none.
            Console.WriteLine("  graphics: all features {0}, feature 0 {1}, all matches {2}, match 0 {3}", view.GetGraphicsFromAllFeatures().Count,
                              Given(view.GetGraphicFromFeature(0)), view.GetGraphicsFromAllMatchs().Count, Given(view.GetGraphicFromMatch(0)))
        Next
        For Each view As WP_DL_IGreenView In result.GetGreenViews()
            PrintView(view)
            Console.WriteLine("  best tag {0} ({1}), threshold {2}, {3} tags", view.P_BestTag.P_Name, view.P_BestTag.P_Score, view.P_Threshold, view.P_Tags.Count)
            Console.WriteLine("  graphics: all tags {0}, best tag {1}", view.GetGraphicsFromAllTags().Count, Given(view.GetGraphicFromBestTag()))
        Next
        For Each view As WP_DL_IRedView In result.GetRedViews()
            PrintView(view)
            ' P_HeatMap and P_ScoreMaps(0) are read without checks, which holds only because the
            ' Analyze view was given a 16x12 heat map and one 8x6 score map.
            Console.WriteLine("  score {0}, threshold {1} to {2}, heat map {3}x{4}, score map {5} {6}x{7}", view.P_Score, view.P_Threshold.P_Lower,
                              view.P_Threshold.P_Upper, view.P_HeatMap.P_Width, view.P_HeatMap.P_Heitght, view.P_ScoreMaps(0).P_Name,
                              view.P_ScoreMaps(0).P_Data.P_Width, view.P_ScoreMaps(0).P_Data.P_Heitght)
            For Each region As WP_DL_IRegion In view.P_Regions
                ' Prints defect at 1 with area 2 and defect at 5 with area 15, three outer points
                ' each.
                Console.WriteLine("  region {0}: area {1}, {2} outer points", region.P_Name, region.P_Area, region.P_Outer.Count)
            Next
            Console.WriteLine("  graphics: all regions {0}, region 0 {1}", view.GetGraphicsFromAllRegions().Count, Given(view.GetGraphicsFromRegion(0)))
        Next

        ' The tool's last-run record puts every graphic in Graphics under its InputImage
        ' sub-record.
        Dim tool As New Cognex.VisionPro.PlainTool With {.InputImage = image}
        tool.Graphics.AddRange(result.GetBlueViews()(0).GetGraphicsFromAllFeatures())
        ' The one-argument call reads that sub-record, so it prints 2, the feature labels hole1
        ' and hole2 added just above.
        Console.WriteLine("Last run graphics of a tool: {0}", WP_DL_ResultSample.GetGraphicsFromCogToolLastRun(tool).Count)
        ' A name with no marking gives False here instead of an exception.
        Console.WriteLine("CreatToolResult(""Missing"") = {0}", result.CreatToolResult("Missing"))
    End Sub

    ''' <summary>
    ''' Sets the view's group to the tool type's name so PrintView tells views apart, gives every
    ''' view the same pose (unit scale, offset 10,5) and size 64x48, and wraps it as the only view
    ''' of a marking of that type; it changes the view it is given.
    ''' </summary>
    Private Function Marking(type As ToolType, view As IView) As IMarking
        view.Group = type.ToString()
        view.Pose = New Pose With {.M11 = 1, .M22 = 1, .OffsetX = 10, .OffsetY = 5}
        view.Size = New Size With {.Width = 64, .Height = 48}
        Return New IMarking With {.ToolType = type, .Views = New List(Of IView) From {view}}
    End Function

    ''' <summary>
    ''' For i = 1 and 2, VB's / divides in floating point, so features score 0.6 and 0.7 at (10,5)
    ''' and (20,10), and matches score 0.7 and 0.8 with three points each: for i = 1, (10,5),
    ''' (14,5), (10,9).
    ''' </summary>
    Private Function BlueView(name As String, mask As IImage) As IBlueView
        Dim blue As New IBlueView With {.Mask = mask}
        For i As Integer = 1 To 2
            Dim at As New Point With {.X = 10 * i, .Y = 5 * i}
            blue.Features.Add(New IFeature With {.Name = name & i, .Score = 0.5 + i / 10, .Position = at})
            blue.Matches.Add(New IMatch With {.ModelName = "model" & i, .Score = 0.6 + i / 10, .Position = at,
                             .Points = New List(Of Point) From {at, New Point With {.X = at.X + 4, .Y = at.Y}, New Point With {.X = at.X, .Y = at.Y + 4}}})
        Next
        Return blue
    End Function

    ''' <summary>
    ''' Region(5, 3) gives the name defect at 5, area 15 and outer points (5,3), (10,3), (5,6).
    ''' </summary>
    Private Function Region(x As Double, y As Double) As IRegion
        Return New IRegion With {.Name = "defect at " & x, .Area = x * y, .Outer = New List(Of Point) From {
            New Point With {.X = x, .Y = y}, New Point With {.X = 2 * x, .Y = y}, New Point With {.X = x, .Y = 2 * y}}}
    End Function

    ''' <summary>
    ''' If evaluates only the chosen branch, so P_Mask is read only when P_HasMask is true; a view
    ''' without a mask has P_Mask Nothing.
    ''' </summary>
    Private Sub PrintView(view As WP_DL_IView)
        Console.WriteLine("View of {0}: pose {1}, size {2}, mask {3}", view.P_Group, view.P_Pose, view.P_Size,
                          If(view.P_HasMask, view.P_Mask.P_Width & "x" & view.P_Mask.P_Heitght, "none"))
    End Sub

    ''' <summary>
    ''' Turns a single graphic into one or none, since out-of-range getters give Nothing.
    ''' </summary>
    Private Function Given(graphic As Object) As String
        Return If(graphic Is Nothing, "none", "one")
    End Function

End Module
