' Stand-in for the vision library's graphics, records and tools (namespace Cognex.VisionPro):
' only what src/ calls, and one plain tool whose last-run record holds the graphics it is given.
Namespace Cognex.VisionPro

    ''' <summary>
    ''' What every overlay graphic implements.
    ''' </summary>
    Public Interface ICogGraphic
    End Interface

    Public Class CogGraphicCollection
        Inherits List(Of ICogGraphic)
    End Class

    Public Interface ICogRecord
        ReadOnly Property Content As Object
        ReadOnly Property SubRecords As ICogRecords
    End Interface

    ''' <summary>
    ''' Sub-records in order; (name) gives the one of that name and throws when there is none.
    ''' </summary>
    Public Class ICogRecords
        Inherits List(Of CogRecord)

        Default Public Overloads ReadOnly Property Item(name As String) As CogRecord
            Get
                Return First(Function(r) r.Name = name)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The one record class: a name, a content and sub-records.
    ''' </summary>
    Public Class CogRecord
        Implements ICogRecord

        Public ReadOnly Property Name As String
        Public ReadOnly Property Content As Object Implements ICogRecord.Content
        Public ReadOnly Property SubRecords As New ICogRecords Implements ICogRecord.SubRecords

        Public Sub New(name As String, content As Object)
            Me.Name = name
            Me.Content = content
        End Sub
    End Class

    Public Interface ICogTool
        Function CreateLastRunRecord() As ICogRecord
    End Interface

    ''' <summary>
    ''' A plain tool: its last-run record has a sub-record "InputImage" with the input image as
    ''' content and one sub-record for each result graphic.
    ''' </summary>
    Public Class PlainTool
        Implements ICogTool

        Public Property InputImage As Object
        Public Property Graphics As New CogGraphicCollection

        Public Function CreateLastRunRecord() As ICogRecord Implements ICogTool.CreateLastRunRecord
            Dim inputRecord As New CogRecord("InputImage", InputImage)
            For Each graphic As ICogGraphic In Graphics
                inputRecord.SubRecords.Add(New CogRecord("Graphic", graphic))
            Next
            Dim lastRun As New CogRecord("LastRun", Nothing)
            lastRun.SubRecords.Add(inputRecord)
            Return lastRun
        End Function
    End Class

End Namespace
