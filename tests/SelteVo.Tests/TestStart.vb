Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's shared state as mDetailing.Main does, for the example activation of SAFE
''' or ETABS, or for the stand-alone detailer. An error dialog the code opens is closed after a few
''' seconds, so a failing job ends its test instead of waiting for a user.
''' </summary>
Public Module TestStart
    Private WithEvents myWatch As Timer

    Public Function RepoPath(ByVal inRelative As String) As String
        Dim tDir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(tDir, "examples"))
            tDir = Path.GetDirectoryName(tDir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(tDir, inRelative)
    End Function

    Public Sub StartApp(ByVal inProgName As String)
        ' Mono's file dialog opens on the desktop folder and refuses every file name while that folder is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        cAppDet.DetActivation = New sDetAppActivation(0)
        If inProgName = "Detailer" Then
            cAppDet.DetActivation.ProgName = "Detailer"
        Else
            Dim tFile As New cXMLFile(RepoPath("examples/" & inProgName.ToLower & "/activation.xml"), OpenMode.Input)
            cAppDet.DetActivation.ReadFromXML(tFile, "/ZENLELIXDetAppActivation")
            tFile.CloseFile()
            cAppDet.DetActivation.GetFileNameModel = RepoPath(cAppDet.DetActivation.GetFileNameModel)
        End If
        cAppDet.Drawings = New cDrawings
        cAppDet.PrefMain = Nothing
        cAppDet.CurrDrawingID = 0
        cApp.UserAction = UserResponseTypes.None
        mDetailing.InitializeApplication()
        myWatch = New Timer With {.Interval = 3000}
        myWatch.Start()
    End Sub

    Private Sub myWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles myWatch.Tick
        For Each tForm As Form In Application.OpenForms.OfType(Of fCDGenErrorMessage).ToList()
            tForm.Close()
        Next
    End Sub
End Module
