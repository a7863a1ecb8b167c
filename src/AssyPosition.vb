Imports System.Collections.Generic
Imports System.ComponentModel

''' <summary>
''' One component placed in the assembly: where it sits (metres), its parent position and how it
''' meets the parent. It also writes the assembly notes about the gears it meshes with.
''' </summary>
Public Class AssyPosition

#Region " Properties - Browsable"

    <Category("a Position"), Description("Component is the name of the component at this position.")> _
    Public ReadOnly Property Component() As String
        Get
            If objComponent Is Nothing Then Return ""
            Return objComponent.strName
        End Get
    End Property

    <Category("a Position"), Description("Parent is the component this one is placed against.")> _
    Public ReadOnly Property Parent() As String
        Get
            If objParentAssyPosition Is Nothing Then Return ""
            Return objParentAssyPosition.Component
        End Get
    End Property

    <Category("a Position"), Description("Mate Type is how this component meets its parent: meshing, or joined to one side of it as one part.")> _
    Public Property Mate_Type() As MateType
        Get
            Return intMateType
        End Get
        Set(ByVal Value As MateType)
            intMateType = Value
        End Set
    End Property

    <Category("b Location"), Description("X is the position along the assembly's X axis.")> _
    Public Property X() As String
        Get
            Return Format(dblX, "0.000000m")
        End Get
        Set(ByVal Value As String)
            SetLocation(Value, dblX)
        End Set
    End Property

    <Category("b Location"), Description("Y is the position along the assembly's Y axis.")> _
    Public Property Y() As String
        Get
            Return Format(dblY, "0.000000m")
        End Get
        Set(ByVal Value As String)
            SetLocation(Value, dblY)
        End Set
    End Property

    <Category("b Location"), Description("Z is the position along the assembly's Z axis.")> _
    Public Property Z() As String
        Get
            Return Format(dblZ, "0.000000m")
        End Get
        Set(ByVal Value As String)
            SetLocation(Value, dblZ)
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property objComponent() As Object
    <Browsable(False)> Public Property objParentAssyPosition() As AssyPosition
    <Browsable(False)> Public Property intMateType() As MateType = MateType.Mesh
    <Browsable(False)> Public Property dblX() As Double
    <Browsable(False)> Public Property dblY() As Double
    <Browsable(False)> Public Property dblZ() As Double

#End Region

    Private Sub SetLocation(ByVal Value As String, ByRef dblValue As Double)
        Dim dbl As Double
        Dim blnValue As Boolean
        Default1.ExtractLinearValue(Value, dbl, 6, "m ", blnValue)
        If blnValue Then dblValue = dbl
    End Sub

    ''' <summary>
    ''' The position whose component meshes with this one: the parent, or else the first child,
    ''' when both hold a component of type T. Nothing when there is none.
    ''' </summary>
    Private Function MeshPartner(Of T)() As AssyPosition
        If objParentAssyPosition IsNot Nothing AndAlso intMateType = MateType.Mesh AndAlso TypeOf objParentAssyPosition.objComponent Is T Then
            Return objParentAssyPosition
        End If
        For Each Pos As AssyPosition In Default1.objAssemblyGearTeq.colAssyPositions
            If Pos.objParentAssyPosition Is Me And Pos.intMateType = MateType.Mesh And TypeOf Pos.objComponent Is T Then Return Pos
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The lines of the gear mesh note: this position's spur and the spur it meshes with, their
    ''' teeth, pitch, ratio and center distance. No lines when there is no such mesh.
    ''' </summary>
    Public Function GetAssemblyNoteText() As String()
        Dim objMate As AssyPosition = MeshPartner(Of Spur)()
        If Not TypeOf objComponent Is Spur Or objMate Is Nothing Then Return New String() {}
        Dim objGear As Spur = objComponent
        Dim objOther As Spur = objMate.objComponent
        Dim strFormat As String = objGear.strDecimals
        ' An internal gear and its pinion are half their pitch diameters' difference apart.
        Dim dblCenter As Double = (objGear.dblPitchDiameter + objOther.dblPitchDiameter) / 2
        If objGear.External_Internal_Rack = Spur.ExternalInternalRack.Internal Or objOther.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
            dblCenter = Math.Abs(objGear.dblPitchDiameter - objOther.dblPitchDiameter) / 2
        End If
        Return New String() {
            Default1.CadCase("GEAR MESH DATA"),
            Default1.CadCase("Gear: " & objGear.strName & ", " & objGear.intNumberOfTeeth & " teeth, pitch diameter " & Format(objGear.dblPitchDiameter, strFormat & objGear.LengthUnits)),
            Default1.CadCase("Mating Gear: " & objOther.strName & ", " & objOther.intNumberOfTeeth & " teeth, pitch diameter " & Format(objOther.dblPitchDiameter, strFormat & objGear.LengthUnits)),
            Default1.CadCase("Module: " & Format(objGear.dblModule, strFormat) & "   Diametral Pitch: " & Format(Default1.m254 / objGear.dblModule, strFormat)),
            Default1.CadCase("Ratio: " & Format(objOther.intNumberOfTeeth / objGear.intNumberOfTeeth, strFormat) & ":1"),
            Default1.CadCase("Center Distance: " & Format(dblCenter, strFormat & objGear.LengthUnits))}
    End Function

    ''' <summary>
    ''' The lines of the spline fit note: the external and the internal spline of the pair this
    ''' position belongs to. No lines when there is no such pair.
    ''' </summary>
    Public Function GetSplineAssemblyNoteText() As String()
        Dim objExternal As SplineExternal = Nothing
        Dim objInternal As SplineInternal = Nothing
        If TypeOf objComponent Is SplineExternal Then
            objExternal = objComponent
            Dim objMate As AssyPosition = MeshPartner(Of SplineInternal)()
            If objMate IsNot Nothing Then objInternal = objMate.objComponent
        ElseIf TypeOf objComponent Is SplineInternal Then
            objInternal = objComponent
            Dim objMate As AssyPosition = MeshPartner(Of SplineExternal)()
            If objMate IsNot Nothing Then objExternal = objMate.objComponent
        End If
        If objExternal Is Nothing Or objInternal Is Nothing Then Return New String() {}
        Return New String() {
            Default1.CadCase("SPLINE FIT DATA"),
            Default1.CadCase("External Spline: " & objExternal.strName & ", " & objExternal.intNumberOfTeeth & " teeth, " & objExternal.dblDiametralPitch & "/" & objExternal.dblStubPitch & " pitch"),
            Default1.CadCase("Internal Spline: " & objInternal.strName & ", " & objInternal.intNumberOfTeeth & " teeth, " & objInternal.dblDiametralPitch & "/" & objInternal.dblStubPitch & " pitch"),
            Default1.CadCase("Fit: " & objExternal.Spline_Fit_Class.ToString & " / " & objInternal.Spline_Fit_Class.ToString)}
    End Function

    ''' <summary>
    ''' The lines of the planet system note: the sun (an external spur with planets meshing
    ''' about it), its planets, the internal ring, the carrier and the ratio with the ring held.
    ''' </summary>
    Public Function GetPlanetAssemblyNoteText() As String()
        Dim objSun As Spur = Nothing, objPlanet As Spur = Nothing, objRing As Spur = Nothing
        Dim objCarrier As PlanetCarrier = Nothing
        Dim intPlanets As Integer
        Dim colLines As New List(Of String)
        For Each Pos As AssyPosition In Default1.objAssemblyGearTeq.colAssyPositions
            If TypeOf Pos.objComponent Is PlanetCarrier Then objCarrier = Pos.objComponent
            If TypeOf Pos.objComponent Is Spur Then
                Dim objGear As Spur = Pos.objComponent
                If objGear.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    objRing = objGear
                ElseIf Pos.objParentAssyPosition IsNot Nothing AndAlso TypeOf Pos.objParentAssyPosition.objComponent Is Spur AndAlso Pos.intMateType = MateType.Mesh Then
                    If objSun Is Nothing Or objSun Is Pos.objParentAssyPosition.objComponent Then
                        objSun = Pos.objParentAssyPosition.objComponent
                        objPlanet = objGear
                        intPlanets += 1
                    End If
                End If
            End If
        Next
        colLines.Add(Default1.CadCase("PLANET SYSTEM DATA"))
        If objSun IsNot Nothing Then
            colLines.Add(Default1.CadCase("Sun Gear: " & objSun.strName & ", " & objSun.intNumberOfTeeth & " teeth"))
            colLines.Add(Default1.CadCase("Planet Gears: " & intPlanets & " x " & objPlanet.strName & ", " & objPlanet.intNumberOfTeeth & " teeth"))
        End If
        If objRing IsNot Nothing Then colLines.Add(Default1.CadCase("Ring Gear: " & objRing.strName & ", " & objRing.intNumberOfTeeth & " teeth"))
        If objCarrier IsNot Nothing Then colLines.Add(Default1.CadCase("Carrier: " & objCarrier.strName))
        If objSun IsNot Nothing And objRing IsNot Nothing Then
            ' With the ring held, the sun turns 1 + ring teeth / sun teeth times for each turn of
            ' the carrier.
            colLines.Add(Default1.CadCase("Ratio: " & Format(1 + objRing.intNumberOfTeeth / objSun.intNumberOfTeeth, objSun.strDecimals) & ":1"))
        End If
        Return colLines.ToArray
    End Function

End Class
