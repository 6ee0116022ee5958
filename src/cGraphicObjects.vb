Option Compare Text

''' <summary>
''' List of graphic objects, indexed from 0. It adds to cBaseCollection a typed Item, drawing and
''' hit-testing of its items.
''' </summary>
Public Class cGraphicObjects
    Inherits cBaseCollection

    Public Sub New()
        MyBase.New()
        ClassCode = "GraphicObjects"
        ClassName = "GraphicObjects"
        XMLTag = "GraphicObjects"
    End Sub

    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cGraphicObject
        Get
            Return DirectCast(List.Item(Index), cGraphicObject)
        End Get
    End Property

    ''' <summary>
    ''' Draws the alive, visible items in list order, so later items paint over earlier ones.
    ''' </summary>
    Public Overridable Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive And Me.Item(i).Visible Then
                Call Me.Item(i).Draw2D(inPaper, inViewer)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Tests the alive, visible items from the last (topmost) down; the first hit is selected and
    ''' ends the search.
    ''' </summary>
    Public Overridable Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        For i As Integer = Me.Count - 1 To 0 Step -1
            If Me.Item(i).Alive And Me.Item(i).Visible Then
                If Me.Item(i).SelectAtPoint(inX, inY) Then Return True
            End If
        Next
        Return False
    End Function

End Class
