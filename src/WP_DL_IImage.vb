' Holds the bitmap, channel depth, channel count, size and lock data read from a ViDi2 image once,
' in the constructor, and exposes them through read-only properties. Later changes to the source
' image's numeric values are not seen here.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports ViDi2

Public Class WP_DL_IImage
    Private mBitmap As Bitmap
    Private mChannelDepth As WP_DL_ImageChannelDepth
    Private mChannels As Integer
    Private mHeight As Integer
    Private mLock As WP_DL_IImageLock
    Private mWidth As Integer
    Public Sub New(tIImage As ViDi2.IImage)
        With tIImage
            mBitmap = .Bitmap
            mChannelDepth = .ChannelDepth
            mChannels = .Channels
            mHeight = .Height
            ' Reads the source's Lock during construction and wraps its pixel pointer and step in
            ' a WP_DL_IImageLock.
            mLock = New WP_DL_IImageLock(.Lock)
            mWidth = .Width
        End With
    End Sub
    ReadOnly Property P_Bitmap As Bitmap
        Get
            Return mBitmap
        End Get
    End Property
    ReadOnly Property P_ChannelDepth As WP_DL_ImageChannelDepth
        Get
            Return mChannelDepth
        End Get
    End Property
    ReadOnly Property P_Channels As Integer
        Get
            Return mChannels
        End Get
    End Property
    ReadOnly Property P_Heitght As Integer
        Get
            Return mHeight
        End Get
    End Property
    ReadOnly Property P_Lock As WP_DL_IImageLock
        Get
            Return mLock
        End Get
    End Property
    ReadOnly Property P_Width As Integer
        Get
            Return mWidth
        End Get
    End Property
End Class
