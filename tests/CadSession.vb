''' <summary>
''' What the CAD tests share: the program's main window as Startup makes it, options whose part
''' and assembly templates exist, an empty assembly, a folder for saved files, and the listing a
''' saved document leaves there.
''' </summary>
Public Module CadSession

    Public ReadOnly strFolder As String = IO.Path.Combine(IO.Path.GetTempPath, "GearTeqSETests")

    ''' <summary>
    ''' Resets the program's state for one test and returns a path in the test folder.
    ''' </summary>
    Public Function Begin(Optional ByVal strFile As String = "Part.par") As String
        If Startup.objGearTeq Is Nothing Then
            Startup.objGearTeq = Global.GearTeqSE.My.MyProject.Forms.frmGearTeq
            ' My.Application.Info describes the entry assembly, here the test runner: point it at
            ' the program, as when the program runs.
            GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Global.GearTeqSE.My.MyProject.Application, New ApplicationServices.AssemblyInfo(GetType(Options).Assembly))
        End If
        IO.Directory.CreateDirectory(strFolder)
        Dim strTemplate As String = IO.Path.Combine(strFolder, "Template.par")
        IO.File.WriteAllText(strTemplate, "")
        Default1.objOptions = New Options
        Default1.objOptions.Template_File_for_Component = strTemplate
        Default1.objOptions.Template_File_for_Assembly = strTemplate
        Default1.objAssemblyGearTeq = New AssemblyGTQ
        Default1.colGears = New Collection
        Default1.objActivePosition = Nothing
        Default1.objActiveComponent = Nothing
        Default1.objBaseModel = Nothing
        Dim strPath As String = IO.Path.Combine(strFolder, strFile)
        IO.File.Delete(strPath)
        Return strPath
    End Function

    ''' <summary>
    ''' Builds objComponent's part with intWorm, answering any message, and returns the saved
    ''' listing's lines (none when nothing was saved).
    ''' </summary>
    Public Function BuildPart(ByVal objComponent As Object, ByVal strPath As String, Optional ByVal intWorm As Short = 0, Optional ByVal myAP As AssyPosition = Nothing) As String()
        Using objAnswer As New DialogAnswer
            CadRoutines.CreatePartInCad(objComponent, myAP, strPath, intWorm)
        End Using
        If Not IO.File.Exists(strPath) Then Return New String() {}
        Return IO.File.ReadAllLines(strPath)
    End Function

    ''' <summary>
    ''' The lines of a listing that start with strKind, in order.
    ''' </summary>
    Public Function Lines(ByVal strListing() As String, ByVal strKind As String) As List(Of String)
        Return strListing.Where(Function(l) l.StartsWith(strKind)).ToList
    End Function

End Module
