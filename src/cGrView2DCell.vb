Option Compare Text

''' <summary>
''' A view placed in a range of table cells. The table gives the range as boundary indexes (row and
''' column lines) and fits the view into it, less the margins, each time it is drawn.
''' </summary>
Public Class cGrView2DCell
    Inherits cGrView2D

    Private myRowStart As Integer
    Private myRowEnd As Integer
    Private myColStart As Integer
    Private myColEnd As Integer
    Private myMargins As sMargins2D

    Public Sub New(ByVal inRowStart As Integer, ByVal inRowEnd As Integer, ByVal inColStart As Integer, ByVal inColEnd As Integer)
        MyBase.New()
        ClassName = "GrView2DCell"
        myRowStart = inRowStart
        myRowEnd = inRowEnd
        myColStart = inColStart
        myColEnd = inColEnd
    End Sub

    Public ReadOnly Property RowStart() As Integer
        Get
            Return myRowStart
        End Get
    End Property

    Public ReadOnly Property RowEnd() As Integer
        Get
            Return myRowEnd
        End Get
    End Property

    Public ReadOnly Property ColStart() As Integer
        Get
            Return myColStart
        End Get
    End Property

    Public ReadOnly Property ColEnd() As Integer
        Get
            Return myColEnd
        End Get
    End Property

    Public Property Margins() As sMargins2D
        Get
            Return myMargins
        End Get
        Set(ByVal Value As sMargins2D)
            myMargins = Value
        End Set
    End Property

End Class
