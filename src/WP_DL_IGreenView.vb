' Wraps a ViDi2 green view. The constructor copies the best tag, exclusive flag, tag list and
' threshold into wrapper types for read-only access. It also keeps the original view, so the two
' graphic methods can build VisionPro graphics from it later through one shared graphic creator.
' The view fields common to all views come from WP_DL_IView.
Imports System.Collections.ObjectModel
Imports Cognex.VisionPro
Imports ViDi2
Imports ViDi2.VisionPro.Records

Public Class WP_DL_IGreenView
    Inherits WP_DL_IView
    Private mBestTag As WP_DL_ITag
    Private mExclusive As Boolean
    Private mTags As ReadOnlyCollection(Of WP_DL_ITag)
    Private mThreshold As Double

    ''' <summary>
    ''' Kept after construction because the graphic methods read tags from this live view, not from
    ''' the copies in mTags and mBestTag.
    ''' </summary>
    Private mIGreenView As ViDi2.IGreenView
    Private create As DefaultGreenToolGraphicCreator

    ''' <summary>
    ''' Builds one graphic per tag of the stored view, each with a default ViDi2.Point. Any
    ''' exception is swallowed and the graphics added before it are returned, so a failure on the
    ''' third of five tags yields two.
    ''' </summary>
    Function GetGraphicsFromAllTags() As CogGraphicCollection
        Dim CogGraphicsRslt As New CogGraphicCollection
        Try
            With mIGreenView
                For Each tag As ViDi2.ITag In .Tags
                    CogGraphicsRslt.Add(create.CreateTagGraphic(tag, mIGreenView, New ViDi2.Point))
                Next
            End With
        Catch
        End Try
        Return CogGraphicsRslt
    End Function

    ''' <summary>
    ''' Returns Nothing when creating the best-tag graphic throws.
    ''' </summary>
    Function GetGraphicFromBestTag() As ICogGraphic
        Dim CogGraphicsRslt As ICogGraphic = Nothing
        Try
            CogGraphicsRslt = create.CreateTagGraphic(mIGreenView.BestTag, mIGreenView, New ViDi2.Point)
        Catch
        End Try
        Return CogGraphicsRslt
    End Function

    Public Sub New(ByVal tIGreenView As ViDi2.IGreenView)
        MyBase.New(tIGreenView)
        mIGreenView = tIGreenView
        create = New DefaultGreenToolGraphicCreator
        With tIGreenView
            mBestTag = New WP_DL_ITag(.BestTag)
            mExclusive = .Exclusive
            Dim wpTagArray As New List(Of WP_DL_ITag)
            For Each tag As ViDi2.ITag In .Tags
                wpTagArray.Add(New WP_DL_ITag(tag))
            Next
            ' The wrapper list is exposed read-only, so callers cannot add or remove tags.
            mTags = New ReadOnlyCollection(Of WP_DL_ITag)(wpTagArray)
            mThreshold = .Threshold
        End With
    End Sub
    ReadOnly Property P_BestTag As WP_DL_ITag
        Get
            Return mBestTag
        End Get
    End Property
    ReadOnly Property P_Exclusive As Boolean
        Get
            Return mExclusive
        End Get
    End Property
    ReadOnly Property P_Tags As ReadOnlyCollection(Of WP_DL_ITag)
        Get
            Return mTags
        End Get
    End Property
    ReadOnly Property P_Threshold As Double
        Get
            Return mThreshold
        End Get
    End Property
End Class
