' Copies the lower and upper bounds of a ViDi2 interval into Doubles, for use as the threshold of
' WP_DL_IRedView. The two bounds are not checked against each other.
Imports ViDi2

Public Class WP_DL_Interval
    Private mLower As Double
    Private mUpper As Double
    ReadOnly Property P_Lower As Double
        Get
            Return mLower
        End Get
    End Property
    ReadOnly Property P_Upper As Double
        Get
            Return mUpper
        End Get
    End Property
    Public Sub New(tInterval As ViDi2.Interval)
        With tInterval
            mLower = .Lower
            mUpper = .Upper
        End With
    End Sub
End Class
