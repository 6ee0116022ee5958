Option Compare Text
Imports System.Windows.Forms
Public Class cDetailedProject
	Inherits cBaseObject
	Public DetModel As cDetailedModel
	Public PrefSets As cDetailingPrefSets
	Public PrefMain As sDetailingPrefMain
	Public Drawings As cDrawings
	Public CurrDrawingID As Integer
	Public CurrZoomWindow As sBounds2D
	Public ViewOptions As sViewOptions
	Public AppActivation As sDetAppActivation
	Public Sub New()
		MyBase.New()
		XMLTag = "DetailedProject"
	End Sub

	Public Function LoadFromXML(ByVal inFile As String, ByVal inTag As String) As FunctionResponse

	End Function

	Public Function SaveToXML(ByVal inFile As String, ByVal inTag As String) As FunctionResponse
		Dim xFile As New cXMLFile(inFile, OpenMode.Output)
		' An empty inTag keeps the current tag, which is "DetailedProject" unless set earlier.
		If inTag <> "" Then XMLTag = inTag
		' When the file cannot be opened, nothing is written and no header is produced.
		If xFile.IsFileOpen Then
			xFile.WriteHeaderLine("SAFEDetailer-" & Application.ProductVersion & " (" & Application.CompanyName & ")")
			Me.WriteToXML(xFile, 0)
			xFile.CloseFile()
		End If
	End Function

	Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

	End Function

	''' <summary>
	''' Sections are written in this fixed order, each one level below the project node, so a reader
	''' must expect the same sequence.
	''' </summary>
	Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
		inFile.WriteNodeStart(XMLTag, inTabs)
		Me.AppActivation.WriteToXML(inFile, inTabs + 1)
		Me.PrefSets.WriteValuesToXML(inFile, inTabs + 1)
		Me.ViewOptions.WriteToXML(inFile, inTabs + 1, True)
		Me.PrefMain.Drg.Setup.WriteToXML(inFile, inTabs + 1, "DefDrawingSetup")
		Me.DetModel.WriteToXML(inFile, inTabs + 1)
		Me.Drawings.WriteToXML(inFile, inTabs + 1)
		inFile.WriteNodeEnd(XMLTag, inTabs)
	End Function
End Class
