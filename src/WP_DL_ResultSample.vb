' Turns the markings of one ViDi2 sample into wrapper views and, when asked, into VisionPro
' records and graphics. The caller builds it from a sample and its image, then calls a Creat
' method for each tool. Each call looks up the marking by tool name, rebuilds the view list for
' that tool type and, if requested, builds a tool record and flattens the graphics of its
' sub-records. The Get functions return whatever earlier calls stored, so they return Nothing
' until the matching Creat call has run.
Imports Cognex.VisionPro
Imports Cognex.VisionPro.Implementation
Imports Cognex.VisionPro.ImageFile
Imports ViDi2
Imports ViDi2.VisionPro

Public Class WP_DL_ResultSample

    Private tSample As ViDi2.ISample
    ''' <summary>
    ''' Overwritten by every Creat call, even one that fails later.
    ''' </summary>
    Private tImarking As ViDi2.IMarking
    Private tImage As ViDi2.IImage

    ''' <summary>
    ''' One list per tool type. A Creat call replaces only its own list, so lists from earlier calls
    ''' for other tools can still be read.
    ''' </summary>
    Private tIBlueViews As List(Of WP_DL_IBlueView)
    Private tIBlueReadViews As List(Of WP_DL_IBlueView)
    Private tIGreenViews As List(Of WP_DL_IGreenView)
    Private tIRedViews As List(Of WP_DL_IRedView)

    ''' <summary>
    ''' The record and graphics are shared by all tool types and are replaced only when a Creat call
    ''' asks for them. So after CreatRedToolResult(..., True) and then CreatBlueToolResult(...)
    ''' without the flag, GetRecord still returns the red record.
    ''' </summary>
    Private tToolRecord As ICogRecord
    Private tToolGraphics As CogGraphicCollection

    Public Sub New(InSample As ViDi2.ISample, InImage As ViDi2.IImage)
        tSample = InSample
        tImage = InImage
    End Sub
    ''' <summary>
    ''' Lists the sample's marking keys, each followed by a newline. For example, keys Analyze and
    ''' Read give "Analyze", newline, "Read", newline, ending with a newline. On error, the names
    ''' gathered so far are returned, or an empty string if there are none.
    ''' </summary>
    Function GetToolNames() As String
        Dim ToolNames As String = ""
        Try
            With tSample
                For Each toolKey As String In .Markings.Keys
                    ToolNames = String.Concat(ToolNames, toolKey, vbNewLine)
                Next
            End With
        Catch
        End Try
        Return ToolNames

    End Function

    ''' <summary>
    ''' Returns False if any step throws, for example when the marking lookup fails. Fields set
    ''' before the failure, such as tImarking or a partly filled tIRedViews, are left as they are.
    ''' </summary>
    Function CreatRedToolResult(Optional toolName As String = "Analyze", Optional CreatRecordAndGetGraphics As Boolean = False) As Boolean
        Try
            tImarking = tSample.Markings.Item(toolName)
            tIRedViews = New List(Of WP_DL_IRedView)
            For Each view As ViDi2.IRedView In tImarking.Views
                tIRedViews.Add(New WP_DL_IRedView(view))
            Next

            If CreatRecordAndGetGraphics Then
                ' Heat-map visibility is switched on only when the record reports a heat map, and
                ' this happens before its graphics are collected.
                Dim tRedRecord As New RedToolRecord(tImarking, tImage, toolName, True)
                If tRedRecord.HasHeatMap Then tRedRecord.SetHeatMapGraphicsVisibility(True)
                tToolRecord = tRedRecord
                tToolGraphics = GetGraphicsFromRecord(tToolRecord)
            End If
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Same flow as the red variant, for Localize markings, but without the heat-map step.
    ''' </summary>
    Function CreatBlueToolResult(Optional toolName As String = "Localize", Optional CreatRecordAndGetGraphics As Boolean = False) As Boolean
        Try
            tImarking = tSample.Markings.Item(toolName)
            tIBlueViews = New List(Of WP_DL_IBlueView)
            For Each view As ViDi2.IBlueView In tImarking.Views
                tIBlueViews.Add(New WP_DL_IBlueView(view))
            Next

            If CreatRecordAndGetGraphics Then
                tToolRecord = New BlueToolRecord(tImarking, tImage, toolName)
                tToolGraphics = GetGraphicsFromRecord(tToolRecord)
            End If
        Catch
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same flow for Read markings, but the views go into tIBlueReadViews, so a Localize result and
    ''' a Read result can be held side by side.
    ''' </summary>
    Function CreatBlueReadToolResult(Optional toolName As String = "Read", Optional CreatRecordAndGetGraphics As Boolean = False) As Boolean
        Try
            tImarking = tSample.Markings.Item(toolName)
            tIBlueReadViews = New List(Of WP_DL_IBlueView)
            For Each view As ViDi2.IBlueView In tImarking.Views
                tIBlueReadViews.Add(New WP_DL_IBlueView(view))
            Next

            If CreatRecordAndGetGraphics Then
                tToolRecord = New BlueToolRecord(tImarking, tImage, toolName)
                tToolGraphics = GetGraphicsFromRecord(tToolRecord)
            End If
        Catch
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same flow for Classify markings, filling tIGreenViews.
    ''' </summary>
    Function CreatGreenToolResult(Optional toolName As String = "Classify", Optional CreatRecordAndGetGraphics As Boolean = False) As Boolean
        Try
            tImarking = tSample.Markings.Item(toolName)
            tIGreenViews = New List(Of WP_DL_IGreenView)
            For Each view As ViDi2.IGreenView In tImarking.Views
                tIGreenViews.Add(New WP_DL_IGreenView(view))
            Next

            If CreatRecordAndGetGraphics Then
                tToolRecord = New GreenToolRecord(tImarking, tImage, toolName)
                tToolGraphics = GetGraphicsFromRecord(tToolRecord)
            End If
        Catch
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Picks the branch from the marking's own ToolType, not from the caller's choice, so the tool
    ''' name need not match any default. A ToolType outside the four cases leaves all lists
    ''' untouched and still returns True.
    ''' </summary>
    Function CreatToolResult(toolName As String, Optional CreatRecordAndGetGraphics As Boolean = False) As Boolean
        Try
            tImarking = tSample.Markings.Item(toolName)
            Select Case tImarking.ToolType
                Case ToolType.Localize
                    tIBlueViews = New List(Of WP_DL_IBlueView)
                    For Each view As ViDi2.IBlueView In tImarking.Views
                        tIBlueViews.Add(New WP_DL_IBlueView(view))
                    Next

                    If CreatRecordAndGetGraphics Then
                        tToolRecord = New BlueToolRecord(tImarking, tImage, toolName)
                        tToolGraphics = GetGraphicsFromRecord(tToolRecord)
                    End If
                Case ToolType.Read
                    tIBlueReadViews = New List(Of WP_DL_IBlueView)
                    For Each view As ViDi2.IBlueView In tImarking.Views
                        tIBlueReadViews.Add(New WP_DL_IBlueView(view))
                    Next

                    If CreatRecordAndGetGraphics Then
                        tToolRecord = New BlueToolRecord(tImarking, tImage, toolName)
                        tToolGraphics = GetGraphicsFromRecord(tToolRecord)
                    End If
                Case ToolType.Classify
                    tIGreenViews = New List(Of WP_DL_IGreenView)
                    For Each view As ViDi2.IGreenView In tImarking.Views
                        tIGreenViews.Add(New WP_DL_IGreenView(view))
                    Next

                    If CreatRecordAndGetGraphics Then
                        tToolRecord = New GreenToolRecord(tImarking, tImage, toolName)
                        tToolGraphics = GetGraphicsFromRecord(tToolRecord)
                    End If
                Case ToolType.Analyze
                    tIRedViews = New List(Of WP_DL_IRedView)
                    For Each view As ViDi2.IRedView In tImarking.Views
                        tIRedViews.Add(New WP_DL_IRedView(view))
                    Next

                    If CreatRecordAndGetGraphics Then
                        Dim tRedRecord As New RedToolRecord(tImarking, tImage, toolName, True)
                        If tRedRecord.HasHeatMap Then tRedRecord.SetHeatMapGraphicsVisibility(True)
                        tToolRecord = tRedRecord
                        tToolGraphics = GetGraphicsFromRecord(tToolRecord)
                    End If
            End Select
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the stored list itself. It is Nothing until a Localize result has been built.
    ''' </summary>
    Function GetBlueViews() As List(Of WP_DL_IBlueView)
        Return tIBlueViews
    End Function
    Function GetBlueReadViews() As List(Of WP_DL_IBlueView)
        Return tIBlueReadViews
    End Function
    Function GetGreenViews() As List(Of WP_DL_IGreenView)
        Return tIGreenViews
    End Function
    Function GetRedViews() As List(Of WP_DL_IRedView)
        Return tIRedViews
    End Function
    Function GetRecord() As ICogRecord
        Return tToolRecord
    End Function
    Function GetGraphics() As CogGraphicCollection
        Return tToolGraphics
    End Function


    ''' <summary>
    ''' Collects graphics from the direct sub-records only. An ICogGraphic content is added as it
    ''' is, a CogGraphicCollection is flattened one level, and any other content is skipped. The
    ''' ICogGraphic test comes first, so a content that passes it is added as a single item.
    ''' </summary>
    Private Shared Function GetGraphicsFromRecord(InRecord As ICogRecord) As CogGraphicCollection
        Dim tCogGraphics As New CogGraphicCollection

        For Each record As ICogRecord In InRecord.SubRecords
            If TypeOf record.Content Is ICogGraphic Then
                tCogGraphics.Add(CType(record.Content, ICogGraphic))
            ElseIf TypeOf record.Content Is CogGraphicCollection Then
                Dim myGraphics As CogGraphicCollection = CType(record.Content, CogGraphicCollection)
                For Each graphic As ICogGraphic In myGraphics
                    tCogGraphics.Add(graphic)
                Next
            End If
        Next
        Return tCogGraphics
    End Function

    ''' <summary>
    ''' Same filtering as GetGraphicsFromRecord, but over a given set of records instead of one
    ''' record's sub-records.
    ''' </summary>
    Private Shared Function GetGraphicsFromRecords(InRecord As ICogRecords) As CogGraphicCollection
        Dim tCogGraphics As New CogGraphicCollection

        For Each record As ICogRecord In InRecord
            If TypeOf record.Content Is ICogGraphic Then
                tCogGraphics.Add(CType(record.Content, ICogGraphic))
            ElseIf TypeOf record.Content Is CogGraphicCollection Then
                Dim myGraphics As CogGraphicCollection = CType(record.Content, CogGraphicCollection)
                For Each graphic As ICogGraphic In myGraphics
                    tCogGraphics.Add(graphic)
                Next
            End If
        Next
        Return tCogGraphics
    End Function

    ''' <summary>
    ''' Creates the tool's last-run record, picks its sub-record named InName ("InputImage" by
    ''' default), and gathers the graphics held in that sub-record's children.
    ''' </summary>
    Public Shared Function GetGraphicsFromCogToolLastRun(InICogTool As Cognex.VisionPro.ICogTool, Optional InName As String = "InputImage") As Cognex.VisionPro.CogGraphicCollection
        Return GetGraphicsFromRecords(InICogTool.CreateLastRunRecord.SubRecords(InName).SubRecords)
    End Function
End Class
