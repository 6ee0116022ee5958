' Defines an axis-aligned rectangle, stored as a lower-left corner (X1, Y1) with Width and Height,
' and a 1-based list of such rectangles. A single rectangle answers corner, midpoint and
' containment queries. It can grow or shrink by factors or margins, clip polygon collections
' against itself and widen a caller's bounds. The list arranges its rectangles by overwriting
' their X1 and Y1, either in one line, in rows limited to a maximum width, or in rows of stacked
' columns. The row layouts build temporary row lists, position each row's outline and copy
' positions back in the original item order. ComputeSize folds all items into one bounding
' rectangle, which Move stores in Outline.
Option Strict Off
Option Explicit On

Imports System.Drawing

'The sRectangle2D class defines a rectangle in 2D
Public Structure sRectangle2D

    Dim IDName As String
    Dim Width As Double        'Width of the rectangle
    Dim Height As Double       'Height of the rectangle
    Dim X1 As Double          'X coord of corner 1 (lower left if +'ve direction)
    Dim Y1 As Double          'Y coord of corner 1 (lower left if +'ve direction)
    Dim DrawProps As sDrawProperties   'drawing properties

    '***************************************
    'Initialize New Class - Constructors
    '***************************************
    Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inW As Double, ByVal inH As Double)
        ' A negative width moves the corner left so Width is never negative: inX1 = 10 with inW =
        ' -4 gives X1 = 6 and Width = 4. A zero width takes the Else branch but gives the same
        ' result as the first branch.
        If inW > 0 Then
            X1 = inX1
            Width = inW
        Else
            X1 = inX1 + inW
            Width = System.Math.Abs(inW)
        End If

        ' Height is normalized the same way, moving Y1 down when inH is negative.
        If inH > 0 Then
            Y1 = inY1
            Height = inH
        Else
            Y1 = inY1 + inH
            Height = System.Math.Abs(inH)
        End If
    End Sub

    ''' <summary>
    ''' Reads elements 1 to 4 as X1, Y1, Width and Height and ignores element 0. A shorter array
    ''' leaves the remaining fields at zero. Unlike the first constructor, negative sizes are kept
    ''' as given.
    ''' </summary>
    Sub New(ByVal inVars() As Double)
        Dim N As Double
        N = inVars.GetUpperBound(0)
        If N > 0 Then X1 = inVars(1)
        If N > 1 Then Y1 = inVars(2)
        If N > 2 Then Width = inVars(3)
        If N > 3 Then Height = inVars(4)
    End Sub

    ''' <summary>
    ''' Two opposite corners in any order become the lower-left corner plus a non-negative size.
    ''' </summary>
    Sub New(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D)
        X1 = System.Math.Min(inPt1.X, inPt2.X)
        Y1 = System.Math.Min(inPt1.Y, inPt2.Y)
        Width = System.Math.Abs(inPt2.X - inPt1.X)
        Height = System.Math.Abs(inPt2.Y - inPt1.Y)
    End Sub

    '***************************************
    'Get Functions
    '***************************************
    Public Function GetX2() As Double
        Return (X1 + Width)
    End Function

    Public Function GetY2() As Double
        Return (Y1 + Height)
    End Function

    Public Function GetMidX() As Double
        Return X1 + Width / 2.0#
    End Function

    Public Function GetMidY() As Double
        Return Y1 + Height / 2.0#
    End Function

    Public Function GetMidPoint() As sPoint2D
        Return New sPoint2D(GetMidX(), GetMidY())
    End Function

    Public Sub Inflate(ByVal inDx As Double, ByVal inDy As Double, Optional ByVal IsRelative As Boolean = True)
        ' In relative mode inDx and inDy are fractions of the current size and growth is centered:
        ' width 10 with inDx = 0.2 moves X1 left by 1 and makes Width 12. In absolute mode inDx is
        ' added on each side, so Width grows by 2*inDx.
        If IsRelative Then
            X1 = X1 - Width * inDx / 2.0#
            Y1 = Y1 - Height * inDy / 2.0#
            Width = Width * (1.0# + inDx)
            Height = Height * (1.0# + inDy)
        Else
            X1 = X1 - inDx
            Y1 = Y1 - inDy
            Width = Width + 2.0# * inDx
            Height = Height + 2.0# * inDy
        End If
    End Sub

    Public Sub AdjustByMargins(ByVal inMargins As sMargins2D)
        ' Absolute margins are lengths. Otherwise they are fractions of the current size, and only
        ' Left and Bottom move the corner, while Right and Top just shrink the size.
        If inMargins.Absolute Then
            X1 = X1 + inMargins.Left
            Y1 = Y1 + inMargins.Bottom
            Width = Width - (inMargins.Left + inMargins.Right)
            Height = Height - (inMargins.Top + inMargins.Bottom)
        Else
            ' The corner must move before Width and Height change, because the relative shift uses
            ' the old size: width 100 with Left 0.1 and Right 0.2 gives X1 += 10 and Width = 70.
            X1 = X1 + inMargins.Left * Width
            Y1 = Y1 + inMargins.Bottom * Height
            Width = Width - (inMargins.Left + inMargins.Right) * Width
            Height = Height - (inMargins.Top + inMargins.Bottom) * Height
        End If
    End Sub

    '***************************************
    'Check if points, rectangles, clipping
    '***************************************
    Public Function CheckPointInside(ByVal inPt As sPoint3D) As Boolean
        ' Comparisons are strict, so a point on an edge counts as outside; this overload ignores
        ' Z.
        If inPt.X > X1 And inPt.X < GetX2() And inPt.Y > Y1 And inPt.Y < GetY2() Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CheckPointInside(ByVal inPt As sPoint2D) As Boolean
        If inPt.X > X1 And inPt.X < GetX2() And inPt.Y > Y1 And inPt.Y < GetY2() Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CheckPointInside(ByVal inPt As System.Drawing.PointF) As Boolean
        If inPt.X > X1 And inPt.X < GetX2() And inPt.Y > Y1 And inPt.Y < GetY2() Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CheckInsideRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        ' Expects inX1 < inX2 and inY1 < inY2. The result is True only when this rectangle lies
        ' strictly inside that box, and touching edges give False.
        If X1 > inX1 And Y1 > inY1 And GetX2() < inX2 And GetY2() < inY2 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetClip(ByVal inPgs As sPolygons2D, ByVal inReturn As ClipReturnTypes) As sPolygons2D
        Dim MyPg As sPolygon2D
        Dim MyReturnPgs As sPolygons2D = New sPolygons2D
        Dim MyClipPgs As sPolygons2D = New sPolygons2D
        Dim N As Integer
        Dim NewPgs As sPolygons2D

        ' The rectangle is turned into a polygon once and reused for every input polygon.
        MyPg = New sPolygon2D(Me)
        N = inPgs.Count()

        Select Case inReturn
            Case ClipReturnTypes.All
                ' All returns a copy of the input without clipping, while None and OnBoudary
                ' return an empty collection.
                Return inPgs.Duplicate()
            Case ClipReturnTypes.None, ClipReturnTypes.OnBoudary
                NewPgs = New sPolygons2D(0)
                Return NewPgs
            Case ClipReturnTypes.Inside
                For i As Integer = 1 To N
                    ' Each input polygon may produce several pieces, so the result for one input
                    ' is a collection. The pieces take the source polygon's display tag before
                    ' they are appended.
                    MyClipPgs = MyPg.ClipPolygon(inPgs(i))
                    MyClipPgs.AssignDispTag(inPgs(i).DispTag)
                    MyReturnPgs.Add(MyClipPgs)
                Next

                Return MyReturnPgs

            Case ClipReturnTypes.Outside
                For i As Integer = 1 To N
                    ' Outside subtracts this rectangle from each input polygon instead of clipping
                    ' to it.
                    MyClipPgs = inPgs(i).Subtract(MyPg)
                    MyClipPgs.AssignDispTag(inPgs(i).DispTag)
                    MyReturnPgs.Add(MyClipPgs)
                Next

                Return MyReturnPgs
            Case Else
                Return MyReturnPgs
        End Select
    End Function

    '***************************************
    'Rendering
    '***************************************
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' Drawing is left to the viewer, which receives this rectangle's own DrawProps.
        inViewer.DrawRectangle(inPaper, Me, DrawProps)
    End Function

    '***************************************
    'Scale, Move, Rotate etc
    '***************************************
    Public Sub Move(ByVal Dx As Double, ByVal Dy As Double)
        X1 = X1 + Dx
        Y1 = Y1 + Dy
    End Sub

    Public Sub Scale(ByVal Sx As Double, ByVal Sy As Double)
        ' Scales about the origin, so the corner moves as well as the size: X1 = 2 and Width = 3
        ' with Sx = 2 give X1 = 4 and Width = 6. A negative factor leaves a negative Width.
        X1 = X1 * Sx
        Y1 = Y1 * Sy
        Width = Width * Sx
        Height = Height * Sy
    End Sub

    Public Sub UpdateBounds(ByRef inB As sBounds2D)
        ' Widens the caller's bounds in place (ByRef) so they cover this rectangle; the bounds are
        ' never shrunk.
        inB.MinX = System.Math.Min(inB.MinX, X1)
        inB.MinY = System.Math.Min(inB.MinY, Y1)
        inB.MaxX = System.Math.Max(inB.MaxX, GetX2)
        inB.MaxY = System.Math.Max(inB.MaxY, GetY2)
    End Sub

    '***************************************
    'Write Data
    '***************************************
    Public Function WriteAttributesToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "X1", cApp.DblToStr(X1), "Y1", cApp.DblToStr(Y1), "W", cApp.DblToStr(Width), "H", cApp.DblToStr(Height))
    End Function
End Structure


''' <summary>
''' Items are used from index 1; slot 0 exists but is never counted, so Count equals the array's
''' upper bound.
''' </summary>
Public Structure sRectangles2D

    Dim IDName As String
    Dim Items() As sRectangle2D
    ''' <summary>
    ''' Bounding rectangle of the items, refreshed by Move through ComputeSize; the row layouts also
    ''' use it for temporary row lists.
    ''' </summary>
    Dim Outline As sRectangle2D
    '***************************************
    'Set new size
    '***************************************
    Sub New(ByVal inCount As Integer)
        ' ReDim to inCount gives slots 0 to inCount, so Count reports inCount at once and those
        ' slots hold default rectangles.
        ReDim Items(inCount)
    End Sub

    '***************************************
    'Count and Add Items
    '***************************************
    Public Function Count() As Integer
        ' No rectangles can ever exist a zero index
        If Not (Items Is Nothing) Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    Public Sub Add(ByVal inItem As sRectangle2D)
        '***************************************
        'Add item to end of array of items
        '***************************************
        Dim Ncurr As Integer = Count()
        ' Grows by exactly one slot per call; on a list whose array is Nothing, Count is 0 and the
        ' first item lands at index 1.
        ReDim Preserve Items(Ncurr + 1)
        Items(Ncurr + 1) = inItem
    End Sub

    '***************************************
    'Get or set indexed items
    '***************************************
    Default Public Property Item(ByVal Index As Integer) As sRectangle2D
        '***************************************
        'Properties for items
        '***************************************
        Get
            ' Reads outside 1 to Count return a default rectangle instead of throwing.
            If Index > 0 And Index <= Count() Then
                Item = Items(Index)
            End If
        End Get
        Set(ByVal value As sRectangle2D)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            ElseIf Index > Count() Then
                ' An index past Count grows the array to that index, and skipped slots hold empty
                ' rectangles. Index 0 and negative indices are ignored.
                ReDim Preserve Items(Index)
                Items(Index) = value
            Else
                'IGNORE
            End If
        End Set
    End Property

    '***********************************************
    ' Move Arrange and at the same time compute outline bounds
    '***********************************************
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        For i As Integer = 1 To Count()
            Items(i).Move(inDx, inDy)
        Next

        ' Outline is recomputed after the shift so it matches the moved items.
        Outline = ComputeSize()
    End Sub

    Public Sub ArrangeAlongWidth(ByVal inDx As Double, ByVal inAlign As VerAlignTypes)
        Dim N As Integer = Count()
        Dim MyWidth As Double = 0.0#
        Dim MaxY As Double

        ' Items are placed left to right from X = 0 with gap inDx. A zero-width item takes the
        ' current X but adds no advance or gap: widths 4, 0 and 3 with gap 1 give X1 = 0, 5 and 5.
        For i As Integer = 1 To N
            Items(i).X1 = MyWidth
            If Items(i).Width > 0.0# Then
                MyWidth += Items(i).Width + inDx
            End If
        Next

        MaxY = 0.0#
        ' MaxY holds the tallest height, which is the common band used for vertical alignment.
        For i As Integer = 1 To N
            MaxY = System.Math.Max(MaxY, Items(i).Height)
        Next

        For i As Integer = 1 To N
            ' Bot puts bottoms at 0, OutBot puts items just below 0, Mid and FullAuto center them
            ' in the band, Top aligns tops at MaxY and OutTop sits them on the band. With MaxY 10
            ' and height 4, Mid gives Y1 = 3 and Top gives 6. Other values leave Y1 unchanged.
            Select Case inAlign
                Case VerAlignTypes.Bot
                    Items(i).Y1 = 0.0#
                Case VerAlignTypes.OutBot
                    Items(i).Y1 = -Items(i).Height
                Case VerAlignTypes.Mid, VerAlignTypes.FullAuto
                    Items(i).Y1 = (MaxY - Items(i).Height) / 2.0#
                Case VerAlignTypes.Top
                    Items(i).Y1 = MaxY - Items(i).Height
                Case VerAlignTypes.OutTop
                    Items(i).Y1 = MaxY
            End Select
        Next
    End Sub

    Public Sub ArrangeAlongWidth(ByVal inDx As Double, ByVal inMaxWidth As Double, ByVal inDy As Double, ByVal inAlign As VerAlignTypes)
        Dim Nrows As Integer
        Dim N As Integer = Count()
        Dim ForceOne As Boolean     'force one item in row
        Dim MyRows() As sRectangles2D
        Dim MyWidth As Double

        Nrows = 1
        ReDim MyRows(Nrows)
        MyWidth = 0.0#

        'First Put in rows
        For i As Integer = 1 To N
            ' The running width includes the candidate. If it fits, the item joins the row and a
            ' gap is added; otherwise a new row starts with it. With max 10, gap 1 and widths 4,
            ' 4, 4, the totals are 4 then 9, and the third item reaches 14, so it opens row 2.
            MyWidth += Items(i).Width

            If MyWidth <= inMaxWidth Then                'widths less - add in this row
                MyRows(Nrows).Add(Items(i))
                MyWidth += inDx
            Else                            'bigger - expand the number of rows
                Nrows += 1
                ReDim Preserve MyRows(Nrows)
                MyRows(Nrows).Add(Items(i))
                MyWidth = Items(i).Width + inDx
            End If
        Next

        'Convert each row into a group of rectangles
        For j As Integer = 1 To Nrows
            ' Each row is laid out from X = 0 with bottoms aligned, then its outline is computed
            ' and its IDName set to the row number.
            MyRows(j).ArrangeAlongWidth(inDx, VerAlignTypes.Bot)

            'Fix up the new outline
            MyRows(j).Outline = MyRows(j).ComputeSize()
            MyRows(j).Outline.IDName = j.ToString()
        Next

        'Copy back to given rectangles
        Dim MyHeight As Double = 0.0#
        Dim MyWidth2 As Double = 0.0#
        For i As Integer = 1 To Nrows
            'Adjust
            MyHeight -= MyRows(i).Outline.Height

            'Retract by one if first did not fit
            If MyWidth2 + MyRows(i).Outline.Width + inDx <= inMaxWidth Or ForceOne Then
                MyRows(i).Outline.X1 = MyWidth2
                MyRows(i).Outline.Y1 = MyHeight
                If MyRows(i).Outline.Width > 0 Then MyWidth2 += MyRows(i).Outline.Width + inDx
                ForceOne = False
            Else
                MyWidth2 = 0.0#
                MyHeight += MyRows(i).Outline.Height - inDy
                i -= 1
                ForceOne = True                                ' so that it just fits
            End If

        Next

        'Fix up when negative Y's
        For i As Integer = 1 To Nrows
            ' Shifts every item in the row by its outline position; rows were laid out from 0, so
            ' this puts them in their blocks. Move also overwrites the row's Outline.
            MyRows(i).Move(MyRows(i).Outline.X1, MyRows(i).Outline.Y1)
        Next

        'Copy for each row back to object rectangles
        N = 0
        ' Rows hold the items in their original order, so a running counter writes positions back
        ' to Items 1 to N. Only X1 and Y1 are copied.
        For i As Integer = 1 To Nrows
            For j As Integer = 1 To MyRows(i).Count()
                N += 1
                Items(N).X1 = MyRows(i).Items(j).X1
                Items(N).Y1 = MyRows(i).Items(j).Y1
            Next
        Next
    End Sub

    Public Sub ArrangeCompact(ByVal inDx As Double, ByVal inMaxWidth As Double, ByVal inDy As Double)
        Dim N As Integer = Count()
        Dim Nrows As Integer

        Dim MyHeight As Double
        Dim MaxHeight As Double
        Dim ForceOne As Boolean     'force one item in row
        Dim MyWidth As Double = 0.0#
        Dim MyY As Double = 0.0#
        Dim MyRows() As sRectangles2D
        Dim MaxWidth As Double
        Dim ColWidth As Double = 0.0#

        Nrows = 1
        ReDim MyRows(Nrows)
        ' An empty list returns before Items(1) is read.
        If N = 0 Then Exit Sub                ' Nothing to do

        ' The first item opens row 1 at the origin, and its height sets MaxHeight, the column
        ' limit for later items in that row.
        MaxHeight = Items(1).Height
        Items(1).X1 = MyWidth
        Items(1).Y1 = MyY
        MyRows(Nrows).Add(Items(1))
        MyWidth += Items(1).Width + inDx

        For i As Integer = 2 To N
            ' A zero MyY means no column is open yet. The item starts a column at Y = 0 beside the
            ' row if it fits the width; otherwise it opens a new row at the origin.
            If MyY = 0 Then
                If (MyWidth + Items(i).Width) <= inMaxWidth Then
                    Items(i).X1 = MyWidth
                    Items(i).Y1 = MyY
                    MyRows(Nrows).Add(Items(i))
                    MyY += Items(i).Height + inDy
                    ColWidth = Items(i).Width
                Else
                    Nrows += 1
                    ReDim Preserve MyRows(Nrows)
                    Items(i).X1 = 0.0#
                    Items(i).Y1 = 0.0#
                    MyRows(Nrows).Add(Items(i))
                    MyWidth = Items(i).Width + inDx
                End If
            Else
                ' A column is full when the next item plus its gap would reach MaxHeight. With
                ' MaxHeight 10, gap 1 and items of height 4, the second item in a column gives 5 +
                ' 4 + 1 = 10, so it starts a new column. That column goes to the right of the
                ' widest item so far, or a new row is opened and its first item resets MaxHeight.
                If MyY + Items(i).Height + inDy >= MaxHeight Then
                    MyY = 0.0#
                    If (MyWidth + ColWidth + inDx + Items(i).Width) <= inMaxWidth Then
                        MyWidth += ColWidth + inDx
                        Items(i).X1 = MyWidth
                        Items(i).Y1 = MyY
                        MyRows(Nrows).Add(Items(i))
                        MyY += Items(i).Height + inDy
                        ColWidth = Items(i).Width
                    Else
                        Nrows += 1
                        ReDim Preserve MyRows(Nrows)
                        Items(i).X1 = 0.0#
                        Items(i).Y1 = 0.0#
                        MyRows(Nrows).Add(Items(i))
                        MyWidth = Items(i).Width + inDx
                        MaxHeight = Item(i).Height
                    End If
                ElseIf (MyWidth + Items(i).Width) <= inMaxWidth Then
                    Items(i).X1 = MyWidth
                    Items(i).Y1 = MyY
                    MyRows(Nrows).Add(Items(i))
                    MyY += Items(i).Height + inDy
                    ColWidth = System.Math.Max(ColWidth, Items(i).Width)
                Else
                    Nrows += 1
                    ReDim Preserve MyRows(Nrows)
                    Items(i).X1 = 0.0#
                    Items(i).Y1 = 0.0#
                    MyRows(Nrows).Add(Items(i))
                    MyWidth = Items(i).Width + inDx
                End If
            End If
        Next

        'Fix up the new outline
        For i As Integer = 1 To Nrows
            MyRows(i).Outline = MyRows(i).ComputeSize()
            MyRows(i).Outline.IDName = i.ToString()
        Next

        'Copy back to given rectangles
        MyHeight = 0.0#
        MaxWidth = 0.0#
        For i As Integer = 1 To Nrows

            'Adjust
            MyHeight -= MyRows(i).Outline.Height

            'Retract by one if first did not fit
            If MaxWidth + MyRows(i).Outline.Width + inDx <= inMaxWidth Or ForceOne Then
                MyRows(i).Outline.X1 = MaxWidth
                MyRows(i).Outline.Y1 = MyHeight
                If MyRows(i).Outline.Width > 0 Then MaxWidth += MyRows(i).Outline.Width + inDx
                ForceOne = False
            Else
                MaxWidth = 0.0#
                MyHeight += MyRows(i).Outline.Height - inDy
                i -= 1
                ForceOne = True                                ' so that it just fits
            End If
        Next

        'Fix up when negative Y's
        For i As Integer = 1 To Nrows
            MyRows(i).Move(MyRows(i).Outline.X1, MyRows(i).Outline.Y1)
        Next

        'Copy for each row back to object rectangles
        N = 0
        ' Items were added to rows strictly in sequence, so reading rows in order restores the
        ' original item order.
        For i As Integer = 1 To Nrows
            For j As Integer = 1 To MyRows(i).Count()
                N += 1
                Items(N).X1 = MyRows(i).Items(j).X1
                Items(N).Y1 = MyRows(i).Items(j).Y1
            Next
        Next
    End Sub

    Public Function GetGroupsForHeight(ByVal inMaxHeight As Double) As sRectangles2D()
        Dim N As Integer
        Dim Ngroups As Integer = 1
        Dim NewGroups(Ngroups) As sRectangles2D
        Dim MaxHeight As Double
        N = Count()
        MaxHeight = inMaxHeight
        Dim MyY As Double = 0.0#
        Dim AddedCircuitEarlier As Boolean = False
        ' At most 200 groups are made; once that count is reached, all remaining items are
        ' skipped.
        Dim MaxCircuits As Integer = 200
        For i As Integer = 1 To N
            If Items(i).Y1 < 3.4028234663852886E+37 And Ngroups < MaxCircuits Then
                ' MyY sums the vertical distance between consecutive items. For the first item it
                ' is measured against slot 0, which Add and Item never write.
                MyY += System.Math.Abs(Items(i).Y1 - Items(i - 1).Y1)
                ' And binds tighter than Or, so AddedCircuitEarlier only guards the distance test.
                ' On a new group i is decremented and the same item is retried. With inMaxHeight
                ' 100 and Y1 values 0, -50 and -120 (slot 0 taken as zero), the third item opens
                ' group 2 and is then added there with MyY = 70.
                If System.Math.Abs(Items(i).Y1) > MaxHeight * Ngroups Or MyY > inMaxHeight And Not AddedCircuitEarlier Then
                    Ngroups += 1
                    ReDim Preserve NewGroups(Ngroups)
                    i -= 1
                    MyY = 0.0#
                    AddedCircuitEarlier = True
                Else
                    NewGroups(Ngroups).Add(Items(i))
                    AddedCircuitEarlier = False
                End If
            End If
        Next

        ' Groups are filled from index 1; slot 0 is unused.
        Return NewGroups
    End Function

    Public Function ComputeSize() As sRectangle2D
        Dim N As Integer
        Dim MyBound As New sBounds2D(0.0#)
        N = Me.Count()

        If N > 0 Then
            For i As Integer = 1 To Count()
                ' Each item widens the running bounds by its corners, using GetX2 and GetY2 for
                ' the far sides.
                MyBound.MinX = System.Math.Min(MyBound.MinX, Items(i).X1)
                MyBound.MinY = System.Math.Min(MyBound.MinY, Items(i).Y1)
                MyBound.MaxX = System.Math.Max(MyBound.MaxX, Items(i).GetX2)
                MyBound.MaxY = System.Math.Max(MyBound.MaxY, Items(i).GetY2)
            Next
        Else
            ' With no items the bounds are all zero.
            MyBound = New sBounds2D(0.0#, 0.0#, 0.0#, 0.0#)
        End If

        Return MyBound.ToRectangle()
    End Function

End Structure
' End sRectangles2D
