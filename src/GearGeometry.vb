''' <summary>
''' The sketch shapes that the components' part descriptions share: closed outlines, revolve
''' rectangles and the involute tooth space.
''' </summary>
Public Module GearGeometry

    ''' <summary>
    ''' The lines of a closed polygon through the x, y pairs of dblPoints.
    ''' </summary>
    Public Function Outline(ByVal dblPoints() As Double) As Collection
        Dim colLines As New Collection
        Dim n As Integer = dblPoints.Length \ 2
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            Dim objLine As New LineCI
            objLine.Xs = dblPoints(2 * i) : objLine.Ys = dblPoints(2 * i + 1)
            objLine.Xe = dblPoints(2 * j) : objLine.Ye = dblPoints(2 * j + 1)
            colLines.Add(objLine)
        Next
        Return colLines
    End Function

    ''' <summary>
    ''' A closed rectangle on the Front plane from radius r1 to r2 and from y1 to y2 along the
    ''' axis (sketch Y), ready to be revolved about that axis.
    ''' </summary>
    Public Function RevolveSketch(ByVal strName As String, ByVal y1 As Double, ByVal y2 As Double, ByVal r1 As Double, ByVal r2 As Double) As SketchCI
        Dim objSketch As New SketchCI
        objSketch.SketchName = strName
        objSketch.Entities = Outline(New Double() {r1, y1, r2, y1, r2, y2, r1, y2})
        Return objSketch
    End Function

    ''' <summary>
    ''' The axis of every revolve: sketch Y through the origin.
    ''' </summary>
    Public Function RevolveAxis(ByVal dblLength As Double) As LineCI
        Dim objAxis As New LineCI
        objAxis.Ys = -dblLength : objAxis.Ye = dblLength
        objAxis.Construction = True
        Return objAxis
    End Function

    ''' <summary>
    ''' How many points describe one involute flank, from Options.Involute_Precision.
    ''' </summary>
    Public Function InvolutePoints() As Integer
        Select Case Default1.objOptions.Involute_Precision
            Case Options.InvolutePrecision.Very_High
                Return 25
            Case Options.InvolutePrecision.High
                Return 20
            Case Options.InvolutePrecision.Low
                Return 10
            Case Else
                Return 15
        End Select
    End Function

    ''' <summary>
    ''' tan(a) - a, the involute function of a pressure angle a in radians.
    ''' </summary>
    Public Function Inv(ByVal dblAngle As Double) As Double
        Return Math.Tan(dblAngle) - dblAngle
    End Function

    ''' <summary>
    ''' An arc about the origin of radius r from angle a1 to a2 (radians, counter-clockwise).
    ''' </summary>
    Public Function ArcAboutOrigin(ByVal r As Double, ByVal a1 As Double, ByVal a2 As Double) As ArcByCSECI
        Dim objArc As New ArcByCSECI
        objArc.Xs = r * Math.Cos(a1) : objArc.Ys = r * Math.Sin(a1)
        objArc.Xe = r * Math.Cos(a2) : objArc.Ye = r * Math.Sin(a2)
        objArc.Direction = 1
        Return objArc
    End Function

    ''' <summary>
    ''' The tooth space of an involute gear, centred on the sketch +Y axis about the gear centre at
    ''' the origin, on the Top plane: one spline up the left involute flank, across the space at
    ''' dblOuterRadius and down the right flank, closed by an arc at dblInnerRadius.
    ''' dblSpaceAngle is the space's half-angle at the pitch circle in radians. For an internal
    ''' gear the space narrows outward. Below the base circle a flank runs radially.
    ''' </summary>
    Public Function ToothSpaceSketch(ByVal strName As String, ByVal dblPitchRadius As Double, ByVal dblBaseRadius As Double, ByVal dblSpaceAngle As Double,
                                     ByVal dblInnerRadius As Double, ByVal dblOuterRadius As Double, ByVal blnInternal As Boolean) As SketchCI
        Dim n As Integer = InvolutePoints()
        Dim dblSign As Double = If(blnInternal, -1, 1)
        Dim dblInvPitch As Double = Inv(Math.Acos(dblBaseRadius / dblPitchRadius))
        ' The left flank from the inner radius out, three points across the outer radius, then
        ' the right flank back in.
        Dim dblPoints(4 * n + 5) As Double
        Dim dblHalfInner, dblHalfOuter As Double
        For i As Integer = 0 To n - 1
            Dim r As Double = dblInnerRadius + (dblOuterRadius - dblInnerRadius) * i / (n - 1)
            Dim dblHalf As Double = dblSpaceAngle + dblSign * (Inv(Math.Acos(Math.Min(1, dblBaseRadius / r))) - dblInvPitch)
            Dim k As Integer = 2 * n + 2 - i
            dblPoints(2 * i) = -r * Math.Sin(dblHalf) : dblPoints(2 * i + 1) = r * Math.Cos(dblHalf)
            dblPoints(2 * k) = r * Math.Sin(dblHalf) : dblPoints(2 * k + 1) = r * Math.Cos(dblHalf)
            If i = 0 Then dblHalfInner = dblHalf
            If i = n - 1 Then dblHalfOuter = dblHalf
        Next
        For j As Integer = 1 To 3
            Dim a As Double = dblHalfOuter * (1 - j / 2)
            dblPoints(2 * (n - 1 + j)) = -dblOuterRadius * Math.Sin(a)
            dblPoints(2 * (n - 1 + j) + 1) = dblOuterRadius * Math.Cos(a)
        Next
        Dim objSketch As New SketchCI
        objSketch.SketchName = strName
        objSketch.Plane = PartFeaturesALL.PlanesCI.Top
        objSketch.Entities = New Collection
        Dim objFlanks As New SplineCI
        objFlanks.Db = dblPoints
        objSketch.Entities.Add(objFlanks)
        objSketch.Entities.Add(ArcAboutOrigin(dblInnerRadius, Math.PI / 2 - dblHalfInner, Math.PI / 2 + dblHalfInner))
        Return objSketch
    End Function

    ''' <summary>
    ''' The positions joined to myAP's part (MateType joined sides), or Nothing when none are.
    ''' </summary>
    Public Function JoinedPositions(ByVal myAP As AssyPosition) As Collection
        If myAP Is Nothing Then Return Nothing
        Dim colJoined As New Collection
        For Each Pos As AssyPosition In Default1.objAssemblyGearTeq.colAssyPositions
            If Pos.objParentAssyPosition Is myAP And (Pos.intMateType = MateType.Joined_Part_Side_1 Or Pos.intMateType = MateType.Joined_Part_Side_2) Then colJoined.Add(Pos)
        Next
        If colJoined.Count = 0 Then Return Nothing
        Return colJoined
    End Function

    ''' <summary>
    ''' How far a joined part's tooth sketch lies from its parent's mid plane: half of each face
    ''' width, toward side 1 (positive) or side 2 (negative). 0 for a part that is not joined.
    ''' </summary>
    Public Function JoinedOffset(ByVal myAP As AssyPosition, ByVal dblFaceWidth As Double) As Double
        If myAP Is Nothing OrElse myAP.objParentAssyPosition Is Nothing Then Return 0
        Dim dblOffset As Double = (myAP.objParentAssyPosition.objComponent.dblFaceWidth + dblFaceWidth) / 2
        Select Case myAP.intMateType
            Case MateType.Joined_Part_Side_1
                Return dblOffset
            Case MateType.Joined_Part_Side_2
                Return -dblOffset
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' A closed tooth space on the Top plane, symmetric about the sketch +Y axis, from the pieces
    ''' of its right half in order from the bottom centre up to the outside, each {0 line or 1
    ''' arc, xc, yc, xs, ys, xe, ye}: the right half, an arc about the origin over to the mirrored
    ''' left half, and that half back down. An arc turns the short way from start to end. The
    ''' outline starts after its last line, so it ends with a line as DrawSketch's closing join
    ''' expects.
    ''' </summary>
    Public Function SymmetricSpaceSketch(ByVal strName As String, ByVal colRight As System.Collections.Generic.List(Of Double())) As SketchCI
        Dim colAll As New System.Collections.Generic.List(Of Double())(colRight)
        Dim s() As Double = colRight(colRight.Count - 1)
        colAll.Add(New Double() {1, 0, 0, s(5), s(6), -s(5), s(6)})
        For i As Integer = colRight.Count - 1 To 0 Step -1
            s = colRight(i)
            colAll.Add(New Double() {s(0), -s(1), s(2), -s(5), s(6), -s(3), s(4)})
        Next
        Dim k As Integer = colAll.FindLastIndex(Function(p) p(0) = 0)
        Dim objSketch As New SketchCI
        objSketch.SketchName = strName
        objSketch.Plane = PartFeaturesALL.PlanesCI.Top
        objSketch.Entities = New Collection
        For i As Integer = 1 To colAll.Count
            s = colAll((k + i) Mod colAll.Count)
            If s(0) = 0 Then
                Dim objLine As New LineCI
                objLine.Xs = s(3) : objLine.Ys = s(4) : objLine.Xe = s(5) : objLine.Ye = s(6)
                objSketch.Entities.Add(objLine)
            Else
                Dim objArc As New ArcByCSECI
                objArc.Xc = s(1) : objArc.Yc = s(2) : objArc.Xs = s(3) : objArc.Ys = s(4) : objArc.Xe = s(5) : objArc.Ye = s(6)
                objArc.Direction = If((s(3) - s(1)) * (s(6) - s(2)) - (s(4) - s(2)) * (s(5) - s(1)) >= 0, 1S, -1S)
                objSketch.Entities.Add(objArc)
            End If
        Next
        Return objSketch
    End Function

End Module
