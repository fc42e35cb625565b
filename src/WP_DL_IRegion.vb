' Holds a ViDi2 region converted to System.Windows types. The numeric measures are copied as they
' are. The center, the outer contour and each inner contour are rebuilt point by point as
' System.Windows.Point, so callers need no ViDi2 types. All collections are read-only and are
' built once, in the constructor.
Imports System.Collections.ObjectModel
Imports System.Windows

Public Class WP_DL_IRegion
    Private mArea As Double
    Private mCenter As Point
    Private mCompactness As Double
    Private mCoverage As Double
    Private mDeviation As Double
    ''' <summary>
    ''' One read-only point list per inner contour. A region with no inner contours gives an empty
    ''' outer collection, not Nothing.
    ''' </summary>
    Private mInners As ReadOnlyCollection(Of ReadOnlyCollection(Of Point))
    Private mName As String
    Private mOuter As ReadOnlyCollection(Of Point)
    Private mPerimeter As Double
    Private mScore As Double
    ReadOnly Property P_Area As Double
        Get
            Return mArea
        End Get
    End Property
    ReadOnly Property P_Center As Point
        Get
            Return mCenter
        End Get
    End Property
    ReadOnly Property P_Compactness As Double
        Get
            Return mCompactness
        End Get
    End Property
    ReadOnly Property P_Coverage As Double
        Get
            Return mCoverage
        End Get
    End Property
    ReadOnly Property P_Deviation As Double
        Get
            Return mDeviation
        End Get
    End Property
    ReadOnly Property P_Inners As ReadOnlyCollection(Of ReadOnlyCollection(Of Point))
        Get
            Return mInners
        End Get
    End Property
    ReadOnly Property P_Name As String
        Get
            Return mName
        End Get
    End Property
    ReadOnly Property P_Outer As ReadOnlyCollection(Of Point)
        Get
            Return mOuter
        End Get
    End Property
    ReadOnly Property P_Perimeter As Double
        Get
            Return mPerimeter
        End Get
    End Property
    ReadOnly Property P_Score As Double
        Get
            Return mScore
        End Get
    End Property
    ''' <summary>
    ''' Converts each ViDi2.Point by its X and Y into a new System.Windows.Point. For example, a
    ''' source point (12.5, 40) becomes Point(12.5, 40), and the point order within each contour is
    ''' kept.
    ''' </summary>
    Public Sub New(tIRegion As ViDi2.IRegion)
        With tIRegion

            mArea = .Area
            mCenter = New Point(.Center.X, .Center.Y)
            mCompactness = .Compactness
            mCoverage = .Coverage
            mDeviation = .Deviation
            Dim inners As New List(Of ReadOnlyCollection(Of Point))
            For Each inner As ReadOnlyCollection(Of ViDi2.Point) In .Inners
                Dim innerPointArray As New List(Of Point)
                For Each vidiPoint As ViDi2.Point In inner
                    innerPointArray.Add(New Point(vidiPoint.X, vidiPoint.Y))
                Next
                inners.Add(New ReadOnlyCollection(Of Point)(innerPointArray))
            Next
            ' Inner contours keep the source's order, so index k here matches index k of the
            ' source's Inners.
            mInners = New ReadOnlyCollection(Of ReadOnlyCollection(Of Point))(inners)
            mName = .Name
            Dim outerPointArray As New List(Of Point)

            For Each vidiPoint As ViDi2.Point In .Outer
                outerPointArray.Add(New Point(vidiPoint.X, vidiPoint.Y))
            Next
            ' The outer contour is stored the same way, in the point order read from the source.
            mOuter = New ReadOnlyCollection(Of Point)(outerPointArray)
            mPerimeter = .Perimeter
            mScore = .Score
        End With
    End Sub
End Class
