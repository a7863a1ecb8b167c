' Builds a Solid Edge 2D profile from a collection of sketch entity descriptions, then joins the
' drawn lines, arcs and splines end to end with keypoint relations. DrawSketch first picks or
' inserts the sketch and, if an axis is given, draws it and returns it through objRevolveEntity.
' It then places each entity in collection order, applying its restraints and dimensions as it
' goes. It records each placed element in three parallel arrays indexed by a slot number b. A
' second pass reads those arrays to connect each slot to the one before it, and a last step ties
' the final chained element back to slot 1 so the profile closes.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports SolidEdgePart
Imports SolidEdgeFrameworkSupport
Partial Module CadRoutines
    ''' <summary>
    ''' mUnits scales every coordinate and dimension placement, and RotateRad turns only line
    ''' endpoints and is handed on to spline creation. blnInternal only changes which spline end is
    ''' used in keypoint joins. objRevolveEntity is written only when a non-zero axis is drawn;
    ''' otherwise it keeps whatever the caller passed in.
    ''' </summary>
    Function DrawSketch(ByVal objPart As Object, ByVal Col As Collection, ByVal mPlane As PartFeaturesALL.PlanesCI, ByVal objPlane As Object, ByRef objRevolveEntity As Object, ByVal strName As String, ByVal mAxis As LineCI, ByVal mUnits As Double, ByVal RotateRad As Single, ByVal blnInternal As Boolean) As Object
        ' With no collection nothing is drawn and no sketch is inserted, so the caller gets
        ' Nothing and objRevolveEntity is untouched.
        If Col Is Nothing Then Return Nothing
        ' b is the slot of the most recently placed element: it starts at 0 and is raised before
        ' each store, so the first element lands in slot 1 and slot 0 stays empty. As a Short it
        ' limits the count to 32767.
        Dim b As Short
        Dim c As Short
        Dim objEntity As Object
        ' The arrays run from 0 to Col.Count, so there is one slot per collection item plus the
        ' unused slot 0; all three are indexed by the same b.
        Dim arrObj(Col.Count) As Object
        ' arrInt holds an arc's Direction value so the keypoint pass can pick arc ends; every
        ' other slot keeps 0.
        Dim arrInt(Col.Count) As Integer
        ' arrET tells the keypoint pass whether a slot holds a line, an arc or a spline. Circles
        ' never set it, so their slots keep the enum's default value.
        Dim arrET(Col.Count) As SElineType
        Dim oProfile As SolidEdgePart.Profile
        Dim mRestraint As EntitiesCI.Restraints
        Dim mDimOrient As EntitiesCI.DimensionOrient
        Dim mOrigin As Object
        Dim dblXs As Double
        Dim dblXe As Double
        Dim dblYs As Double
        Dim dblYe As Double
        Dim dblPrevXe As Double
        Dim dblPrevYe As Double
        ' When ActiveSketch is requested, objPlane is taken as the profile itself; otherwise
        ' objPlane is the reference for a newly inserted sketch.
        If mPlane = PartFeaturesALL.PlanesCI.ActiveSketch Then
            oProfile = objPlane
        Else
            oProfile = InsertNewSketch(objPart, mPlane, objPlane)
        End If
        ' Both are reset here so the axis loop below starts from None.
        mRestraint = EntitiesCI.Restraints.None
        mDimOrient = EntitiesCI.DimensionOrient.None
        If Not mAxis Is Nothing Then
            ' An axis whose six coordinates are all zero means no axis is wanted, so nothing is
            ' drawn and objRevolveEntity is not set.
            If mAxis.Xs = 0 And mAxis.Ys = 0 And mAxis.Zs = 0 And mAxis.Xe = 0 And mAxis.Ye = 0 And mAxis.Ze = 0 Then

            Else
                ' The axis is drawn in unrotated coordinates. It is the entity that a
                ' DimensionPartner of -1 refers to further down.
                objRevolveEntity = CreateLineCI(objPart, oProfile, mAxis.Xs, mAxis.Ys, mAxis.Zs, Nothing, mAxis.Xe, mAxis.Ye, mAxis.Ze, Nothing, mUnits, mAxis.Construction)
                ' Each entity carries three restraint slots (0 to 2), and every non-None slot is
                ' applied in turn to the same element.
                For c = 0 To 2
                    mRestraint = mAxis.Restraint(c)
                    Select Case mRestraint
                        Case EntitiesCI.Restraints.Fixed
                            ConstraintFixedCI(objPart, oProfile, objRevolveEntity)
                        Case EntitiesCI.Restraints.Horizontal
                            ConstraintHorizontalCI(objPart, oProfile, objRevolveEntity)
                        Case EntitiesCI.Restraints.Vertical
                            ConstraintVerticalCI(objPart, oProfile, objRevolveEntity)
                    End Select
                Next
            End If
        End If
        Dim objLineS As Object = Nothing
        Dim objLineE As Object = Nothing
        ' Collection order sets slot numbers, so reordering Col changes both which earlier element
        ' a partner offset points at and which elements are chained together.
        For Each objEntity In Col
            If TypeOf objEntity Is LineCI Then
                ' Each endpoint is turned clockwise by RotateRad in the XY plane while Z is left
                ' alone. For example, with RotateRad = π/2 the start (1, 0) becomes x = 1·0 + 0·1
                ' = 0 and y = −1·1 + 0·0 = −1, giving (0, −1).
                dblXs = (objEntity.xs * Math.Cos(RotateRad)) + (objEntity.ys * Math.Sin(RotateRad))
                dblYs = (-objEntity.xs * Math.Sin(RotateRad)) + (objEntity.ys * Math.Cos(RotateRad))
                dblXe = (objEntity.xe * Math.Cos(RotateRad)) + (objEntity.ye * Math.Sin(RotateRad))
                dblYe = (-objEntity.xe * Math.Sin(RotateRad)) + (objEntity.ye * Math.Cos(RotateRad))
                ' Raising b first keeps slot 0 empty, and the new line is stored in the slot that
                ' partner offsets and the chaining pass will use.
                b = b + 1
                arrET(b) = SElineType.Line
                arrObj(b) = CreateLineCI(objPart, oProfile, dblXs, dblYs, objEntity.Zs, objLineE, dblXe, dblYe, objEntity.Ze, objLineS, mUnits, objEntity.Construction)
                dblPrevXe = dblXe
                dblPrevYe = dblYe
                ' The same index c walks the three restraint slots and the three dimension slots
                ' together, so slot c can carry one restraint and one dimension or relation.
                For c = 0 To 2
                    mRestraint = objEntity.Restraint(c)
                    Select Case mRestraint
                        Case EntitiesCI.Restraints.Fixed
                            ConstraintFixedCI(objPart, oProfile, arrObj(b))
                        Case EntitiesCI.Restraints.Horizontal
                            ConstraintHorizontalCI(objPart, oProfile, arrObj(b))
                        Case EntitiesCI.Restraints.None
                        Case EntitiesCI.Restraints.Vertical
                            ConstraintVerticalCI(objPart, oProfile, arrObj(b))
                    End Select
                    ' The dimension type chooses between a driving dimension, placed at Dimx/dimy
                    ' scaled by mUnits, and a geometric relation to a partner element.
                    mDimOrient = objEntity.DimensionType(c)
                    Select Case mDimOrient
                        Case EntitiesCI.DimensionOrient.FreeLengthAngle
                            Dim blnEntityPartner As Boolean = True
                            ' DimensionPartner encodes the reference: 0 means the part origin,
                            ' with blnEntityPartner set to False; -1 means the revolve axis; any
                            ' other n means the element placed n slots earlier. For example, with
                            ' b = 5 and n = 2 the reference is arrObj(3).
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                If objEntity.DimensionPartner(c) = -1 Then
                                    mOrigin = objRevolveEntity
                                Else
                                    mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                                End If

                            End If
                            ciAddDimensionAtAngle(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner, objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.TwoLineAngle
                            ' Two-line angles have no origin case, so 0 falls through to
                            ' arrObj(b), the line itself.
                            If objEntity.DimensionPartner(c) = -1 Then
                                mOrigin = objRevolveEntity
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ciAddDimensionTwoLineAngle(objPart, oProfile, arrObj(b), mOrigin, objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.FreeLengthHorizontal
                            ciAddFreeLengthHorizontalDimension(objPart, oProfile, arrObj(b), objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.FreeLengthVertical
                            ciAddFreeLengthVerticalDimension(objPart, oProfile, arrObj(b), objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Diameter
                            ciAddDiameterDimension(objPart, oProfile, arrObj(b), objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Horizontal
                            Dim blnEntityPartner As Boolean = True
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                If objEntity.DimensionPartner(c) = -1 Then
                                    mOrigin = objRevolveEntity
                                Else
                                    mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                                End If

                            End If
                            ciAddHorizontalDimension(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner, objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Vertical
                            Dim blnEntityPartner As Boolean = True
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                If objEntity.DimensionPartner(c) = -1 Then
                                    mOrigin = objRevolveEntity
                                Else
                                    mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                                End If

                            End If
                            ciAddVerticalDimension(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner, objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Equal
                            ' The relation cases use the offset directly with no 0 or -1 handling,
                            ' so the partner must be an element already placed n slots before this
                            ' one.
                            ConstraintEqualCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Parallel
                            ConstraintParallelCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        ' Symmetrical is accepted but adds nothing.
                        Case EntitiesCI.DimensionOrient.Symmetrical

                        Case EntitiesCI.DimensionOrient.Tangent
                            ConstraintTangentCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Concentric
                            Dim blnEntityPartner As Boolean = True
                            ' Concentric has no axis case: 0 means the origin, and any other value
                            ' is treated as a slot offset.
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ConstraintConcentricCI(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner)
                        Case EntitiesCI.DimensionOrient.Coincident
                            ConstraintCoincidentCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Colinear
                            ConstraintColinearCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Perpendicular
                            ConstraintPerpendicularCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Middle
                            ConstraintMiddleCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Pierce
                            ConstraintPierceCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                    End Select
                Next
            ElseIf TypeOf objEntity Is CircleCI Then
                ' Circle centres are passed without applying RotateRad, and arrET is left unset,
                ' so circles stay out of the end-to-end chain.
                b = b + 1
                arrObj(b) = CreateCircleCI(objPart, oProfile, objEntity.Xc, objEntity.Yc, objEntity.Zc, objEntity.Diameter, mUnits, objEntity.Construction)
                For c = 0 To 2
                    mRestraint = objEntity.Restraint(c)
                    ' Only Fixed has an effect on a circle; the Horizontal, None and Vertical
                    ' branches are empty.
                    Select Case mRestraint
                        Case EntitiesCI.Restraints.Fixed
                            ConstraintFixedCI(objPart, oProfile, arrObj(b))
                        Case EntitiesCI.Restraints.Horizontal

                        Case EntitiesCI.Restraints.None

                        Case EntitiesCI.Restraints.Vertical

                    End Select
                    mDimOrient = objEntity.DimensionType(c)
                    ' Circles respond only to Diameter and Concentric; any other dimension type is
                    ' ignored.
                    Select Case mDimOrient
                        Case EntitiesCI.DimensionOrient.Diameter
                            ciAddDiameterDimension(objPart, oProfile, arrObj(b), objEntity.Dimx(c) * mUnits, objEntity.dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Concentric
                            Dim blnEntityPartner As Boolean = True
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ConstraintConcentricCI(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner)
                    End Select
                Next
            ElseIf TypeOf objEntity Is RectangleCI Then
                ' Rectangles are skipped without taking a slot, so later partner offsets count
                ' only placed elements.
                Continue For
            ElseIf TypeOf objEntity Is ArcByCSECI Then
                b = b + 1
                ' The arc's Direction goes into arrInt so the chaining pass can tell which arc
                ' keypoint, 1 or 2, should meet each neighbour.
                arrET(b) = SElineType.Arc
                ' Arc centre, start and end are passed without RotateRad.
                arrObj(b) = CreateArcCI(objPart, oProfile, objEntity.Xc, objEntity.Yc, objEntity.Zc, objEntity.Xs, objEntity.Ys, objEntity.Zs, Nothing, objEntity.Xe, objEntity.Ye, objEntity.Ze, Nothing, mUnits, objEntity.Construction, objEntity.Direction)
                arrInt(b) = objEntity.Direction
                For c = 0 To 2
                    mRestraint = objEntity.Restraint(c)
                    ' For arcs only a Fixed restraint is applied; Horizontal and Vertical
                    ' restraints are ignored.
                    If mRestraint = EntitiesCI.Restraints.Fixed Then
                        ConstraintFixedCI(objPart, oProfile, arrObj(b))
                    End If
                    mDimOrient = objEntity.DimensionType(c)
                    Select Case mDimOrient
                        Case EntitiesCI.DimensionOrient.Diameter
                            ' The arc diameter dimension is placed at (0, 0) instead of at the
                            ' entity's Dimx/Dimy.
                            ciAddDiameterDimension(objPart, oProfile, arrObj(b), 0, 0, 0, objEntity.DimensionName(c))

                        Case EntitiesCI.DimensionOrient.Horizontal
                            Dim blnEntityPartner As Boolean = True
                            ' Arc Horizontal and Vertical dimensions have no axis case: 0 means
                            ' the origin, and any other value is treated as a slot offset.
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ciAddHorizontalDimension(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner, objEntity.DimX(c) * mUnits, objEntity.Dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Vertical
                            Dim blnEntityPartner As Boolean = True
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ciAddVerticalDimension(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner, objEntity.DimX(c) * mUnits, objEntity.Dimy(c) * mUnits, 0, objEntity.DimensionName(c))
                        Case EntitiesCI.DimensionOrient.Equal
                            ConstraintEqualCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Parallel
                            ConstraintParallelCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Symmetrical

                        Case EntitiesCI.DimensionOrient.Tangent
                            ConstraintTangentCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                        Case EntitiesCI.DimensionOrient.Concentric
                            Dim blnEntityPartner As Boolean = True
                            If objEntity.DimensionPartner(c) = 0 Then
                                mOrigin = GetOrigin(objPart)
                                blnEntityPartner = False
                            Else
                                mOrigin = arrObj(b - objEntity.DimensionPartner(c))
                            End If
                            ConstraintConcentricCI(objPart, oProfile, arrObj(b), mOrigin, blnEntityPartner)
                        Case EntitiesCI.DimensionOrient.Coincident
                            ConstraintCoincidentCI(objPart, oProfile, arrObj(b), arrObj(b - objEntity.DimensionPartner(c)))
                    End Select
                Next
            ElseIf TypeOf objEntity Is SplineCI Then

                Dim objSpline As SplineCI = objEntity
                ' A spline always goes into slot 1 instead of the next slot, replacing whatever
                ' slot 1 held. The next entity then goes into slot 2, so the spline becomes the
                ' start of the chain and the target of the closing join.
                b = 1
                ' Spline geometry comes from objSpline.Db and is rotated by the called routine
                ' using RotateRad. Its constraint behaviour follows the global involute-sketch
                ' option, and no restraints or dimensions are applied here.
                arrObj(b) = CreateSplineCI(objPart, oProfile, objSpline.Db, mUnits, objSpline.Is2d, objSpline.Construction, Default1.objOptions.Constrain_Involute_Sketch, RotateRad)
                arrET(b) = SElineType.Spline
            End If
        Next
        ' This check comes only after every entity has been processed against oProfile.
        If oProfile Is Nothing Then Return Nothing
        Dim objKeypoint As SolidEdgeFrameworkSupport.Relation2d
        Dim objRelations As SolidEdgeFrameworkSupport.Relations2d = oProfile.Relations2d
        Dim intEndIndex As Short
        ' The chaining pass runs to Col.Count whatever b reached, so trailing slots left empty by
        ' skipped rectangles are visited too; their type is the default and their object is
        ' Nothing.
        intEndIndex = arrET.Length - 1
        ' Each slot c is joined to slot c − 1 by a keypoint relation. The kind of both slots
        ' decides which keypoint indices meet, and most joins are wrapped so that a failed
        ' relation is skipped without stopping the sketch.
        For c = 1 To intEndIndex
            Select Case arrET(c)
                Case SElineType.Arc
                    Select Case arrET(c - 1)
                        Case SElineType.Arc
                            ' For two arcs, the previous arc gives keypoint 2 when its Direction
                            ' is positive and 1 otherwise, and the current arc gives 1 when
                            ' positive and 2 otherwise. For example, previous +1 and current −1
                            ' joins (prev, 2) to (cur, 2).
                            If arrInt(c - 1) > 0 Then
                                If arrInt(c) > 0 Then
                                    Try
                                        objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 2, arrObj(c), 1, Type.Missing)
                                    Catch ex1 As Exception

                                    End Try

                                Else
                                    Try
                                        objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 2, arrObj(c), 2, Type.Missing)
                                    Catch ex2 As Exception

                                    End Try

                                End If
                            Else
                                Try
                                    If arrInt(c) > 0 Then
                                        objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 1, Type.Missing)
                                    Else
                                        objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 2, Type.Missing)
                                    End If
                                Catch ex3 As Exception

                                End Try

                            End If
                        Case SElineType.Line
                            ' A line ending at an arc always uses line keypoint 1, while the arc's
                            ' Direction sign picks keypoint 1 (positive) or 2.
                            If arrInt(c) > 0 Then
                                Try
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 1, Type.Missing)
                                Catch
                                End Try

                            Else
                                Try
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 2, Type.Missing)
                                Catch
                                End Try

                            End If
                        Case SElineType.Spline
                            ' Spline into arc: when not internal, the spline's last node index
                            ' NodeCount − 1 is used (4 for five nodes); when internal, node 0 is
                            ' used. The arc side is keypoint 2 in every branch. There is no Try
                            ' here, so a failure propagates to the caller.
                            If blnInternal = False Then
                                If arrInt(c) > 0 Then
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), arrObj(c - 1).NodeCount - 1, arrObj(c), 2, Type.Missing)
                                Else
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), arrObj(c - 1).NodeCount - 1, arrObj(c), 2, Type.Missing)
                                End If
                            Else
                                objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 0, arrObj(c), 2, Type.Missing)
                            End If

                    End Select
                Case SElineType.Line
                    Select Case arrET(c - 1)
                        Case SElineType.Arc
                            ' An arc leading into a line gives keypoint 2 when its Direction is
                            ' positive and 1 otherwise, and it always meets line keypoint 0.
                            If arrInt(c - 1) > 0 Then
                                Try
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 2, arrObj(c), 0, Type.Missing)
                                Catch ex As Exception

                                End Try

                            Else
                                Try
                                    objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 0, Type.Missing)
                                Catch ex As Exception

                                End Try

                            End If
                        Case SElineType.Line
                            Try
                                ' Consecutive lines join the previous line's keypoint 1 to the
                                ' current line's keypoint 0.
                                objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), 1, arrObj(c), 0, Type.Missing)
                            Catch

                            End Try

                        Case SElineType.Spline
                            ' A spline leading into a line always gives its last node, NodeCount −
                            ' 1, whatever blnInternal says, and this join is not wrapped in Try.
                            Dim objSplineSL As SolidEdgeFrameworkSupport.BSplineCurve2d = arrObj(c - 1)
                            Dim NodeCount As Integer = objSplineSL.NodeCount - 1
                            objKeypoint = objRelations.AddKeypoint(arrObj(c - 1), NodeCount, arrObj(c), 0, Type.Missing)
                    End Select
            End Select
        Next
        ' This closes the profile by joining the last line, arc or spline placed back to the
        ' element in slot 1. Circles are not part of the chain.
        c = b
        ' The closing join starts from the last placed slot and steps back past circles, but never
        ' goes below slot 1.
        Do While c > 1 AndAlso TypeOf arrObj(c) Is SolidEdgeFrameworkSupport.Circle2d
            c = c - 1
        Loop
        ' A closing join is made only when the last chained element is an arc or a line; a spline
        ' in that position gets no closing relation.
        Select Case arrET(c)
            Case SElineType.Arc
                Select Case arrET(1)
                    Case SElineType.Arc
                        Try
                            ' With arcs at both ends, the last arc gives keypoint 2 when its
                            ' Direction is positive and 1 otherwise. The first arc gives 1 when
                            ' positive and 2 otherwise; for example, last +1 and first −1 joins
                            ' (first, 2) to (last, 2).
                            If arrInt(c) > 0 Then
                                If arrInt(1) > 0 Then
                                    objKeypoint = objRelations.AddKeypoint(arrObj(1), 1, arrObj(c), 2, Type.Missing)
                                Else
                                    objKeypoint = objRelations.AddKeypoint(arrObj(1), 2, arrObj(c), 2, Type.Missing)
                                End If
                            Else
                                If arrInt(1) > 0 Then
                                    objKeypoint = objRelations.AddKeypoint(arrObj(1), 1, arrObj(c), 1, Type.Missing)
                                Else
                                    objKeypoint = objRelations.AddKeypoint(arrObj(1), 2, arrObj(c), 1, Type.Missing)
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    Case SElineType.Line
                        Try
                            If arrInt(c) > 0 Then
                                ' A first-slot line always gives keypoint 0 to the closing arc,
                                ' whose end is again chosen by its Direction sign.
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 2, Type.Missing)
                            Else
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 1, Type.Missing)
                            End If
                        Catch ex As Exception

                        End Try

                    Case SElineType.Spline
                        ' These branches reverse the forward-pass choice. When not internal,
                        ' spline node 0 meets the closing arc; when internal, node NodeCount − 1
                        ' does. The arc side is keypoint 1 either way, and no Try is used.
                        If blnInternal = False Then
                            If arrInt(c) > 0 Then
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 1, Type.Missing)
                            Else
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 1, Type.Missing)
                            End If
                        Else
                            Dim objSpline1 As SolidEdgeFrameworkSupport.BSplineCurve2d = arrObj(1)
                            Dim NodeCount As Integer = objSpline1.NodeCount - 1
                            If arrInt(c) > 0 Then
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), NodeCount, arrObj(c), 1, Type.Missing)
                            Else
                                objKeypoint = objRelations.AddKeypoint(arrObj(1), NodeCount, arrObj(c), 1, Type.Missing)
                            End If
                        End If
                End Select
            Case SElineType.Line
                Select Case arrET(1)
                    Case SElineType.Arc
                        ' When the first slot is an arc and the last is a line, the arc gives
                        ' keypoint 1 for a positive Direction and 2 otherwise, and the line always
                        ' gives keypoint 1. This join is not wrapped in Try.
                        If arrInt(1) > 0 Then
                            objKeypoint = objRelations.AddKeypoint(arrObj(1), 1, arrObj(c), 1, Type.Missing)
                        Else
                            objKeypoint = objRelations.AddKeypoint(arrObj(1), 2, arrObj(c), 1, Type.Missing)
                        End If
                    Case SElineType.Line
                        Try
                            ' Line to line closing joins the first line's keypoint 0 to the last
                            ' line's keypoint 1, the reverse of the forward pairing.
                            objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 1, Type.Missing)
                        Catch ex As Exception

                        End Try

                    Case SElineType.Spline
                        ' A first-slot spline always closes from node 0 into the last line's
                        ' keypoint 1, whatever blnInternal says.
                        objKeypoint = objRelations.AddKeypoint(arrObj(1), 0, arrObj(c), 1, Type.Missing)
                End Select
            ' All three branches are empty, so a spline in the last chained slot leaves the
            ' profile unclosed.
            Case SElineType.Spline
                Select Case arrET(1)
                    Case SElineType.Arc

                    Case SElineType.Line

                    Case SElineType.Spline

                End Select
        End Select
        ' The name is applied only after all elements and relations exist, and the same profile
        ' object is returned to the caller.
        SetName(oProfile, strName)
        Return oProfile
    End Function

End Module
