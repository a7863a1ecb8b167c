Imports System.ComponentModel

''' <summary>
''' The hub and bore of a component: a hub of Hub_Diameter standing Hub_Projection out of each
''' face, a chamfered bore, a keyway and the side that takes a mounting bushing. Lengths are in
''' the owner's LengthUnits; an empty value leaves that feature out of the part.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> Public Class HubBore

    Public Enum BushingSide
        None
        Side_1
        Side_2
    End Enum

#Region " Properties - Browsable"

    <Description("Hub Projection is how far the hub stands out of each face of the part.")> _
    Public Property Hub_Projection() As String
        Get
            Return Format(dblProjection, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblProjection)
        End Set
    End Property

    <Description("Hub Diameter is the outside diameter of the hub.")> _
    Public Property Hub_Diameter() As String
        Get
            Return Format(dblHubDiameter, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblHubDiameter)
        End Set
    End Property

    <Description("Bore is the diameter of the hole through the part.")> _
    Public Property Bore() As String
        Get
            Return Format(dblBore, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblBore)
        End Set
    End Property

    <Description("Chamfer is the 45 degree chamfer at each end of the bore.")> _
    Public Property Chamfer() As String
        Get
            Return Format(dblChamfer, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblChamfer)
        End Set
    End Property

    <Description("Keyway Width is the width of the keyway in the bore.")> _
    Public Property Keyway_Width() As String
        Get
            Return Format(dblKeywayWidth, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblKeywayWidth)
        End Set
    End Property

    <Description("Keyway Depth is how deep the keyway goes into the wall of the bore.")> _
    Public Property Keyway_Depth() As String
        Get
            Return Format(dblKeywayDepth, "0.0000" & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblKeywayDepth)
        End Set
    End Property

    <Description("Mounting Bushing Side is the face that takes a mounting bushing, if any.")> _
    Public Property Mounting_Bushing_Side() As BushingSide

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property LengthUnits() As String = "in"
    <Browsable(False)> Public Property dblProjection() As Double
    <Browsable(False)> Public Property dblHubDiameter() As Double
    <Browsable(False)> Public Property dblBore() As Double
    <Browsable(False)> Public Property dblChamfer() As Double
    <Browsable(False)> Public Property dblKeywayWidth() As Double
    <Browsable(False)> Public Property dblKeywayDepth() As Double

#End Region

    Private Sub SetLength(ByVal Value As String, ByRef dblValue As Double)
        Dim dbl As Double
        Dim blnValue As Boolean
        Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
        ' A negative length is dropped, so the grid shows the previous value again.
        If blnValue And dbl >= 0 Then dblValue = dbl
    End Sub

    ''' <summary>
    ''' Multiplies every length by dblFactor, as a units switch of the owner needs.
    ''' </summary>
    Public Sub Scale(ByVal dblFactor As Double)
        dblProjection *= dblFactor
        dblHubDiameter *= dblFactor
        dblBore *= dblFactor
        dblChamfer *= dblFactor
        dblKeywayWidth *= dblFactor
        dblKeywayDepth *= dblFactor
    End Sub

    ''' <summary>
    ''' Fills the hub revolves, the bore, the keyway and the bushing of objPart for a part
    ''' dblFaceWidth wide whose axis is the revolve base's axis (sketch Y on the Front plane).
    ''' </summary>
    Public Sub AddToPart(ByVal objPart As PartFeaturesALL, ByVal dblFaceWidth As Double)
        Dim dblHalf As Double = dblFaceWidth / 2
        Dim dblEnd As Double = dblHalf + dblProjection
        If dblProjection > 0 And dblHubDiameter > dblBore Then
            objPart.HubRevolve1.SketchCI = GearGeometry.RevolveSketch("Hub1", dblHalf, dblEnd, 0, dblHubDiameter / 2)
            objPart.HubRevolve1.Name = "Hub1"
            objPart.HubRevolve2.SketchCI = GearGeometry.RevolveSketch("Hub2", -dblEnd, -dblHalf, 0, dblHubDiameter / 2)
            objPart.HubRevolve2.Name = "Hub2"
        End If
        If dblBore > 0 Then
            ' The bore outline runs along the axis with a 45 degree chamfer at each end.
            Dim c As Double = dblChamfer
            Dim r As Double = dblBore / 2
            Dim objSketch As New SketchCI
            objSketch.SketchName = "Bore"
            Dim dblPoints() As Double = {0, -dblEnd, r + c, -dblEnd, r, -dblEnd + c, r, dblEnd - c, r + c, dblEnd, 0, dblEnd}
            If c = 0 Then dblPoints = {0, -dblEnd, r, -dblEnd, r, dblEnd, 0, dblEnd}
            objSketch.Entities = GearGeometry.Outline(dblPoints)
            objPart.TaperBoreRevolve.SketchCI = objSketch
            objPart.TaperBoreRevolve.Name = "Bore"
            objPart.TaperBoreRevolve.IsCut = True
            If dblKeywayWidth > 0 And dblKeywayDepth > 0 Then
                Dim w As Double = dblKeywayWidth / 2
                Dim objKey As New SketchCI
                objKey.SketchName = "Keyway"
                objKey.Plane = PartFeaturesALL.PlanesCI.Top
                objKey.Entities = GearGeometry.Outline(New Double() {-w, 0, w, 0, w, r + dblKeywayDepth, -w, r + dblKeywayDepth})
                objPart.Keyway.SketchCI = objKey
                objPart.Keyway.Name = "Keyway"
                objPart.Keyway.IsCut = True
            End If
        End If
        If Mounting_Bushing_Side <> BushingSide.None And dblBore > 0 And dblHubDiameter > dblBore Then
            ' The bushing seat is a recess halfway between bore and hub, through the hub on its side.
            Dim dblSeat As Double = (dblBore + dblHubDiameter) / 4
            If Mounting_Bushing_Side = BushingSide.Side_1 Then
                objPart.BushingRevolve.SketchCI = GearGeometry.RevolveSketch("Bushing", 0, dblEnd, 0, dblSeat)
            Else
                objPart.BushingRevolve.SketchCI = GearGeometry.RevolveSketch("Bushing", -dblEnd, 0, 0, dblSeat)
            End If
            objPart.BushingRevolve.Name = "Bushing"
            objPart.BushingRevolve.IsCut = True
        End If
    End Sub

End Class
