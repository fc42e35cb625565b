' Base wrapper for the green and red views. It copies the group, mask flag, invalid message,
' optional mask, pose and size of a ViDi2 view, turning the pose and size into WPF types.
Imports System.Windows
Imports System.Windows.Media

Public Class WP_DL_IView
    Private mGroup As String
    Private mHasMask As Boolean
    Private mInvalidMessage As String
    Private mMask As WP_DL_IImage
    Private mPose As Matrix
    Private mSize As Size
    Private mIView As ViDi2.IView
    Sub New(ByVal tIView As ViDi2.IView)
        mIView = tIView
        With tIView
            mGroup = .Group
            mHasMask = .HasMask
            mInvalidMessage = .InvalidMessage
            ' The mask is wrapped only when HasMask is True; otherwise P_Mask is Nothing.
            If .HasMask Then
                mMask = New WP_DL_IImage(.Mask)
            End If
            ' The pose is copied term by term into a WPF Matrix: the four linear terms plus the
            ' two offsets. For example, a pose with OffsetX 10 and OffsetY 5 maps the point (0, 0)
            ' to (10, 5).
            mPose = New Matrix
            With mPose
                .M11 = tIView.Pose.M11
                .M12 = tIView.Pose.M12
                .M21 = tIView.Pose.M21
                .M22 = tIView.Pose.M22
                .OffsetX = tIView.Pose.OffsetX
                .OffsetY = tIView.Pose.OffsetY
            End With
            mSize = New Size(.Size.Width, .Size.Height)
        End With
    End Sub
    ReadOnly Property P_Group As String
        Get
            Return mGroup
        End Get
    End Property
    ReadOnly Property P_HasMask As Boolean
        Get
            Return mHasMask
        End Get
    End Property
    ReadOnly Property P_InvalidMessage As String
        Get
            Return mInvalidMessage
        End Get
    End Property
    ReadOnly Property P_Mask As WP_DL_IImage
        Get
            Return mMask
        End Get
    End Property
    ReadOnly Property P_Pose As Matrix
        Get
            Return mPose
        End Get
    End Property
    ReadOnly Property P_Size As Size
        Get
            Return mSize
        End Get
    End Property
End Class
