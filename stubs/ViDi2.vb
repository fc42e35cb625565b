' Stand-in for the deep-learning runtime's result types (namespace ViDi2). The runtime itself is
' not rebuilt: its results are plain data that the caller sets, and only the values that follow
' from others (HasMask, HasHeatMap, BestTag, the image's sizes) are derived here.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace ViDi2

    Public Enum ToolType
        Localize
        Read
        Classify
        Analyze
    End Enum

    Public Enum ImageChannelDepth
        Depth8
        Depth16
    End Enum

    Public Structure Point
        Public X As Double
        Public Y As Double
    End Structure

    Public Structure Size
        Public Width As Double
        Public Height As Double
    End Structure

    ''' <summary>
    ''' The six affine terms of a view's or a match's pose.
    ''' </summary>
    Public Structure Pose
        Public M11 As Double
        Public M12 As Double
        Public M21 As Double
        Public M22 As Double
        Public OffsetX As Double
        Public OffsetY As Double
    End Structure

    Public Class Interval
        Public Property Lower As Double
        Public Property Upper As Double
    End Class

    Public Class IImageLock
        Public Property PixelData As IntPtr
        Public Property [Step] As Integer
    End Class

    ''' <summary>
    ''' An image over a bitmap: sizes, channels and depth are read from the bitmap and its format.
    ''' </summary>
    Public Class IImage
        Public ReadOnly Property Bitmap As Bitmap

        Public Sub New(bitmap As Bitmap)
            Me.Bitmap = bitmap
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return Bitmap.Width
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return Bitmap.Height
            End Get
        End Property

        Public ReadOnly Property Channels As Integer
            Get
                Select Case Bitmap.PixelFormat
                    Case PixelFormat.Format8bppIndexed, PixelFormat.Format16bppGrayScale
                        Return 1
                    Case PixelFormat.Format24bppRgb, PixelFormat.Format32bppRgb, PixelFormat.Format48bppRgb
                        Return 3
                    Case Else
                        Return 4
                End Select
            End Get
        End Property

        Public ReadOnly Property ChannelDepth As ImageChannelDepth
            Get
                Return If(Image.GetPixelFormatSize(Bitmap.PixelFormat) \ Channels >= 16, ImageChannelDepth.Depth16, ImageChannelDepth.Depth8)
            End Get
        End Property

        ''' <summary>
        ''' The pixel address and row step that Bitmap.LockBits gives; the bits are unlocked again.
        ''' </summary>
        Public Function Lock() As IImageLock
            Dim data As BitmapData = Bitmap.LockBits(New Rectangle(0, 0, Width, Height), ImageLockMode.ReadOnly, Bitmap.PixelFormat)
            Dim taken As New IImageLock With {.PixelData = data.Scan0, .Step = data.Stride}
            ' Unlike the runtime's image lock, which keeps the pixels locked until it is disposed,
            ' this stub unlocks the bitmap before returning. PixelData is therefore the Scan0 of a
            ' lock that has already been released, and System.Drawing does not guarantee that this
            ' address still points at the bitmap's pixels.
            Bitmap.UnlockBits(data)
            Return taken
        End Function
    End Class

    Public Class IFeature
        Public Property Angle As Double
        Public Property Name As String
        Public Property Position As Point
        Public Property Score As Double
        Public Property Size As Size
    End Class

    Public Class IMatch
        Public Property AspectRatio As Double
        Public Property Features As New List(Of IFeature)
        Public Property FeatureString As String
        Public Property ModelName As String
        Public Property Orientation As Double
        Public Property Points As New List(Of Point)
        Public Property Pose As Pose
        Public Property Position As Point
        Public Property Scale As Double
        Public Property Score As Double
        Public Property Shear As Double
    End Class

    Public Class ITag
        Public Property Color As String
        Public Property Name As String
        Public Property Score As Double
    End Class

    Public Class IRegion
        Public Property Area As Double
        Public Property Center As Point
        Public Property Compactness As Double
        Public Property Coverage As Double
        Public Property Deviation As Double
        Public Property Inners As New List(Of ReadOnlyCollection(Of Point))
        Public Property Name As String
        Public Property Outer As New List(Of Point)
        Public Property Perimeter As Double
        Public Property Score As Double
    End Class

    Public Class IMap
        Public Property Data As IImage
        Public Property Name As String
        Public Property Scale As Double
    End Class

    Public Class IView
        Public Property Group As String
        Public Property InvalidMessage As String
        Public Property Mask As IImage
        Public Property Pose As Pose
        Public Property Size As Size

        Public ReadOnly Property HasMask As Boolean
            Get
                Return Mask IsNot Nothing
            End Get
        End Property
    End Class

    Public Class IBlueView
        Inherits IView
        Public Property Features As New List(Of IFeature)
        Public Property Matches As New List(Of IMatch)
        Public Property OrientedFeatures As Boolean
        Public Property ScaledFeatures As Boolean
    End Class

    Public Class IGreenView
        Inherits IView
        Public Property Exclusive As Boolean
        Public Property Tags As New List(Of ITag)
        Public Property Threshold As Double

        ''' <summary>
        ''' The tag of highest score; the first of equal ones.
        ''' </summary>
        Public ReadOnly Property BestTag As ITag
            Get
                Return Tags.OrderByDescending(Function(t) t.Score).FirstOrDefault()
            End Get
        End Property
    End Class

    Public Class IRedView
        Inherits IView
        Public Property HeatMap As IImage
        Public Property Regions As New List(Of IRegion)
        Public Property Score As Double
        Public Property ScoreMaps As New List(Of IMap)
        Public Property Threshold As New Interval

        Public ReadOnly Property HasHeatMap As Boolean
            Get
                Return HeatMap IsNot Nothing
            End Get
        End Property
    End Class

    Public Class IMarking
        Public Property ToolType As ToolType
        Public Property Views As New List(Of IView)
    End Class

    ''' <summary>
    ''' The markings of one sample by tool name; a missing name throws.
    ''' </summary>
    Public Class ISample
        Public Property Markings As New Dictionary(Of String, IMarking)
    End Class

End Namespace
