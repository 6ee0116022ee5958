' Groups four Render functions for lines, polylines, areas and solids. Each takes the geometry
' value plus draw properties and returns a FunctionResponse.
Imports Microsoft.DirectX

Public Class cGraphicViewrOGL

#Region "Render"
  Public Function RenderLine(ByVal inLin As sGMLine, ByVal inDrawProps As sDrawProperties) As FunctionResponse


  End Function

  Public Function RenderPLine(ByVal inLin As sGMPline, ByVal inDrawProps As sDrawProperties) As FunctionResponse


  End Function

  Public Function RenderArea(ByVal inAr As sGMArea, ByVal inDrawProps As sDrawProperties) As FunctionResponse


  End Function

  Public Function RenderSolid(ByVal inObj As sGMSolid, ByVal inDrawProps As sDrawProperties) As FunctionResponse


  End Function

#End Region


End Class
