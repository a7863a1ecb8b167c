' Builds Solid Edge sketch geometry from flat coordinate arrays and opens the application and its
' part or assembly documents. CreateSplineCI scales and filters points before adding a B-spline.
' In its 3D mode it also closes the spline with two lines that meet at an offset apex. Each
' successful spline call appends a two-element origin to the shared module array OriginArray. Arcs
' and circles are scaled by mUnits and handed to ConstructionCI for optional restyling. GetCAD
' caches the application in objApplication, and the document starters read their template paths
' from Default1.objOptions.
Imports SolidEdgeFramework
Imports SolidEdgePart
Imports SolidEdgeAssembly
Imports SolidEdgeFrameworkSupport
Imports System.Reflection
Imports System.Runtime.InteropServices


Partial Module CadRoutines



    ''' <summary>
    ''' Returns the new B-spline, or Nothing when objSketch is Nothing or the spline cannot be
    ''' added. With Is2d, myArray holds x,y pairs that are rotated and then scaled. Otherwise it
    ''' holds x,y,z triples that are projected into the sketch and joined by two closing lines.
    ''' </summary>
    Public Function CreateSplineCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal myArray() As Double, ByVal mUnits As Double, ByVal Is2d As Boolean, ByVal Construction As Boolean, ByVal Fixed As Boolean, ByVal RotateRad As Single) As Object
        Dim TempOne As Double
        Dim TempTwo As Double
        Dim mySplineArray0 As Double
        Dim mySplineArray1 As Double
        Dim array0 As Double
        Dim array1 As Double
        Dim link As Short
        Dim x1 As Double
        Dim y1 As Double
        Dim z1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim prevY As Double
        Dim Z2 As Double
        Dim lastY As Double
        Dim dontwrite As Boolean
        Dim prevX As Double
        Dim prevZ As Double
        Dim lastX As Double
        Dim lastZ As Double
        Dim objSplineCurve As Object
        Dim objCadDocument As SolidEdgePart.PartDocument
        Dim mySplineCurve As Object
        Dim Num_Pts As Short
        Dim mySplineArray() As Double
        Dim mySplineArray2() As Double
        Dim mySplineOrigin() As Double
        Dim myNewSplineCurve As Object
        Dim I As Short
        Dim myargs() As Object
        Dim blnArgsSet() As Boolean
        Dim myRetVal As Object
        Dim myargs2() As Object
        Dim node2 As Short
        If objSketch Is Nothing Then
            Return Nothing
        End If

        objCadDocument = objCadPart


        ' The 2D path returns straight after adding the curve, so it adds no closing lines or
        ' relations.
        If Is2d = True Then
            Dim numpts As Integer = -1
            ReDim mySplineArray(0 To 0)
            ' X2 and Y2 start at zero and then track the last kept rotated point. Because of that,
            ' a first point within 0.001 of the origin is also skipped.
            For t As Integer = 0 To myArray.Length / 2 - 1
                ' This rotates each pair clockwise by RotateRad. For example, (1, 0) with
                ' RotateRad = π/2 becomes (0, -1).
                mySplineArray0 = myArray(t * 2) * Math.Cos(RotateRad) + myArray(t * 2 + 1) * Math.Sin(RotateRad)
                mySplineArray1 = -myArray(t * 2) * Math.Sin(RotateRad) + myArray(t * 2 + 1) * Math.Cos(RotateRad)
                If Formulas.Length(X2, Y2, mySplineArray0, mySplineArray1) < 0.001 Then
                    Continue For
                End If
                numpts = numpts + 1
                ' numpts starts at -1, so the first kept point sets numpts to 0 and the upper
                ' bound to 1, a single x,y pair.
                ReDim Preserve mySplineArray(0 To numpts * 2 + 1)
                mySplineArray(numpts * 2) = mySplineArray0
                mySplineArray(numpts * 2 + 1) = mySplineArray1
                X2 = mySplineArray0
                Y2 = mySplineArray1
            Next

            ' Rotation and filtering use input units. Only the copy in mySplineArray2 is
            ' multiplied by mUnits before it goes to the sketch.
            ReDim mySplineArray2(0 To mySplineArray.Length - 1)

            For t As Integer = 0 To mySplineArray.Length - 1
                mySplineArray2(t) = mySplineArray(t) * mUnits
            Next


            ' OriginArray grows by one slot per call, and a Nothing array first becomes a single
            ' slot.
            If OriginArray Is Nothing Then
                ReDim Preserve OriginArray(0 To 0)
            Else
                ReDim Preserve OriginArray(0 To OriginArray.Length)
            End If
            ReDim mySplineOrigin(0 To 1)
            ' The slot holds the last rotated pair, even if that pair was skipped, scaled with y
            ' in slot 0 and x in slot 1.
            mySplineOrigin(1) = (mySplineArray0) * mUnits
            mySplineOrigin(0) = (mySplineArray1) * mUnits
            OriginArray(OriginArray.Length - 1) = mySplineOrigin

            ' ArraySize is the point count, half the array length, and Order 4 requests a cubic
            ' spline.
            myRetVal = objSketch.BSplineCurves2d.AddByPoints(Order:=4, ArraySize:=mySplineArray2.Length / 2, Array:=mySplineArray2)

            CreateSplineCI = myRetVal
            Exit Function
        End If

        Dim j As Short
        ' Num_Pts is the index of the last triple. For example, 12 values give 4 points and
        ' Num_Pts = 3.
        Num_Pts = CShort(myArray.Length / 3 - 1)
        Dim i_new As Integer = 0
        ' Two slots are reserved per input point. Each dropped duplicate later trims two slots
        ' from the end, so the final length is exactly twice the number of kept points.
        Dim myFilteredArray(0 To CInt(myArray.Length / 3 * 2 - 1)) As Double

        Dim firstY As Double = 0
        For i = 0 To Num_Pts

            ' The sketch's Convert3DCoordinate receives (x, z, -y) scaled by mUnits and returns
            ' sketch coordinates in x1 and y1.
            array0 = myArray(i * 3 + 0) * mUnits
            array1 = myArray(i * 3 + 2) * mUnits
            z1 = -myArray(i * 3 + 1) * mUnits
            objSketch.Convert3DCoordinate(array0, array1, z1, x1, y1)

            If i > 0 Then
                ' Compares raw input rounded to 4 decimals against the last kept point only.
                ' prevX, prevY and prevZ change only when a point is kept.
                If Math.Round(prevX, 4) = Math.Round(myArray(i * 3 + 0), 4) Then
                    If Math.Round(prevY, 4) = Math.Round(myArray(i * 3 + 1), 4) Then
                        If Math.Round(prevZ, 4) = Math.Round(myArray(i * 3 + 2), 4) Then
                            dontwrite = True
                            ' Cutting the upper bound to Length - 3 shortens the array by two.
                            ' This matches the one x,y pair that will not be written.
                            ReDim Preserve myFilteredArray(0 To myFilteredArray.Length - 3)
                        End If
                    End If
                End If
            End If
            If dontwrite = False Then

                prevX = myArray(i * 3 + 0)
                prevY = myArray(i * 3 + 1)
                prevZ = myArray(i * 3 + 2)

                ' link is the write cursor, and it advances by two only for kept points.
                myFilteredArray(link) = x1
                myFilteredArray(link + 1) = y1
                link = link + 2
            End If
            dontwrite = False

            ' Holds the sketch y of the point at index Int(Num_Pts / 2), in the same units as Y2.
            ' For example, that is index 4 when Num_Pts = 9.
            If i = Int(Num_Pts / 2) Then firstY = y1


            ' X2 and Y2 become the first point. lastX and lastY end up as the last projected point,
            ' even if that point was dropped as a duplicate.
            If i = 0 Then
                X2 = x1
                Y2 = y1
            End If

            lastX = x1
            lastY = y1

        Next
        mySplineCurve = Nothing
        Try
            ' On failure, the function returns before OriginArray is touched and before any
            ' closing lines are drawn.
            mySplineCurve = objSketch.BSplineCurves2d.AddByPoints(Order:=4, ArraySize:=myFilteredArray.Length / 2, Array:=myFilteredArray)
        Catch ex As Exception

            Return Nothing

        End Try


        Dim allrels As SolidEdgeFrameworkSupport.Relations2d = objSketch.Relations2d
        ' lastZ keeps its default of 0, so the closing lines are skipped only when the last point
        ' projects to exactly (0, 0).
        If lastX = 0 And lastY = 0 And lastZ = 0 Then
        Else

            ' LineLength is one tenth of the chord between the first and last projected points,
            ' and it is the apex's distance from the chord midpoint.
            Dim myAngle As Double = GearTeqSE.Formulas.GetLineAngle(X2, Y2, lastX, lastY) * Degree
            Dim LineLength As Double = GearTeqSE.Formulas.CalculateLineLength(X2, Y2, lastX, lastY) / 10


            ' firstY is the y of the middle point, so comparing it with Y2 picks which side of the
            ' chord the apex falls on. When the angle exceeds 1.58, it is set to a fixed -π/2
            ' instead of being shifted.
            If (Y2 < firstY) Then
                If myAngle > 1.58 Then
                    myAngle = -Math.PI / 2
                Else
                    myAngle -= Math.PI / 2
                End If

            Else
                myAngle += Math.PI / 2
            End If


            Dim centerX As Double = (lastX + X2) / 2
            Dim centerY As Double = (lastY + Y2) / 2


            ' For example, a chord from (0, 0) to (10, 0) with an adjusted angle of π/2 gives
            ' center (5, 0), LineLength 1 and apex (5, 1).
            Dim midX As Double = centerX + Math.Cos(myAngle) * LineLength
            Dim midY As Double = centerY + Math.Sin(myAngle) * LineLength

            ' myLine runs from the last point to the apex, and myOtherLine runs from the apex back
            ' to the first point.
            Dim myLine As SolidEdgeFrameworkSupport.Line2d = objSketch.Lines2d.AddBy2Points(lastX, lastY, midX, midY)
            Dim myOtherLine As SolidEdgeFrameworkSupport.Line2d = objSketch.Lines2d.AddBy2Points(midX, midY, X2, Y2)


            Dim k As SolidEdgeFrameworkSupport.Relation2d

            Try
                ' Keypoint relations tie spline keypoint 0 to keypoint 1 of myOtherLine, then
                ' chain the two lines, then tie the spline's last node, NodeCount - 1, to keypoint
                ' 0 of myLine. Any failure here is swallowed, so the spline and lines are still
                ' kept and returned.
                k = allrels.AddKeypoint(mySplineCurve, 0, myOtherLine, 1)
                k = allrels.AddKeypoint(myOtherLine, 0, myLine, 1)

                Dim i_new2 As Integer = mySplineCurve.NodeCount - 1
                k = allrels.AddKeypoint(mySplineCurve, i_new2, myLine, 0)

            Catch ex As Exception

            End Try

        End If


        If OriginArray Is Nothing Then
            ReDim Preserve OriginArray(0 To 0)
        Else
            ReDim Preserve OriginArray(0 To OriginArray.Length)
        End If
        ReDim mySplineOrigin(0 To 1)
        ' The 3D origin is the first filtered point, which is already in scaled sketch units, so
        ' it is not multiplied again.
        mySplineOrigin(0) = (myFilteredArray(0))
        mySplineOrigin(1) = (myFilteredArray(1))
        OriginArray(OriginArray.Length - 1) = mySplineOrigin

        CreateSplineCI = mySplineCurve

    End Function


    ''' <summary>
    ''' The center and end points are scaled by mUnits, while the Z values and point objects play no
    ''' part in the result.
    ''' </summary>
    Private Function CreateArcCI(ByVal objCadPart As Object, ByVal objSketch As Object, _
        ByVal Xc As Double, ByVal Yc As Double, ByVal Zc As Double, _
        ByVal Xs As Double, ByVal Ys As Double, ByVal Zs As Double, ByVal objStartPoint As Object, _
        ByVal Xe As Double, ByVal Ye As Double, ByVal Ze As Double, ByVal objEndPoint As Object, _
        ByVal mUnits As Double, ByVal Construction As Boolean, ByVal Direction As Short) As Object
        If objSketch Is Nothing Then
            Return Nothing
        End If

        ' A positive Direction passes start then end. Zero or a negative value passes them
        ' reversed, which sets how the arc is built between the two points.
        If Direction > 0 Then
            CreateArcCI = objSketch.Arcs2d.AddByCenterStartEnd(Xc * mUnits, Yc * mUnits, Xs * mUnits, Ys * mUnits, Xe * mUnits, Ye * mUnits)
        Else
            CreateArcCI = objSketch.Arcs2d.AddByCenterStartEnd(Xc * mUnits, Yc * mUnits, Xe * mUnits, Ye * mUnits, Xs * mUnits, Ys * mUnits)
        End If
        If CreateArcCI IsNot Nothing Then ConstructionCI(CreateArcCI, Construction)

    End Function

    Private Function CreateCircleCI(ByVal objCadPart As Object, ByVal objSketch As Object, _
        ByVal Xc As Double, ByVal Yc As Double, ByVal Zc As Double, ByVal dblDiameter As Double, _
            ByVal mUnits As Double, ByVal Construction As Boolean) As Object
        Dim Circle As SolidEdgeFrameworkSupport.Circle2d
        ' The radius is half the diameter times mUnits. For example, diameter 20 with mUnits 0.001
        ' gives a radius of 0.01.
        Circle = objSketch.Circles2d.AddByCenterRadius(Xc * mUnits, Yc * mUnits, dblDiameter / 2 * mUnits)

        If Circle IsNot Nothing Then ConstructionCI(Circle, Construction)
        Return Circle

    End Function

    ''' <summary>
    ''' This edits the element's own GeometryStyle2d in place when IsConstruction is True, and
    ''' leaves the style unchanged when it is False.
    ''' </summary>
    Private Sub ConstructionCI(ByVal Line As Object, ByVal IsConstruction As Boolean)
        If IsConstruction = True Then
            Dim sDefault As SolidEdgeFrameworkSupport.GeometryStyle2d
            sDefault = Line.Style
            ' ColorTranslator.ToWin32 turns the managed color into the integer color form the
            ' style property takes.
            sDefault.LinearColor = ColorTranslator.ToWin32(Color.BlanchedAlmond)
            sDefault.DashStrokePercent = 10
            sDefault.DashName = "Dash Dot Dot"
            sDefault.Width = 0.00013
        End If
    End Sub

    ''' <summary>
    ''' Caches the application in objApplication. It attaches to a running instance first and starts
    ''' one only if that fails. Returns Nothing if both fail.
    ''' </summary>
    Public Function GetCAD() As Object
        ' The cached instance is reused on later calls, so attaching or starting happens only
        ' while objApplication is Nothing.
        If objApplication Is Nothing Then
            Try
                objApplication = Marshal.GetActiveObject("SolidEdge.Application")
            Catch ex As Exception
                Try
                    objApplication = CreateObject("SolidEdge.Application", "")

                Catch ex2 As Exception

                End Try
            End Try
        End If
        If objApplication IsNot Nothing Then
            Try
                ' Val reads the number in the first three characters of the application's Version
                ' and compares it with the Minor part of this assembly's version. If it is
                ' greater, the cache is cleared, so the next call tries again.
                If Val(Left$(objApplication.Version, 3)) > My.Application.Info.Version.Minor Then
                    MessageBox.Show("This version of GearTeq is not compatible with this version of Solid Edge." & vbCr & _
                        "Please check our web site (www.Oblavio.com) for newer version of GearTeq.", "GearTeqSE", MessageBoxButtons.OK)
                    objApplication = Nothing
                    Return Nothing
                End If
                Return objApplication
            Catch
                objApplication = Nothing
                Return Nothing
            End Try
        Else

            Return Nothing
        End If
    End Function

    Public Function GetCadScaling(ByVal objC As Object) As Double


        Dim objUnitsOfMeasure As SolidEdgeFramework.UnitsOfMeasure = Nothing
        Dim dblModelLinearScaling As Double


        ' The result is always the module value m0254, whatever document is passed in.
        dblModelLinearScaling = m0254       'conversion factor from inches
        GetCadScaling = dblModelLinearScaling


    End Function

    Public Function CloseCadDoc(ByVal objCad As Object, ByVal strName As String) As Boolean
        Dim objDoc As Object
        Dim Result As Boolean
        Return Result
    End Function

    Public Function StartNewAssembly(ByVal objCAD As Object, ByVal myUnits As String) As Object
        Dim strTemplateFileAssembly As String = ""
        Dim strOldTemplateAssembly As String = ""
        Dim objUnitsOfMeasure As SolidEdgeFramework.UnitsOfMeasure
        Dim objAssemblyDocument As SolidEdgeAssembly.AssemblyDocument
        Dim objDocuments As SolidEdgeFramework.Documents
        Dim objNewDoc As Object
        Dim blnConstruction As Boolean = False

        ' Two option values are checked. strTemplateFileAssembly must be non-empty, but the
        ' document is created from Template_File_for_Assembly, which must also exist on disk.
        If Default1.objOptions.strTemplateFileAssembly = "" Then
            MessageBox.Show("Template for the assembly is empty. Specify a template in the GearTeq menu item CAD>Assembly template file...", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        End If
        strTemplateFileAssembly = Default1.objOptions.strTemplateFileAssembly

        Dim strTemplateFile As String

        strTemplateFile = Default1.objOptions.Template_File_for_Assembly

        If strTemplateFile = "" Then
            MessageBox.Show("A new assembly could not be started. A template file must be specified in the Options menu.", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        End If
        If Formulas.DetermineIfFileExists(strTemplateFile) = False Then
            MessageBox.Show("A new assembly could not be started. A valid template file must be specified in the Options menu.", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        End If

        Try
            objDocuments = objCAD.Documents
            objAssemblyDocument = CType(objDocuments.Add("SolidEdge.AssemblyDocument", strTemplateFile), SolidEdgeAssembly.AssemblyDocument)

            objUnitsOfMeasure = objAssemblyDocument.UnitsOfMeasure
            ' Only "in" or "IN" picks the first unit and precision setting for Item(1). Any other
            ' string, including an empty one, picks the second.
            Select Case myUnits
                Case "in", "IN"
                    objUnitsOfMeasure.Item(1).Units = 0
                    objUnitsOfMeasure.Item(1).Precision = 5
                Case Else
                    objUnitsOfMeasure.Item(1).Units = 17
                    objUnitsOfMeasure.Item(1).Precision = 4

            End Select

            Return objAssemblyDocument
        Catch
            Return Nothing
        End Try



    End Function

    Private Sub SetPlaneNames(ByVal objAnyThing As Object, ByVal blnAssy As Boolean)


        Exit Sub
    End Sub

    Private Function StartNewPart(ByVal objCAD As Object, ByVal myUnits As String) As Object
        Dim strTemplateFile As String
        ' An empty part template option is first replaced by a fixed path. That replacement is the
        ' file passed to Documents.Add, while Template_File_for_Component only decides whether a
        ' part is started.
        If Default1.objOptions.strTemplateFilePart = "" Then Default1.objOptions.strTemplateFilePart = "C:\Program Files\Solid Edge ST4\Template\iso part.par"
        strTemplateFile = Default1.objOptions.Template_File_for_Component
        If strTemplateFile <> "" Then
            Dim objDoc As SolidEdgePart.PartDocument

            Try
                objDoc = objCAD.Documents.Add("SolidEdge.PartDocument", Default1.objOptions.strTemplateFilePart)
                ' The document returned and given units is the application's active document after
                ' Add. The application is made visible before the units are changed.
                objDoc = objCAD.ActiveDocument
                Dim objUnitsOfMeasure As SolidEdgeFramework.UnitsOfMeasure
                objCAD.Visible = True
                objUnitsOfMeasure = objDoc.UnitsOfMeasure
                Select Case myUnits
                    Case "in", "IN"
                        objUnitsOfMeasure.Item(1).Units = 0
                        objUnitsOfMeasure.Item(1).Precision = 5
                    Case Else
                        objUnitsOfMeasure.Item(1).Units = 17
                        objUnitsOfMeasure.Item(1).Precision = 4
                End Select
                Return objDoc
            Catch
                Return Nothing
            End Try
        Else
            MessageBox.Show("A new part could not be started. The template file must be specified in the CAD menu.", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        End If
    End Function


End Module
