' Stores the pixel pointer and row step read from a ViDi2 image lock at construction. The pointer
' is kept as a raw IntPtr value, and no reference to the lock itself is kept.
Imports ViDi2

Public Class WP_DL_IImageLock
    Private mPixelData As IntPtr
    Private mStep As Integer

    ReadOnly Property P_PixelData As IntPtr
        Get
            Return mPixelData
        End Get
    End Property
    ReadOnly Property P_Step As Integer
        Get
            Return mStep
        End Get
    End Property
    Public Sub New(tIImageLock As ViDi2.IImageLock)
        With tIImageLock
            mPixelData = .PixelData
            mStep = .Step
        End With
    End Sub
End Class
