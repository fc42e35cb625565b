Imports System.Drawing.Imaging

''' <summary>
''' Builds the sample that the tests hand to the library, as the runtime would: four tools named
''' by their type, two Localize views, and two items of every kind.
''' </summary>
Module Samples

    Function Pt(x As Double, y As Double) As Point
        Return New Point With {.X = x, .Y = y}
    End Function

    ''' <summary>
    ''' The format chosen here decides the channel count, depth and row step that the image tests
    ''' expect.
    ''' </summary>
    Function Image(width As Integer, height As Integer, format As PixelFormat) As IImage
        Return New IImage(New Drawing.Bitmap(width, height, format))
    End Function

    Function BlueView(group As String) As IBlueView
        ' Every name starts with the group so the tests can tell views and items apart: for group
        ' a, features af1 and af2, matches am1 and am2, message a invalid; OrientedFeatures is set
        ' while ScaledFeatures stays False.
        Dim view As New IBlueView With {.Group = group, .InvalidMessage = group & " invalid", .OrientedFeatures = True,
            .Pose = New Pose With {.M11 = 1, .M12 = 2, .M21 = 3, .M22 = 4, .OffsetX = 5, .OffsetY = 6},
            .Size = New Size With {.Width = 7, .Height = 8}}
        For i As Integer = 1 To 2
            ' For i = 1 and 2: score i / 10, position (i, 2i).
            Dim feature As New IFeature With {.Name = group & "f" & i, .Score = i / 10, .Position = Pt(i, 2 * i)}
            view.Features.Add(feature)
            ' Match i scores i / 5 at (10i, 0), holds only feature i, has points (i,0), (0,i),
            ' (i,i), and a pose with only M11 = i and OffsetY = -i, the rest 0.
            view.Matches.Add(New IMatch With {.ModelName = group & "m" & i, .Score = i / 5, .Position = Pt(10 * i, 0),
                .Features = New List(Of IFeature) From {feature}, .Points = New List(Of Point) From {Pt(i, 0), Pt(0, i), Pt(i, i)},
                .Pose = New Pose With {.M11 = i, .OffsetY = -i}})
        Next
        Return view
    End Function

    Function MakeSample() As ISample
        Dim sample As New ISample
        Dim mainView As IBlueView = BlueView("a")
        ' Only view a gets a mask, 5x3 at 24 bits, so b is a view without one.
        mainView.Mask = Image(5, 3, PixelFormat.Format24bppRgb)
        With sample.Markings
            ' Keys match the tool type names, so calls such as CreatBlueToolResult("Localize")
            ' find them; JobTests renames them where that must not matter.
            .Add("Localize", New IMarking With {.ToolType = ToolType.Localize, .Views = New List(Of IView) From {mainView, BlueView("b")}})
            .Add("Read", New IMarking With {.ToolType = ToolType.Read, .Views = New List(Of IView) From {BlueView("r")}})
            ' good is listed before bad although bad scores higher, so the best tag is not simply
            ' the first.
            .Add("Classify", New IMarking With {.ToolType = ToolType.Classify, .Views = New List(Of IView) From {
                New IGreenView With {.Threshold = 0.5, .Exclusive = True, .Tags = New List(Of ITag) From {
                    New ITag With {.Name = "good", .Score = 0.3, .Color = "#00FF00"}, New ITag With {.Name = "bad", .Score = 0.7, .Color = "#FF0000"}}}}})
            ' r1 alone has a center and an inner ring, r2 alone a deviation; the heat map and
            ' score maps mix 24- and 32-bit formats so both 3- and 4-channel images are covered.
            .Add("Analyze", New IMarking With {.ToolType = ToolType.Analyze, .Views = New List(Of IView) From {
                New IRedView With {.Score = 0.8, .Threshold = New Interval With {.Lower = 0.2, .Upper = 0.6},
                    .HeatMap = Image(6, 4, PixelFormat.Format32bppArgb),
                    .Regions = New List(Of IRegion) From {
                        New IRegion With {.Name = "r1", .Area = 2, .Center = Pt(1, 1), .Outer = New List(Of Point) From {Pt(0, 0), Pt(2, 0), Pt(0, 2)},
                            .Inners = New List(Of ObjectModel.ReadOnlyCollection(Of Point)) From {New List(Of Point) From {Pt(1, 1), Pt(1, 2)}.AsReadOnly()}},
                        New IRegion With {.Name = "r2", .Area = 9, .Deviation = 0.4, .Outer = New List(Of Point) From {Pt(5, 5), Pt(8, 5), Pt(5, 8)}}},
                    .ScoreMaps = New List(Of IMap) From {
                        New IMap With {.Name = "s1", .Scale = 2, .Data = Image(3, 2, PixelFormat.Format24bppRgb)},
                        New IMap With {.Name = "s2", .Scale = 4, .Data = Image(2, 2, PixelFormat.Format32bppArgb)}}}}})
        End With
        Return sample
    End Function

    Function MakeResult() As WP_DL_ResultSample
        ' The result's image is a plain 8x8 24-bit bitmap, separate from the mask.
        Return New WP_DL_ResultSample(MakeSample(), Image(8, 8, PixelFormat.Format24bppRgb))
    End Function

    ''' <summary>
    ''' Label texts, polygon vertices and image widths, so that graphics read as one string.
    ''' </summary>
    Function Describe(graphics As IEnumerable(Of ICogGraphic)) As String
        ' Graphics are joined with semicolons in their order.
        Return String.Join(";", graphics.Select(Function(g) Describe(g)))
    End Function

    ''' <summary>
    ''' Labels give their text, polygons their vertices as x,y pairs separated by spaces; anything
    ''' else is cast to ImageGraphic and gives image and its width, so another graphic type would
    ''' throw there.
    ''' </summary>
    Function Describe(graphic As ICogGraphic) As String
        If TypeOf graphic Is LabelGraphic Then Return CType(graphic, LabelGraphic).Text
        If TypeOf graphic Is PolygonGraphic Then Return String.Join(" ", CType(graphic, PolygonGraphic).Vertices.Select(Function(p) p.X & "," & p.Y))
        Return "image " & CType(graphic, ImageGraphic).Image.Width
    End Function

End Module
