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

	''' <summary>
	''' Reads the project node (inTag, or the current tag when inTag is empty) of a file SaveToXML
	''' wrote. NotOK when the file cannot be opened or holds no such node.
	''' </summary>
	Public Function LoadFromXML(ByVal inFile As String, ByVal inTag As String) As FunctionResponse
		Dim xFile As New cXMLFile(inFile, OpenMode.Input)
		Dim tResp As FunctionResponse = FunctionResponse.NotOK
		If inTag <> "" Then XMLTag = inTag
		Do Until xFile.EOF
			xFile.ReadNextLine()
			If xFile.TagText = XMLTag Then
				Me.ReadFromXML(xFile, xFile.TagTextEnd)
				tResp = FunctionResponse.OK
				Exit Do
			End If
		Loop
		xFile.CloseFile()
		Return tResp
	End Function

	Public Function SaveToXML(ByVal inFile As String, ByVal inTag As String) As FunctionResponse
		Dim xFile As New cXMLFile(inFile, OpenMode.Output)
		' An empty inTag keeps the current tag, which is "DetailedProject" unless set earlier.
		If inTag <> "" Then XMLTag = inTag
		' When the file cannot be opened, nothing is written and no header is produced.
		If xFile.IsFileOpen Then
			Try
				xFile.WriteHeaderLine("SAFEDetailer-" & Application.ProductVersion & " (" & Application.CompanyName & ")")
				Me.WriteToXML(xFile, 0)
			Finally
				xFile.CloseFile()
			End Try
		End If
	End Function

	''' <summary>
	''' Reads back the sections WriteToXML writes, in any order, up to inEndTag. The preference
	''' values and view options are read into the project's own sets, which start from the
	''' application's when the project has none; the model is made of the kind its tag names and
	''' becomes the application's before it is read, as its beams and tendons look their slabs up there.
	''' </summary>
	Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
		If PrefSets Is Nothing Then PrefSets = cAppDet.PrefSets
		If ViewOptions.Items Is Nothing Then ViewOptions = cApp.ViewOptions
		Do Until inFile.EOF
			inFile.ReadNextLine()
			Select Case inFile.TagText
				Case "ZENLELIXDetAppActivation"
					AppActivation.ReadFromXML(inFile, inFile.TagTextEnd)
				Case PrefSets.XMLTag
					PrefSets.ReadValuesFromXML(inFile, inFile.TagTextEnd)
				Case "ViewOptions"
					ViewOptions.ReadFromXML(inFile, inFile.TagTextEnd)
				Case "DefDrawingSetup"
					PrefMain.Drg.Setup.ReadFromXML(inFile, inFile.TagTextEnd)
				Case "SAFEDetailingModel"
					DetModel = New cDetModelSAFE
					cAppDet.DetModel = DetModel
					DetModel.ReadFromXML(inFile, inFile.TagTextEnd)
				Case "ETABSDetailingModel"
					DetModel = New cDetModelETABS
					cAppDet.DetModel = DetModel
					DetModel.ReadFromXML(inFile, inFile.TagTextEnd)
				Case "Drawings"
					Drawings = New cDrawings
					Drawings.ReadFromXML(inFile, inFile.TagTextEnd)
				Case inEndTag
					Exit Do
			End Select
		Loop
		Return True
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
