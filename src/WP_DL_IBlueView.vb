' Copies the features, matches and orientation/scale flags of a ViDi2 blue view into read-only
' objects built on WPF Point, Size and Matrix types, and draws VisionPro graphics from the live
' view on demand. The WP_DL_IBlueView constructor wraps each ViDi2 feature in a WP_DL_IFeature and
' each match in a WP_DL_IMatch, and each match also wraps its own features. Every snapshot field
' is set only in a constructor and is only read afterwards. The graphic methods keep reading
' through the stored ViDi2 view reference, and they swallow any exception, so a failure yields a
' partial collection or Nothing.
Imports Cognex.VisionPro
Imports ViDi2.VisionPro
Imports ViDi2.VisionPro.Records

''' <summary>
''' Read-only copy of one ViDi2 feature, whose fields are assigned only in the constructor.
''' </summary>
Public Class WP_DL_IFeature
    Private mAngle As Double
    Private mName As String
    Private mPosition As Windows.Point
    Private mScore As Double
    Private mSize As Windows.Size

    ''' <summary>
    ''' Position and size are rebuilt from their X/Y and Width/Height parts as WPF values. The WPF
    ''' Size constructor throws if the source width or height is negative.
    ''' </summary>
    Public Sub New(ByVal tIFeature As ViDi2.IFeature)
        With tIFeature
            mAngle = .Angle
            mName = .Name
            mPosition = New Windows.Point(.Position.X, .Position.Y)
            mScore = .Score
            mSize = New Windows.Size(.Size.Width, .Size.Height)
        End With

    End Sub
    Public ReadOnly Property P_Angle As Double
        Get
            Return mAngle
        End Get
    End Property
    Public ReadOnly Property P_Name As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property P_Position As Windows.Point
        Get
            Return mPosition
        End Get
    End Property
    Public ReadOnly Property P_Score As Double
        Get
            Return mScore
        End Get
    End Property
    Public ReadOnly Property P_Size As Windows.Size
        Get
            Return mSize
        End Get
    End Property
End Class
''' <summary>
''' Read-only copy of one ViDi2 match, including its nested features, outline points and pose.
''' </summary>
Public Class WP_DL_IMatch
    Private mAspectRatio As Double
    Private mFeatures As Collections.ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)
    Private mFeatureString As String
    Private mModelName As String
    Private mOrientation As Double
    Private mPoints As Collections.ObjectModel.ReadOnlyCollection(Of Windows.Point)
    Private mPose As Windows.Media.Matrix
    Private mPosition As Windows.Point
    Private mScale As Double
    Private mScore As Double
    Private mShear As Double

    Public Sub New(ByVal tIMatch As ViDi2.IMatch)

        With tIMatch
            mAspectRatio = .AspectRatio

            ' Each nested feature goes through the WP_DL_IFeature constructor. A match with no
            ' features gives an empty read-only collection, not Nothing.
            Dim lsFeatures As New List(Of WP_DL_IFeature)
            For Each f As ViDi2.IFeature In .Features
                lsFeatures.Add(New WP_DL_IFeature(f))
            Next
            mFeatures = New ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)(lsFeatures)

            mFeatureString = .FeatureString
            mModelName = .ModelName
            mOrientation = .Orientation

            Dim lsPoints As New List(Of Windows.Point)
            For Each p As ViDi2.Point In .Points
                lsPoints.Add(New Windows.Point(p.X, p.Y))
            Next
            mPoints = New ObjectModel.ReadOnlyCollection(Of Windows.Point)(lsPoints)

            ' mPose is a field holding a Matrix structure, so setting its members changes the
            ' stored value. The same assignments made through P_Pose would change only a returned
            ' copy.
            mPose = New Windows.Media.Matrix
            mPose.M11 = .Pose.M11
            mPose.M12 = .Pose.M12
            mPose.M21 = .Pose.M21
            mPose.M22 = .Pose.M22
            mPose.OffsetX = .Pose.OffsetX
            mPose.OffsetY = .Pose.OffsetY

            mPosition = New Windows.Point(.Position.X, .Position.Y)
            mScale = .Scale
            mScore = .Score
            mShear = .Shear
        End With
    End Sub

    Public ReadOnly Property P_AspectRatio As Double
        Get
            Return mAspectRatio
        End Get
    End Property
    Public ReadOnly Property P_Features As ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)
        Get
            Return mFeatures
        End Get
    End Property
    Public ReadOnly Property P_FeatureString As String
        Get
            Return mFeatureString
        End Get
    End Property
    ''' <summary>
    ''' Returns the model name held in mModelName.
    ''' </summary>
    Public ReadOnly Property P_ModeName As String
        Get
            Return mModelName
        End Get
    End Property
    Public ReadOnly Property P_Orientation As Double
        Get
            Return mOrientation
        End Get
    End Property
    Public ReadOnly Property P_Points As Collections.ObjectModel.ReadOnlyCollection(Of Windows.Point)
        Get
            Return mPoints
        End Get
    End Property
    Public ReadOnly Property P_Pose As Windows.Media.Matrix
        Get
            Return mPose
        End Get
    End Property
    Public ReadOnly Property P_Position As Windows.Point
        Get
            Return mPosition
        End Get
    End Property
    Public ReadOnly Property P_Scale As Double
        Get
            Return mScale
        End Get
    End Property
    Public ReadOnly Property P_Score As Double
        Get
            Return mScore
        End Get
    End Property
    Public ReadOnly Property P_Shear As Double
        Get
            Return mShear
        End Get
    End Property
End Class
''' <summary>
''' Combines the snapshot of a blue view with graphic helpers that read the live ViDi2 view passed
''' to the constructor.
''' </summary>
Public Class WP_DL_IBlueView
    Inherits WP_DL_IView

    Private mFeatures As Collections.ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)
    Private mMatches As Collections.ObjectModel.ReadOnlyCollection(Of WP_DL_IMatch)
    Private mOrientedFeatures As Boolean
    Private mScaledFeatures As Boolean
    Private mIBlueView As ViDi2.IBlueView

    ''' <summary>
    ''' Created in the constructor; every graphic method uses it.
    ''' </summary>
    Private create As DefaultBlueToolGraphicCreator

    ''' <summary>
    ''' Any exception stops the loop, so the returned collection holds only the graphics added
    ''' before the failure.
    ''' </summary>
    Public Function GetGraphicsFromAllFeatures() As CogGraphicCollection
        Dim coll As New CogGraphicCollection
        Try
            For Each tIFeature As ViDi2.IFeature In mIBlueView.Features
                coll.Add(create.CreateFeatureGraphics(tIFeature, mIBlueView))
            Next
        Catch
        End Try
        Return coll
    End Function
    ''' <summary>
    ''' With two features, i = 2 raises an exception that is caught, so the method returns Nothing;
    ''' any other failure also gives Nothing.
    ''' </summary>
    Public Function GetGraphicFromFeature(Optional ByVal i As Integer = 0) As ICogGraphic
        Dim graph As ICogGraphic = Nothing
        Try
            graph = create.CreateFeatureGraphics(mIBlueView.Features(i), mIBlueView)
        Catch
        End Try
        Return graph
    End Function
    ''' <summary>
    ''' As with features, an exception ends the loop and the method returns the graphics already
    ''' made.
    ''' </summary>
    Public Function GetGraphicsFromAllMatchs() As CogGraphicCollection
        Dim coll As New CogGraphicCollection
        Try
            For Each tIMatch As ViDi2.IMatch In mIBlueView.Matches
                coll.Add(create.CreateModelGraphic(tIMatch, mIBlueView))
            Next
        Catch
        End Try
        Return coll
    End Function
    ''' <summary>
    ''' An index out of range or a failed graphic gives Nothing, never an exception.
    ''' </summary>
    Public Function GetGraphicFromMatch(Optional ByVal i As Integer = 0) As ICogGraphic
        Dim graph As ICogGraphic = Nothing
        Try
            graph = create.CreateModelGraphic(mIBlueView.Matches(i), mIBlueView)
        Catch
        End Try
        Return graph
    End Function

    ''' <summary>
    ''' The base class gets the view first. Then the reference and the graphic creator are stored,
    ''' so they exist before any graphic method is called.
    ''' </summary>
    Public Sub New(ByVal tIBlueView As ViDi2.IBlueView)
        MyBase.New(tIBlueView)

        mIBlueView = tIBlueView
        create = New DefaultBlueToolGraphicCreator

        With tIBlueView
            Dim lsFeatures As New List(Of WP_DL_IFeature)
            For Each f As ViDi2.IFeature In .Features
                lsFeatures.Add(New WP_DL_IFeature(f))
            Next
            mFeatures = New ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)(lsFeatures)

            Dim lsMatches As New List(Of WP_DL_IMatch)
            For Each m As ViDi2.IMatch In .Matches
                lsMatches.Add(New WP_DL_IMatch(m))
            Next
            mMatches = New ObjectModel.ReadOnlyCollection(Of WP_DL_IMatch)(lsMatches)

            ' Copied as plain Booleans, so later changes to the source view are not seen here.
            mOrientedFeatures = .OrientedFeatures
            mScaledFeatures = .ScaledFeatures
        End With
    End Sub

    Public ReadOnly Property P_Features As ObjectModel.ReadOnlyCollection(Of WP_DL_IFeature)
        Get
            Return mFeatures
        End Get
    End Property
    Public ReadOnly Property P_Matches As ObjectModel.ReadOnlyCollection(Of WP_DL_IMatch)
        Get
            Return mMatches
        End Get
    End Property
    Public ReadOnly Property P_OrientedFeatures As Boolean
        Get
            Return mOrientedFeatures
        End Get
    End Property
    Public ReadOnly Property P_ScaledFeatures As Boolean
        Get
            Return mScaledFeatures
        End Get
    End Property
End Class
