' Holds the color, name and score of a single ViDi2 tag, copied at construction. WP_DL_IGreenView
' creates one for its best tag and one for each entry in its tag list.
Imports ViDi2

Public Class WP_DL_ITag
    Private mColor As String
    Private mName As String
    Private mScore As Double
    ReadOnly Property P_Color As String
        Get
            Return mColor
        End Get
    End Property
    ReadOnly Property P_Name As String
        Get
            Return mName
        End Get
    End Property
    ReadOnly Property P_Score As Double
        Get
            Return mScore
        End Get
    End Property
    Public Sub New(tITag As ViDi2.ITag)
        With tITag
            mColor = .Color
            mName = .Name
            mScore = .Score
        End With
    End Sub
End Class
