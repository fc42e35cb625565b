' Wraps a ViDi2 map as its name, its scale and its image data, with the data converted into a
' WP_DL_IImage at construction. WP_DL_IRedView builds one of these for each score map.
Imports ViDi2

Public Class WP_DL_IMap
    Private mData As WP_DL_IImage
    Private mName As String
    Private mScale As Double
    ReadOnly Property P_Data As WP_DL_IImage
        Get
            Return mData
        End Get
    End Property
    ReadOnly Property P_Name As String
        Get
            Return mName
        End Get
    End Property
    ReadOnly Property P_Scale As Double
        Get
            Return mScale
        End Get
    End Property
    Public Sub New(tIMap As ViDi2.IMap)
        With tIMap
            mData = New WP_DL_IImage(.Data)
            mName = .Name
            mScale = .Scale
        End With
    End Sub
End Class
