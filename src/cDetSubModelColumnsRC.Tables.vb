Option Compare Text
Option Explicit On
Option Strict On

Partial Public Class cDetSubModelColumnsRC

    ''' <summary>
    ''' The column section table: a row per story, top story first, and a column per master
    ''' column stack headed by its caption. Each run of stories with the same bar layout shows its
    ''' section with bars, ties and callouts (cDetObjColumnStackRC.GenerateSectionViewsForTable)
    ''' over the rows of the stories it covers. A section whose stories lie outside the model's
    ''' stories is left out.
    ''' </summary>
    Private Function GenerateColumnSectionTable(ByVal inView As cDetBaseView) As FunctionResponse
        Dim mStorys As sEDStorys = cAppDet.DetModel.Storys
        Dim nStorys As Integer = mStorys.Count
        Dim stacks(-1) As cDetObjColumnStackRC
        For j As Integer = 0 To myObjs.Count - 1
            Dim tmpColumn As cDetObjColumnStackRC = DirectCast(myObjs.Item(j), cDetObjColumnStackRC)
            If tmpColumn.IsMaster Then
                ReDim Preserve stacks(stacks.Length)
                stacks(stacks.Length - 1) = tmpColumn
            End If
        Next
        Dim nCols As Integer = stacks.Length + 1
        Dim nRows As Integer = nStorys + 1
        Dim w As Double = 1.0 + 1.5 * stacks.Length
        Dim h As Double = 0.5 + 1.5 * nStorys
        Dim mar As New sMargins2D(0.05, 0.05, 0.05, 0.05, False)

        Dim gt As New cGrEntTable(0, 0, w, h, nRows, nCols, True, True, True, "1111", False)
        gt.HeaderLines = 1
        gt.UseAllCapText = False
        gt.Caption = inView.Caption
        gt.DefineColumn(1, 1.0, "Story", HorAlignTypes.Left)
        Dim heads(nCols - 1) As String
        heads(0) = "Story"
        For c As Integer = 1 To stacks.Length
            gt.DefineColumn(c + 1, 1.5, stacks(c - 1).Caption, HorAlignTypes.Mid)
            heads(c) = stacks(c - 1).Caption
        Next
        gt.DefineRow(1, 0.5, VerAlignTypes.Mid, heads)
        For i As Integer = 1 To nStorys
            gt.DefineRow(i + 1, 1.5, VerAlignTypes.Mid, mStorys.Item(i).IDName)
        Next
        For c As Integer = 1 To stacks.Length
            Dim sectViews As sViews2D = stacks(c - 1).GenerateSectionViewsForTable()
            For k As Integer = 1 To sectViews.Count
                Dim storyIDs() As String = sectViews.Items(k).Tag.Split(",".ToCharArray)
                Dim story1 As Integer = CInt(storyIDs(0))
                Dim story2 As Integer = CInt(storyIDs(1))
                If story1 >= 1 And story2 <= nStorys Then
                    gt.AddCellView(story1 + 1, story2 + 1, c + 1, c + 1, sectViews.Items(k), mar)
                End If
            Next
        Next

        Dim tView As New sView2D(inView.Caption)
        tView.Caption.Visible = False
        tView.Tables.Add(gt.TextTable)
        tView.UpdateEntitiesList()
        tView.ComputeBounds()
        inView.View2D = tView
        Return FunctionResponse.OK
    End Function

End Class
