Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZENLELIX.MathLib
Imports System.Collections.Generic
Imports System.Math

Public Structure sLineDotCall
    Implements iGraphicEntity2D
    '
    ' This Defines a Rebar Call - It contains a line or lines that go from the rebar to a specific location
    ' It also consists of a dot or dots that represent the rebar - as a result this structure should support a hot grip
    ' located at the dot location - allowing it to be moved from one location to another.
    '
    Public CallOut As sCallOut2D
    Public Lines As sPolyLines2D
    Public Dots As sPoints2D
    Public DimLines As sDimLines2D
    Public LevelID As String
    Public Alive As Boolean
    Public ParentTag As String
    '
    '
    '
    Public Sub New(ByVal inAnnot As sCallOut2D, ByVal inPlins As sPolyLines2D)
        '
        ' Constructor to make call with source out as line
        '
        Dim i As Integer
        i = 1
        ' Builds a call whose leader is the passed polyline; Alive starts True so the collection's
        ' Draw2D draws it.
        Me.CallOut = inAnnot
        Me.Lines.Add(inPlins)
        Me.Alive = True

    End Sub
    '
    '
    '---------------------------------------------------------------------------------------
    ' procedure : Creator
    ' Date      : 11/30/2009
    ' Purpose   : 
    ' inputs    : "inAnnot As sCallOut2D, inDots as sPoints2D" - as is
    '           : 
    ' outputs   : -none-
    '---------------------------------------------------------------------------------------
    '
    Public Sub New(ByVal inAnnot As sCallOut2D, ByVal inDots As sPoints2D)
        '
        ' Constructor to make call with source out as dots
        '
        Dim i As Integer
        i = 1
        ' Builds a call whose rebar source is the passed dots instead of a leader line; Alive
        ' starts True.
        Me.CallOut = inAnnot
        Me.Dots.Add(inDots)
        Me.Alive = True
    End Sub
    '
    '
    '---------------------------------------------------------------------------------------
    ' procedure : Duplicate
    ' Date      : 11/30/2009
    ' Purpose   : Returns a structure that is duplicate of this structure
    ' inputs    : -none-
    ' outputs   : -none-
    '---------------------------------------------------------------------------------------
    '
    Public Function Duplicate() As sLineDotCall
        '
        ' Function to Duplicate this structure and return a copy
        '
        Dim tLine As sLineDotCall
        Dim tLine2 As iGraphicEntity2D
        ' Holds a boxed default sLineDotCall for CloneObject to write into; the return converts it
        ' back to the structure, which Option Strict Off allows without a cast.
        Dim tLine3 As iGraphicEntity2D
        '
        '
        tLine3 = tLine
        ' Assigning a structure to an interface variable boxes a copy, so the clone is taken from
        ' that copy and this call is not changed.
        tLine2 = Me ' cast this line to iGraphicEntity2D type data
        ' call routine to make a clone of the other passed structure
        cApp.CloneObject(tLine2, tLine3)
        '
        Duplicate = tLine3
    End Function
    '
    '
    '---------------------------------------------------------------------------------------
    ' procedure : CompareTo
    ' Date      : 2/23/2010
    ' Purpose   : 
    ' inputs    : obj - is LineDotCall to compare against
    '           : 
    ' outputs   : -none-
    '---------------------------------------------------------------------------------------
    '
    Public Function CompareTo(obj As Object) As Integer Implements iGraphicEntity2D.CompareTo
        '
        ' Function to compare this LineDotCall to another to determine if
        ' they match or partially match or logically match
        '
        Dim tLine As sLineDotCall
        Dim iRes As ObjectCompareResults ' Compare Result from below
        Dim f As Exception
        '
        iRes = ObjectCompareResults.None
        '
        Try

            ' If obj is not an sLineDotCall, this conversion throws, the Catch swallows it and the
            ' result stays None.
            tLine = obj
            '
            '
            If cApp.CompareObjectsMatch(Me.CallOut, tLine.CallOut, False) Then iRes = ObjectCompareResults.PartailMatch

        Catch ex As Exception
            '
            f = ex
        End Try

        ' Only the callouts are compared, so this returns PartailMatch or None; lines, dots and
        ' dimension lines never affect the result.
        Return iRes
    End Function

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

        '
    End Sub

    ''' <summary>
    ''' Trims only the first and last segment of each polyline to the polygon; middle points are
    ''' never moved and inRetain is not read.
    ''' </summary>
    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Dim tPline As sPolyLine2D
        Dim I As Integer
        Dim tLine As sLine2D
        Dim tLines As sLines2D
        Dim tPt1 As sPoint2D
        Dim tPt2 As sPoint2D
        Dim bFirstIn As Boolean
        Dim bLastIn As Boolean
        Dim iCnt As Integer
        Dim tclip As New sBounds2D(0)
        '
        '
        Call inPg.UpdateBounds(tclip)
        For I = 1 To Me.Lines.Count
            tPline = Me.Lines(I)
            iCnt = tPline.Points.Count
            ' With exactly two points, both checks below look at the same segment, so one segment
            ' can be trimmed at either end.
            If iCnt > 1 Then
                bFirstIn = inPg.CheckPointInside(Me.Lines(I).Points(1))
                bLastIn = inPg.CheckPointInside(Me.Lines(I).Points(2))
                ' Trims when the start point is outside and the following point is inside.
                If Not bFirstIn And bLastIn Then

                    tLine = New sLine2D(Me.Lines(I).Points(1), Me.Lines(I).Points(2))
                    tLines = inPg.ClipLine(tLine)
                    If tLines.Count = 1 Then
                        ' Whichever clipped end is not on the inside point becomes the new start
                        ' point.
                        If Me.Lines(I).Points(2).CheckOnPoint(tLines(1).Pt2) Then

                            ' The write goes through the PLines and Points arrays so the stored
                            ' point changes; a structure returned by a default property would only
                            ' be a copy.
                            Me.Lines.PLines(I).Points.Points(1) = tLines(1).Pt1
                        Else

                            Me.Lines.PLines(I).Points.Points(1) = tLines(1).Pt2
                        End If
                    End If
                End If
                bFirstIn = inPg.CheckPointInside(Me.Lines(I).Points(iCnt - 1))
                bLastIn = inPg.CheckPointInside(Me.Lines(I).Points(iCnt))
                ' Trims when the next-to-last point is inside and the last point is outside.
                If bFirstIn And Not bLastIn Then


                    tLine = New sLine2D(Me.Lines(I).Points(iCnt - 1), Me.Lines(I).Points(iCnt))
                    tLines = inPg.ClipLine(tLine)
                    If tLines.Count = 1 Then
                        ' Whichever clipped end is not on the inside point becomes the new last
                        ' point.
                        If Me.Lines(I).Points(iCnt - 1).CheckOnPoint(tLines(1).Pt1) Then

                            Me.Lines.PLines(I).Points.Points(iCnt) = tLines(1).Pt2
                        Else

                            Me.Lines.PLines(I).Points.Points(iCnt) = tLines(1).Pt1
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        '
    End Sub

    Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return Me.CallOut.DispTag
        End Get
        Set(ByVal value As String)
            Me.CallOut.DispTag = value
        End Set
    End Property


    ''' <summary>
    ''' Draws every part without checking Alive; the collection's Draw2D is where dead calls are
    ''' skipped.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        '
        ' Function to draw the elements of the rebar call if the call is alive
        '
        Me.CallOut.Draw2D(inPaper, inViewer)
        Me.Lines.Draw2D(inPaper, inViewer)
        Me.Dots.Draw2D(inPaper, inViewer)
        Me.DimLines.Draw2D(inPaper, inViewer)
    End Function
    '
    '
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        '
        ' Gets or Sets the drawing properties for this object
        '
        Get
            ' Draw properties live only on the callout; lines, dots and dimension lines keep their
            ' own.
            DrawProperties = Me.CallOut.DrawProps
        End Get
        Set(ByVal value As sDrawProperties)
            Me.CallOut.DrawProps = value
        End Set
    End Property


    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        '
        ' Function to Return the bounds of the whole object
        '
        Dim TBnd As New sBounds2D(0)

        ' Unlike UpdateBounds, the callout is not included in this box.
        Call Me.Lines.UpdateBounds(TBnd)
        Call Me.Dots.UpdateBounds(TBnd)
        Call Me.DimLines.UpdateBounds(TBnd)
        GetBounds = TBnd

    End Function


    ''' <summary>
    ''' All four parts get the same offset, so the callout stays attached to its leaders and dots.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        '
        ' Procedure to Move All Elements the desired X,Y distances
        '
        Call Me.CallOut.Move(inDx, inDy)
        Call Me.Lines.Move(inDx, inDy)
        Call Me.Dots.Move(inDx, inDy)
        Call Me.DimLines.Move(inDx, inDy)
    End Sub

    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function


    ''' <summary>
    ''' Alive is set True only when inEndTag is read; if the file ends first, the call keeps
    ''' whatever Alive it had.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        '
        ' Function read from XML file
        '
        Dim sTg As String
        '
        '
        Do While Not inFile.EOF
            '
            ' read until end of file
            '
            inFile.ReadNextLine()
            sTg = inFile.TagText
            '
            Select Case sTg
                ' Option Compare Text makes these tag matches case-insensitive.
                Case "ParentTag"
                    Me.ParentTag = inFile.ValString
                ' These tag names must match the XMLTag values set in WriteToXML.
                Case "Callout"
                    Me.CallOut.ReadFromXML(inFile, "/Callout")
                Case "Lines"
                    Me.Lines.ReadFromXML(inFile, "/Lines")
                Case "Dots"
                    Me.Dots.ReadFromXML(inFile, "/Dots")
                Case "DimLines"
                    Me.DimLines.ReadFromXML(inFile, "/DimLines")
                Case inEndTag
                    Me.Alive = True
                    Exit Do
            End Select
        Loop
    End Function


    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        '
        ' Procedure to rotate all the elements of the groups
        '
        Call Me.CallOut.Rotate(inAngle)
        Call Me.Lines.Rotate(inAngle)
        Call Me.Dots.Rotate(inAngle)
        Call Me.DimLines.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        '
        ' Procedure to rotate all the elements of the group about point CX, CY
        '
        Call Me.CallOut.Rotate(inCX, inCY)
        Call Me.Lines.Rotate(inCX, inCY)
        Call Me.Dots.Rotate(inCX, inCY)
        Call Me.DimLines.Rotate(inCX, inCY)
        '
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        '
        ' procedure to Scale all the elements of the group by the supplied amount
        '
        Call Me.CallOut.Scale(inDx, inDy)
        Call Me.Lines.Scale(inDx, inDy)
        Call Me.Dots.Scale(inDx, inDy)
        Call Me.DimLines.Scale(inDx, inDy)
    End Sub

    Public Sub ScaleToFitInRectangle(inRect As sRectangle2D, inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        '
        ' Function to determine if any part of this group is select able at the supplied point
        '
        Dim I As Integer

        '
        '
        If Me.CallOut.SelectAtPoint(inX, inY) Then Return True
        '
        If Me.Lines.Count > 0 Then
            For I = 1 To Me.Lines.Count
                If Me.Lines(I).SelectAtPoint(inX, inY) Then Return True
            Next
        End If

        If Me.Dots.Count > 0 Then
            For I = 1 To Me.Dots.Count
                If Me.Dots(I).SelectAtPoint(inX, inY) Then Return True
            Next
        End If
        '
        If Me.DimLines.Count > 0 Then
            For I = 1 To Me.DimLines.Count
                If Me.DimLines(I).SelectAtPoint(inX, inY) Then Return True
            Next
        End If


    End Function


    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    ' 
    '
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        '
        ' Property to set or get the text properties of the rebar
        '
        Get
            TextProperties = Me.CallOut.TextProperties
        End Get
        Set(ByVal value As sTextProperties)
            Dim i As Integer
            ' The text properties are copied to the callout and to every dimension line, so all
            ' text in the call matches.
            Me.CallOut.TextProperties = value

            For i = 1 To Me.DimLines.Count
                ' Written through the DimLines array so the stored element changes, not a copy.
                Me.DimLines.DimLines(i).TextProperties = value
            Next
        End Set


    End Property
    '
    '
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        '
        ' Procedure to update the bounds in the db with the coordinate found in this structure
        '
        Me.Lines.UpdateBounds(inBound)
        ' Bounds accumulate into inBound; nothing is reset here, and unlike GetBounds the callout
        ' is included.
        Me.Dots.UpdateBounds(inBound)
        Me.CallOut.UpdateBounds(inBound)
        Me.DimLines.UpdateBounds(inBound)
    End Sub

    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        '
        ' Function to Write this object to the Graphic File
        '
        Dim I As Integer
        Dim dRad As Double
        '
        '
        Me.CallOut.WriteToGraphicFile(inGRF)
        '
        '
        Me.Lines.WriteToGraphicFile(inGRF)
        '
        For I = 1 To Me.Dots.Count
            ' Dots are written as circles of half their diameter.
            dRad = Me.Dots(I).Dia / 2
            ' A zero diameter falls back to half the current arrow size, e.g. an arrow size of
            ' 0.125 in gives a radius of 0.0625 in.
            If dRad = 0 Then
                dRad = cApp.CurrentArrowSizeInInch / 2
            End If
            inGRF.WriteCircle2D(Me.Dots(I), dRad, Me.Dots(I).DrawProps)
        Next
        '
        '
        Call Me.DimLines.WriteToGraphicFile(inGRF)
        '

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        '
        ' Function to write the element to a XML file
        '
        '
        Me.CallOut.XMLTag = "Callout"
        ' These tags are what ReadFromXML matches; DimLines keeps whatever XMLTag it already has.
        Me.Lines.XMLTag = "Lines"
        Me.Dots.XMLTag = "Dots"
        '
        inFile.WriteNodeStart("RebarCall", inTabs)
        inFile.WriteValueLine("ParentTag", Me.ParentTag, inTabs + 1)
        Call Me.CallOut.WriteToXML(inFile, inTabs + 1)
        Call Me.Lines.WriteToXML(inFile, inTabs + 1)
        Call Me.Dots.WriteToXML(inFile, inTabs + 1)
        Call Me.DimLines.WriteToXML(inFile, inTabs + 1)
        inFile.WriteNodeEnd("RebarCall", inTabs)
        '

        '
    End Function

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return GraphicEntityTypes.RebarCall
    End Function

    Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Me.Alive
        End Get
        Set(ByVal value As Boolean)
            Me.Alive = value
        End Set

    End Property
    '
    '
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

        '
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

        '
    End Sub

    Public Property Tag() As String Implements iGraphicEntity2D.Tag
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property


End Structure

''' <summary>
''' Structure to hold a collection of line-dot calls
''' </summary>
Public Structure sLineDotCalls
    Implements iGraphicEntities2D

    ''' <summary>
    ''' One-based: slot 0 is never used and Count is the upper bound.
    ''' </summary>
    Public Items() As sLineDotCall
    '
    '
    Default Property CallItem(ByVal Index As Integer) As sLineDotCall
        '
        ' Default property to get or set a specific item in the collection
        '
        Get
            ' An out-of-range Get returns a default sLineDotCall with Alive False; an out-of-range
            ' Set is ignored.
            If Index > 0 And Index <= Me.Count Then
                Return Me.Items(Index)
            Else


            End If
        End Get
        Set(ByVal value As sLineDotCall)
            If Index > 0 And Index <= Me.Count Then
                Me.Items(Index) = value
            Else


            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives inCount default calls at slots 1 to inCount, all with Alive False.
    ''' </summary>
    Sub New(ByVal inCount As Integer)
        '
        ' Constructor that sets the size of the array
        '
        ReDim Items(inCount)
  
    End Sub

    Public Sub Add(ByVal inCall As sLineDotCall)
        '
        ' Procedure to add a rebar call to the list of calls
        '
        Dim iCnt As Integer

        ' When Items is Nothing, Count is 0, so the first call goes to slot 1.
        iCnt = Me.Count + 1
        Try

            ReDim Preserve Me.Items(iCnt)
            Me.Items(iCnt) = inCall
        Catch ex As Exception
            ' Failures are logged only when ForTesting is set; otherwise they are swallowed and
            ' the list is left as it was.
            If cApp.ForTesting Then cApp.HandleException(ex, "For Testing", "Add to LineDotCalls", ExceptionActions.AddToLog)
        End Try

    End Sub
    '
    '
    '---------------------------------------------------------------------------------------
    ' procedure : Add
    ' Date      : 6/1/2012
    ' Purpose   : 
    ' inputs    : inCalls - Collection of cCall to add to this list
    '           : 
    ' outputs   : -none-
    '---------------------------------------------------------------------------------------
    '
    Public Sub Add(ByVal inCalls As sLineDotCalls)
        '
        ' Procedure to add a rebar call to the list of calls
        '
        Dim ii As Integer
        Dim iCnt As Integer
        Dim iCnt2 As Integer

        iCnt = Me.Count
        iCnt2 = inCalls.Count
        If iCnt2 > 0 Then
            Try
                'resize the array of calls
                ReDim Preserve Me.Items(iCnt + iCnt2)
                ' The added calls are appended after the existing ones in their original order; an
                ' empty inCalls leaves Items untouched.
                For ii = 1 To iCnt2
                    Me.Items(iCnt + ii) = inCalls(ii)
                Next ii
            Catch ex As Exception
                If cApp.ForTesting Then cApp.HandleException(ex, "For Testing", "LineDotCalls", ExceptionActions.AddToLog)
            End Try
        End If

    End Sub
    '
    '
    '---------------------------------------------------------------------------------------
    ' procedure : AssignDispTag
    ' Date      : 11/30/2009
    ' Purpose   : 
    ' inputs    : "inTag As String" - as is
    '           : 
    ' outputs   : -none-
    '---------------------------------------------------------------------------------------
    '
    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        '

        ' NOT IMPLEMENTED
        '
    End Sub
    '
    '
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        '
        ' Not Implemented - Exit
        '

    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Items(I).Clip(inPg, inRetain)
        Next
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        '
        ' Not Implemented - Exit
        '

    End Sub

    Function Count() As Integer Implements iGraphicEntities2D.Count
        ' Returns 0 for a Nothing array and also for a one-element array whose only slot is 0.
        If Not Me.Items Is Nothing Then Return Me.Items.GetUpperBound(0) Else Return 0
    End Function

    Function Draw2D(ByVal inPaper As Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        '
        ' draw the rebar calls that are alive
        '
        Dim ii As Integer
        '
        For ii = 1 To Me.Count
            If Me.Items(ii).Alive Then Call Me.Items(ii).Draw2D(inPaper, inViewer)
        Next
    End Function


    ''' <summary>
    ''' Returns a copy, so changes made to it do not reach Items.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As sLineDotCall
        Return Me(Index)
    End Function

    ''' <summary>
    ''' Returns a boxed copy, so changes made through the interface do not reach Items.
    ''' </summary>
    Private Function iGraphicEntities2D_Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.item
        Return Me(Index)
    End Function

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        '
        ' Move each item the supplied distance
        '
        Dim ii As Integer
        For ii = 1 To Me.Count
            ' Calling through the array element changes the stored call in place; going through
            ' the default property would act on a copy.
            Me.Items(ii).Move(inDx, inDy)
        Next
    End Sub
    '
    '
    Function RemoveInvalid() As FunctionResponse
        '
        ' Function to remove invalid calls from the collection
        '
        Dim iCnt As Integer
        Dim iCnt2 As Integer
        Dim i As Integer
        Dim ii As Integer
        '
        iCnt = Me.Count
        ' No call is removed from Items here; only the lines, dots and callout points inside each
        ' call are cleaned.
        For i = 1 To iCnt
            Me.Items(i).Lines.RemoveInvalid()
            Me.Items(i).Dots.RemoveInvalid()
            Me.Items(i).CallOut.Points.RemoveInvalid()
        Next


    End Function
    '
    '
    Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        '
        ' Function to Remove duplicates from the collection
        '
        Dim iCnt As Integer
        Dim iInvalid As Integer
        Dim I As Integer
        Dim ii As Integer
        Dim tlines() As sLineDotCall
        Dim iNew As Integer
        Dim iRes As ObjectCompareResults ' Compare Result from below
        '
        iInvalid = 0
        iCnt = Me.Count
        '
        'Pass 1, count the calls already deleted
        '
        For I = 1 To iCnt
            ' Calls deleted earlier stay deleted and are counted with the ones to drop; the first
            ' live call of each matching group is always kept.
            If Not Me.Items(I).Alive Then iInvalid = iInvalid + 1
        Next I
        '
        'Loop and test and set any duplicates to invalid
        '
        For I = 1 To iCnt
            ' Calls already marked as duplicates are not used to mark others.
            If Me.Items(I).Alive Then
                For ii = I + 1 To iCnt

                    ' note that the use of only Partly Match here causes the loss of duplicate 
                    ' calls that are at nearly the same location

                    If Me.Items(ii).Alive AndAlso cApp.CompareObjectsMatch(Me.Items(I), Me.Items(ii), False) Then
                        '
                        ' set the duplicate as invalid
                        '
                        Me.Items(ii).Alive = False
                        iInvalid = iInvalid + 1
                    End If
                Next ii
            End If
        Next I
        '
        'Now create a new array with only the valid items
        '
        If iInvalid > 0 Then
            ' Example: 5 calls with calls 2 and 4 matching call 1 gives an array of upper bound 3,
            ' so Count becomes 3.
            ReDim tlines(iCnt - iInvalid)
            ' iInvalid is reused as the write index for the kept calls, which keep their order.
            iInvalid = 0
            For I = 1 To iCnt
                If Me.Items(I).Alive Then
                    iInvalid = iInvalid + 1
                    tlines(iInvalid) = Me.Items(I)
                End If
            Next I
            Me.Items = tlines
            '
            Return FunctionResponse.OK
            '
        Else
            ' None means nothing was removed and Items is the same array.
            Return FunctionResponse.None
        End If
    End Function
    '
    '
    Sub Purge()
        '
        ' Function removes any calls that are not alive
        '
        Dim I As Integer
        Dim iBad, iGood As Integer
        Dim tCalls(0) As sLineDotCall
        '
        iBad = 0
        iGood = 0
        ' The kept calls keep their order, and Count afterwards equals the number of live calls.
        If Me.Count > 0 Then
            ReDim tCalls(Me.Count)
            For I = 1 To Me.Count
                If Me.Items(I).Alive Then
                    iGood = iGood + 1
                    tCalls(iGood) = Me.Items(I)
                End If
            Next
            If iGood > 0 Then
                ReDim Preserve tCalls(iGood)
            Else
                ' With no live calls the array holds only slot 0, so Count is 0.
                ReDim tCalls(iGood)
            End If
        End If

        ' When Count was already 0, Items becomes the one-slot tCalls and Count stays 0.
        Me.Items = tCalls
    End Sub

    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
        '
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        '
        ' Function to read in data from a XML file
        '
        Dim ordLast As Integer
        Dim sTg As String
        '
        Dim tItem As sLineDotCall
        '
        ordLast = 100
        ' Starts with 100 slots and grows by 20 past the current index when full, which avoids
        ' resizing on every call.
        ReDim Items(ordLast)
        '
        ordLast = 0
        '
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            sTg = inFile.TagText
            Select Case sTg
                Case "RebarCall"
                    'new description
                    tItem = New sLineDotCall
                    ' The child reads until /RebarCall, the closing tag of the node it starts on.
                    Call tItem.ReadFromXML(inFile, "/" & inFile.TagText)
                    '
                    '
                    ordLast = ordLast + 1
                    If ordLast > Me.Items.GetUpperBound(0) Then
                        ReDim Preserve Me.Items(ordLast + 20)
                    End If
                    '
                    Me.Items(ordLast) = tItem
                Case inEndTag ' "/RebarCalls"
                    ' Count is the array's upper bound, so this trim is what makes Count equal the
                    ' number of calls read; it runs only when inEndTag is read.
                    ReDim Preserve Me.Items(ordLast)
                    Exit Do
            End Select
        Loop
        '
        '
    End Function


    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        'rotate each item
        Dim ii As Integer
        For ii = 1 To Me.Count
            Me.Items(ii).Rotate((inAngle))
        Next
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntities2D.Rotate
        'rotate about point
        Dim ii As Integer
        For ii = 1 To Me.Count
            Me.Items(ii).Rotate((inCX), (inCY))
        Next


    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        Dim ii As Integer
        For ii = 1 To Me.Count
            Me.Items(ii).Scale((inDx), (inDy))
        Next
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle

        ' 
        ' NOT IMPLEMENTED
        '
    End Sub

    ''' <summary>
    ''' There is no range check here; an index past the upper bound throws, and only the callout's
    ''' properties change.
    ''' </summary>
    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        '
        ' Procedure to set the drawing properties on the specified object
        '
        Me.Items(Index).DrawProperties = inProps
    End Sub

    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
        '
        ' Procedure to set the text properties on the specified object
        '
        Me.Items(Index).TextProperties = inProps

    End Sub

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        '
        ' procedure to update the bounds data structures with the data from this group
        '
        Dim I As Integer

        For I = 1 To Me.Count
            Call Me.Items(I).UpdateBounds(inBound)
        Next

    End Sub

    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        '
        ' Function to write this to the Drawing file
        '
        Dim I As Integer
        '
        '
        For I = 1 To Me.Count
            If Me.Items(I).Alive Then Call Me.Items(I).WriteToGraphicFile(inGRF)
        Next I
        '

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        '
        ' Function to write the elements to the xml file
        '
        Dim I As Integer
        '
        '
        inFile.WriteNodeStart("RebarCalls", inTabs)
        For I = 1 To Me.Count
            ' Dead calls are not written, so saving and reading back also drops them.
            If Me.Items(I).IsAlive Then
                Me.Items(I).WriteToXML(inFile, inTabs + 1)
            End If
        Next

        inFile.WriteNodeEnd("RebarCalls", inTabs)
    End Function
    '
    '
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis

        '
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine

        '
    End Sub

    ''' <summary>
    ''' inVal must hold an sLineDotCall; the conversion to the structure is done at run time under
    ''' Option Strict Off, and an out-of-range index is ignored.
    ''' </summary>
    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        Me(Index) = inVal
    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious

    End Sub

    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

    End Sub
End Structure
