' Wraps a ViDi2 red view on top of the view fields common to all views. The constructor converts
' the heat map, regions, score maps and threshold into wrapper types. It also keeps the original
' view, so region graphics can be drawn later with a shared DefaultRedToolGraphicCreator. The
' properties return the copied data, while the two graphic methods read the live view's Regions.
Imports System.Collections.ObjectModel
Imports System.Windows

Imports Cognex.VisionPro
Imports ViDi2
Imports ViDi2.VisionPro.Records

Public Class WP_DL_IRedView
    Inherits WP_DL_IView
    Private mHasHeatMap As Boolean
    Private mHeatMap As WP_DL_IImage
    Private mRegions As ReadOnlyCollection(Of WP_DL_IRegion)
    Private mScore As Double
    Private mScoreMaps As ReadOnlyCollection(Of WP_DL_IMap)
    Private mThreshold As WP_DL_Interval
    Private mIRedView As ViDi2.IRedView

    Private create As DefaultRedToolGraphicCreator

    ''' <summary>
    ''' Draws region i of the live view, index 0 by default. An out-of-range index or any failure in
    ''' the creator is swallowed and Nothing is returned, so callers must check for Nothing.
    ''' </summary>
    Function GetGraphicsFromRegion(Optional ByVal i As Integer = 0) As ICogGraphic
        Dim CogGraphicsRslt As ICogGraphic = Nothing
        Try
            CogGraphicsRslt = create.CreateRegionGraphic(mIRedView.Regions(i), mIRedView)
        Catch
        End Try
        Return CogGraphicsRslt
    End Function

    ''' <summary>
    ''' Adds one graphic per region. If one throws, the loop stops and the graphics gathered so far
    ''' are returned.
    ''' </summary>
    Function GetGraphicsFromAllRegions() As CogGraphicCollection
        Dim CogGraphicsRslt As New CogGraphicCollection
        Try
            For Each region As IRegion In mIRedView.Regions
                CogGraphicsRslt.Add(create.CreateRegionGraphic(region, mIRedView))
            Next
        Catch
        End Try
        Return CogGraphicsRslt
    End Function

    Public Sub New(ByVal tIRedView As ViDi2.IRedView)
        MyBase.New(tIRedView)
        mIRedView = tIRedView
        create = New DefaultRedToolGraphicCreator
        With tIRedView
            mHasHeatMap = .HasHeatMap
            ' The heat map is wrapped only when present, so P_HeatMap stays Nothing otherwise;
            ' check P_HasHeatMap first.
            If .HasHeatMap Then
                mHeatMap = New WP_DL_IImage(.HeatMap)
            End If
            Dim wpRegionArray As New List(Of WP_DL_IRegion)
            For Each region As IRegion In .Regions
                wpRegionArray.Add(New WP_DL_IRegion(region))
            Next
            mRegions = New ReadOnlyCollection(Of WP_DL_IRegion)(wpRegionArray)
            mScore = .Score
            Dim wpMapArray As New List(Of WP_DL_IMap)
            For Each map As IMap In .ScoreMaps
                wpMapArray.Add(New WP_DL_IMap(map))
            Next
            mScoreMaps = New ReadOnlyCollection(Of WP_DL_IMap)(wpMapArray)
            ' The threshold here is an interval with lower and upper bounds, unlike the single
            ' Double of the green view.
            mThreshold = New WP_DL_Interval(.Threshold)
        End With
    End Sub
    ReadOnly Property P_HasHeatMap As Boolean
        Get
            Return mHasHeatMap
        End Get
    End Property
    ReadOnly Property P_HeatMap As WP_DL_IImage
        Get
            Return mHeatMap
        End Get
    End Property
    ReadOnly Property P_Regions As ReadOnlyCollection(Of WP_DL_IRegion)
        Get
            Return mRegions
        End Get
    End Property
    ReadOnly Property P_Score As Double
        Get
            Return mScore
        End Get
    End Property
    ReadOnly Property P_ScoreMaps As ReadOnlyCollection(Of WP_DL_IMap)
        Get
            Return mScoreMaps
        End Get
    End Property
    ReadOnly Property P_Threshold As WP_DL_Interval
        Get
            Return mThreshold
        End Get
    End Property
End Class
