' Stand-in for the runtime's overlay helpers (namespaces ViDi2.VisionPro and
' ViDi2.VisionPro.Records). Drawing is a renderer's work, so each creator only returns a plain
' graphic built from the result it is given, and each record holds those graphics.
Imports Cognex.VisionPro

Namespace ViDi2.VisionPro

    ''' <summary>
    ''' A text at a point.
    ''' </summary>
    Public Class LabelGraphic
        Implements ICogGraphic
        Public ReadOnly Property Text As String
        Public ReadOnly Property Position As Point

        Public Sub New(text As String, position As Point)
            Me.Text = text
            Me.Position = position
        End Sub
    End Class

    ''' <summary>
    ''' A closed polygon through the given points, in their order.
    ''' </summary>
    Public Class PolygonGraphic
        Implements ICogGraphic
        Public ReadOnly Property Vertices As List(Of Point)

        Public Sub New(vertices As IEnumerable(Of Point))
            Me.Vertices = vertices.ToList()
        End Sub
    End Class

    ''' <summary>
    ''' An image shown over the input, such as a heat map.
    ''' </summary>
    Public Class ImageGraphic
        Implements ICogGraphic
        Public ReadOnly Property Image As IImage

        Public Sub New(image As IImage)
            Me.Image = image
        End Sub
    End Class

    Public Class DefaultBlueToolGraphicCreator
        Public Function CreateFeatureGraphics(feature As IFeature, view As IBlueView) As ICogGraphic
            Return New LabelGraphic(feature.Name, feature.Position)
        End Function

        Public Function CreateModelGraphic(match As IMatch, view As IBlueView) As ICogGraphic
            Return New PolygonGraphic(match.Points)
        End Function
    End Class

    Public Class DefaultGreenToolGraphicCreator
        Public Function CreateTagGraphic(tag As ITag, view As IGreenView, position As Point) As ICogGraphic
            Return New LabelGraphic(String.Concat(tag.Name, " ", tag.Score), position)
        End Function
    End Class

    Public Class DefaultRedToolGraphicCreator
        Public Function CreateRegionGraphic(region As IRegion, view As IRedView) As ICogGraphic
            Return New PolygonGraphic(region.Outer)
        End Function
    End Class

End Namespace

Namespace ViDi2.VisionPro.Records

    ''' <summary>
    ''' A tool's record: the image as content and, for each view of the marking, one sub-record
    ''' holding the graphics made from that view.
    ''' </summary>
    Public MustInherit Class ToolRecord
        Inherits CogRecord

        Protected ReadOnly mMarking As IMarking

        Protected Sub New(marking As IMarking, image As IImage, toolName As String)
            MyBase.New(toolName, image)
            mMarking = marking
            Fill()
        End Sub

        Protected MustOverride Function ViewGraphics(view As IView) As CogGraphicCollection

        Protected Sub Fill()
            SubRecords.Clear()
            For Each view As IView In mMarking.Views
                SubRecords.Add(New CogRecord(Name, ViewGraphics(view)))
            Next
        End Sub
    End Class

    Public Class BlueToolRecord
        Inherits ToolRecord

        Public Sub New(marking As IMarking, image As IImage, toolName As String)
            MyBase.New(marking, image, toolName)
        End Sub

        Protected Overrides Function ViewGraphics(view As IView) As CogGraphicCollection
            Dim creator As New DefaultBlueToolGraphicCreator
            Dim graphics As New CogGraphicCollection
            Dim blueView As IBlueView = view
            For Each feature As IFeature In blueView.Features
                graphics.Add(creator.CreateFeatureGraphics(feature, blueView))
            Next
            For Each match As IMatch In blueView.Matches
                graphics.Add(creator.CreateModelGraphic(match, blueView))
            Next
            Return graphics
        End Function
    End Class

    Public Class GreenToolRecord
        Inherits ToolRecord

        Public Sub New(marking As IMarking, image As IImage, toolName As String)
            MyBase.New(marking, image, toolName)
        End Sub

        Protected Overrides Function ViewGraphics(view As IView) As CogGraphicCollection
            Dim creator As New DefaultGreenToolGraphicCreator
            Dim graphics As New CogGraphicCollection
            For Each tag As ITag In CType(view, IGreenView).Tags
                graphics.Add(creator.CreateTagGraphic(tag, view, New Point))
            Next
            Return graphics
        End Function
    End Class

    ''' <summary>
    ''' Heat maps are drawn only after SetHeatMapGraphicsVisibility(True).
    ''' </summary>
    Public Class RedToolRecord
        Inherits ToolRecord

        Private mHeatMapsVisible As Boolean

        ''' <summary>
        ''' The runtime's last flag is taken as given; this stand-in draws the same either way.
        ''' </summary>
        Public Sub New(marking As IMarking, image As IImage, toolName As String, flag As Boolean)
            MyBase.New(marking, image, toolName)
        End Sub

        Public ReadOnly Property HasHeatMap As Boolean
            Get
                Return mMarking.Views.Any(Function(v) CType(v, IRedView).HasHeatMap)
            End Get
        End Property

        Public Sub SetHeatMapGraphicsVisibility(visible As Boolean)
            mHeatMapsVisible = visible
            Fill()
        End Sub

        Protected Overrides Function ViewGraphics(view As IView) As CogGraphicCollection
            Dim creator As New DefaultRedToolGraphicCreator
            Dim graphics As New CogGraphicCollection
            Dim redView As IRedView = view
            For Each region As IRegion In redView.Regions
                graphics.Add(creator.CreateRegionGraphic(region, redView))
            Next
            If mHeatMapsVisible AndAlso redView.HasHeatMap Then graphics.Add(New ImageGraphic(redView.HeatMap))
            Return graphics
        End Function
    End Class

End Namespace
