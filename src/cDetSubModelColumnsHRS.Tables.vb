Option Compare Text
Option Explicit On
Option Strict On

Partial Public Class cDetSubModelColumnsHRS

    ''' <summary>
    ''' The steel column elevation table: a row per story, top story first, and a column per
    ''' master column stack headed by its caption; a cell holds the section of that stack's
    ''' column in that story and is blank where the stack has none.
    ''' </summary>
    Private Function GenerateElevationTable(ByVal inView As cDetBaseView) As FunctionResponse
        Dim mStorys As sEDStorys = cAppDet.DetModel.Storys
        Dim nStorys As Integer = mStorys.Count
        ' Starts as an empty array and grows by one slot for each master stack found; non-master
        ' stacks get no table column.
        Dim stacks(-1) As cDetObjColumnStackHRS
        For j As Integer = 0 To myObjs.Count - 1
            ' DirectCast throws InvalidCastException if any object in myObjs is not a
            ' cDetObjColumnStackHRS.
            Dim tmpColumn As cDetObjColumnStackHRS = DirectCast(myObjs.Item(j), cDetObjColumnStackHRS)
            If tmpColumn.IsMaster Then
                ReDim Preserve stacks(stacks.Length)
                stacks(stacks.Length - 1) = tmpColumn
            End If
        Next
        ' One column for the story names plus one per master stack; with no master stacks, only
        ' the Story column is left.
        Dim nCols As Integer = stacks.Length + 1
        Dim nRows As Integer = nStorys + 1
        ' Sizes match the DefineColumn and DefineRow widths and heights below: for 3 stacks and 10
        ' stories, w = 1.0 + 3.75 = 4.75 and h = 0.5 + 3.0 = 3.5.
        Dim w As Double = 1.0 + 1.25 * stacks.Length
        Dim h As Double = 0.5 + 0.3 * nStorys

        Dim gt As New cGrEntTable(0, 0, w, h, nRows, nCols, True, True, True, "1111", False)
        gt.HeaderLines = 1
        gt.UseAllCapText = False
        gt.Caption = inView.Caption
        gt.DefineColumn(1, 1.0, "Story", HorAlignTypes.Left)
        Dim texts(nCols - 1) As String
        texts(0) = "Story"
        For c As Integer = 1 To stacks.Length
            gt.DefineColumn(c + 1, 1.25, stacks(c - 1).Caption, HorAlignTypes.Mid)
            texts(c) = stacks(c - 1).Caption
        Next
        gt.DefineRow(1, 0.5, VerAlignTypes.Mid, texts)
        For i As Integer = 1 To nStorys
            texts = New String(nCols - 1) {}
            texts(0) = mStorys.Item(i).IDName
            For c As Integer = 1 To stacks.Length
                Dim tmpSDColumn As sEDColumnStackHRS = stacks(c - 1).SDColumnObject
                texts(c) = ""
                For k As Integer = 1 To tmpSDColumn.Columns.Count
                    ' Matches by the story's index in the model's story list; the first column
                    ' found wins, and the cell stays blank if none is found.
                    If tmpSDColumn.Columns(k).StoryID = i Then
                        texts(c) = tmpSDColumn.Columns(k).XSection.IDName
                        Exit For
                    End If
                Next
            Next
            gt.DefineRow(i + 1, 0.3, VerAlignTypes.Mid, texts)
        Next

        ' The view's own caption is hidden because the table carries it; the entity list is
        ' updated before the bounds are computed.
        Dim tView As New sView2D(inView.Caption)
        tView.Caption.Visible = False
        tView.Tables.Add(gt.TextTable)
        tView.UpdateEntitiesList()
        tView.ComputeBounds()
        inView.View2D = tView
        Return FunctionResponse.OK
    End Function

End Class
