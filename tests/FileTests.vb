''' <summary>
''' The tooth sketch and the ring of teeth exported to DXF, and a file written by
''' an older product converted.
''' </summary>
Public Class FileTests

    ''' <summary>
    ''' The entity names and the group values of a DXF file, in order.
    ''' </summary>
    Private Function Entities(ByVal strFile As String) As List(Of String())
        ' DXF is read as pairs of lines, a group code and then its value. The loop stops at Length
        ' - 2 so strLines(i + 1) always exists, and an odd last line is ignored.
        Dim strLines() As String = IO.File.ReadAllLines(strFile)
        Dim colEntities As New List(Of String())
        For i As Integer = 0 To strLines.Length - 2 Step 2
            ' Only a code 0 record naming LINE or ARC starts an entity; other code 0 records start
            ' nothing.
            If strLines(i).Trim = "0" And (strLines(i + 1) = "LINE" Or strLines(i + 1) = "ARC") Then colEntities.Add({strLines(i + 1)})
            ' Every non-zero group after the first entity is added to the latest entity as
            ' code=value, trimmed, so code " 50" with value "30.0" becomes "50=30.0".
            If colEntities.Count > 0 And strLines(i).Trim <> "0" Then colEntities(colEntities.Count - 1) = colEntities.Last.Concat({strLines(i).Trim & "=" & strLines(i + 1).Trim}).ToArray
        Next
        Return colEntities
    End Function

    <Fact> Public Sub ToothAndRingOfTeethAreWrittenAsLinesAndArcs()
        Dim strFile As String = CadSession.Begin("Tooth.dxf")
        Dim objSprocket As New Sprocket
        objSprocket.Number_of_Teeth = "12"
        ' PartCAD(Nothing, False) gives the tooth sketch's geometry without opening a CAD
        ' document.
        Dim objSketch As SketchCI = objSprocket.PartCAD(Nothing, False).SketchExtrudeTooth.SketchCI
        ' The save dialog that DrawSketchDXF opens gets strFile as its name.
        Using objAnswer As New DialogAnswer(strFile)
            CadRoutines.DrawSketchDXF(objSketch)
        End Using
        Dim colTooth As List(Of String()) = Entities(strFile)
        ' Each sketch entity becomes exactly one LINE or ARC.
        Assert.Equal(objSketch.Entities.Count, colTooth.Count)
        Assert.Contains(colTooth, Function(e) e(0) = "LINE")
        Assert.Contains(colTooth, Function(e) e(0) = "ARC")
        ' The tooth's file is removed first, so what is read next can only be the ring's output.
        IO.File.Delete(strFile)
        Using objAnswer As New DialogAnswer(strFile)
            CadRoutines.DrawTeethDXF(objSketch, 12)
        End Using
        Dim colRing As List(Of String()) = Entities(strFile)
        ' Twelve copies of the tooth, each with all of its entities.
        Assert.Equal(12 * colTooth.Count, colRing.Count)
        ' The second tooth is the first turned by 30 degrees about the gear axis.
        Dim objArc As String() = colRing.First(Function(e) e(0) = "ARC")
        ' The same arc in the next tooth is colTooth.Count entities further on, because teeth are
        ' written one after another.
        Dim objNext As String() = colRing(colRing.IndexOf(objArc) + colTooth.Count)
        ' Group 50 is an arc's start angle in degrees. With 12 teeth the step is 360 / 12 = 30,
        ' and Mod wraps a start of 345 to 15.
        Dim dblStart As Double = Val(objArc.First(Function(g) g.StartsWith("50=")).Substring(3))
        Dim dblNext As Double = Val(objNext.First(Function(g) g.StartsWith("50=")).Substring(3))
        Assert.Equal((dblStart + 30) Mod 360, dblNext, 3)
    End Sub

    <Fact> Public Sub OlderProductFileIsConvertedAndAMissingOneSkipped()
        Dim strFile As String = CadSession.Begin("Old.gtq")
        ' A file in the older product's form: its namespace in a link, then an m_SortVersion
        ' element set to null.
        IO.File.WriteAllText(strFile, "<a href=""/nsassem/GearTeq/GearTeq%2C"">" & "<m_SortVersion xsi:null=""1""/>")
        Default1.ConvertFile(strFile)
        ' The namespace is renamed and the null m_SortVersion element is removed completely.
        Assert.Equal("<a href=""/nsassem/GearTeqSE/GearTeqSE%2C"">", IO.File.ReadAllText(strFile))
        IO.File.Delete(strFile)
        ' Converting a path that no longer exists must not throw or create the file.
        Default1.ConvertFile(strFile)
        Assert.False(IO.File.Exists(strFile))
    End Sub

End Class
