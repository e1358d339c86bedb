' Builds a sample RangeDescriptor and shows its text form in a message box.
Imports Landador.Driver.Cosem

Module DemoModule

    Public Initialized As Boolean

    Public Sub ShowRangeDescriptorDemo()
        Dim capobj As New CaptureObject()
        With capobj
            .ClassID = 8
            .LogicalName.Value = {0, 0, 1, 0, 0, 255}
            .AttributeIndex = 2
            .DataIndex = 0
        End With
        Dim rangeStart As New TypeDateTime()
        ' The range covers the last 24 hours; Now is read twice, so the end is slightly later than
        ' one day after the start.
        rangeStart.Value = Now.AddDays(-1)
        Dim rangeTo As New TypeDateTime()
        rangeTo.Value = Now
        Dim rangedesc As New RangeDescriptor()
        With rangedesc
            .RestrictingObject = capobj
            .FromValue.Value = rangeStart
            .ToValue.Value = rangeTo
        End With
        MsgBox(rangedesc.ToString())
    End Sub

End Module
