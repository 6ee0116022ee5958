''' <summary>
''' A graphic entity subclass that adds no members to its base.
''' </summary>
Public Class cGRScheduleTable
    Inherits cGraphicEntity


End Class
