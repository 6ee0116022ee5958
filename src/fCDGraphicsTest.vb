''' <summary>
''' Shows a supplied 2D view in a GDI viewer drawn on PictureBox1, and gives the form its own undo
''' history while open. SetView builds a new viewer and model, adds one view object marked current,
''' then resets the viewer to it.
''' </summary>
Public Class fCDGraphicsTest
    Private WithEvents myVPlan As cGraphicViewerGDI
    Private myModelPlan As cGraphicModel
    ''' <summary>
    ''' Captured when the form is constructed, before Load swaps in a new list, so FormClosing can
    ''' put the application's list back.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList
    Private Sub fCDGraphicsTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.UndoList = New cOperations
    End Sub
    Private Sub fCDGraphicsTest_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        cApp.UndoList = myMainUndoList
    End Sub
    Public Sub SetView(ByVal inView As sView2D)

        myVPlan = New cGraphicViewerGDI(Me.PictureBox1)
        myModelPlan = New cGraphicModel
        With myVPlan
            .GraphicModel = myModelPlan
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .DrawConstraint = GrDrawContraintTypes.FullAuto
        End With
        Dim myViewObject As New cGrView2D
        myViewObject.View2D = inView
        myViewObject.IsCurrent = True
        myModelPlan.GrObjects.Add(myViewObject, "")
        myVPlan.ResetView(True)
    End Sub
End Class
