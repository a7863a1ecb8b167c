Imports System.ComponentModel
Imports System.Collections.Generic

''' <summary>
''' A timing-belt (synchronous belt) pulley for trapezoidal (MXL to XH) or curvilinear (HTD,
''' GT2) belts. The part is a revolved blank with one groove cut and patterned about the axis.
''' </summary>
Public Class GearBelt
    Inherits GearComponent

    ''' <summary>
    ''' The belt profiles: trapezoidal MXL, XL, L, H, XH and curvilinear HTD and GT2.
    ''' </summary>
    Public Enum BeltProfile
        MXL
        XL
        L
        H
        XH
        HTD_3M
        HTD_5M
        HTD_8M
        GT2_2mm
        GT2_3mm
        GT2_5mm
    End Enum

    ' One row per belt profile, in millimetres: pitch, pitch line differential (half of pitch
    ' less outside diameter), groove depth, groove bottom width (0: a round bottom), included
    ' groove angle (degrees), bottom radius and tip radius. The trapezoidal rows are ISO 5294's
    ' straight-sided grooves.
    Private Shared ReadOnly dblBelt(,) As Double = {
        {2.032, 0.254, 0.69, 0.84, 40, 0.25, 0.13}, {5.08, 0.254, 1.65, 1.32, 50, 0.41, 0.64},
        {9.525, 0.381, 2.67, 3.05, 40, 1.19, 1.17}, {12.7, 0.686, 3.05, 4.19, 40, 1.6, 1.6},
        {22.225, 1.397, 7.14, 7.9, 40, 1.98, 2.39}, {3, 0.381, 1.22, 0, 28, 0.91, 0.3},
        {5, 0.5715, 2.11, 0, 28, 1.52, 0.48}, {8, 0.686, 3.44, 0, 28, 2.57, 0.76},
        {2, 0.254, 0.76, 0, 28, 0.56, 0.15}, {3, 0.381, 1.14, 0, 28, 0.85, 0.25},
        {5, 0.5715, 1.93, 0, 28, 1.44, 0.4}}

#Region " Properties - Browsable"

    <Category("b Belt"), Description("Belt Profile is the belt's tooth profile, which sets the pitch and the groove form.")> _
    Public Property Belt_Profile() As BeltProfile = BeltProfile.XL

    <Category("b Belt"), Description("Belt Width is the width of the belt.")> _
    Public Property Belt_Width() As String
        Get
            Return Format(dblBeltWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblBeltWidth, False)
        End Set
    End Property

    <Category("b Belt"), Description("Belt Pitch is the distance between belt teeth, from the belt profile.")> _
    Public ReadOnly Property Belt_Pitch() As Double
        Get
            Return BeltValue(0)
        End Get
    End Property

    <Category("c Pulley"), Description("Number of Teeth is the pulley's groove count, from 8 to 300.")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberOfTeeth.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfTeeth, 8, 300)
        End Set
    End Property

    <Category("c Pulley"), Description("Face Width is the width of the toothed rim.")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblFaceWidth, False)
        End Set
    End Property

    <Category("d Dimensions"), Description("Pitch Diameter is teeth × belt pitch / π, at the belt's pitch line.")> _
    Public ReadOnly Property Diameter_Pitch() As Double
        Get
            Return intNumberOfTeeth * Belt_Pitch / Math.PI
        End Get
    End Property

    <Category("d Dimensions"), Description("Outside Diameter is the pitch diameter less twice the pitch line differential.")> _
    Public ReadOnly Property Diameter_Outside() As Double
        Get
            Return Diameter_Pitch - 2 * Pitch_Line_Differential
        End Get
    End Property

    <Category("d Dimensions"), Description("Pitch Line Differential is how far the belt's pitch line lies outside the pulley's outside diameter.")> _
    Public ReadOnly Property Pitch_Line_Differential() As Double
        Get
            Return BeltValue(1)
        End Get
    End Property

    <Category("d Dimensions"), Description("Groove Depth is the depth of the groove from the outside diameter.")> _
    Public ReadOnly Property Groove_Depth() As Double
        Get
            Return BeltValue(2)
        End Get
    End Property

    <Category("z Hub Data"), Description("Hub and Bore are the hub, bore, keyway and mounting bushing of the pulley.")> _
    Public Property Hub_and_Bore() As HubBore = NewHub()

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 20
    <Browsable(False)> Public Property dblBeltWidth() As Double = 0.375
    <Browsable(False)> Public Property dblFaceWidth() As Double = 0.5

    ''' <summary>
    ''' The hub, which a units switch rescales with the pulley.
    ''' </summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return Hub_and_Bore
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the stored lengths by f when the units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblBeltWidth *= f
        dblFaceWidth *= f
    End Sub

    ''' <summary>
    ''' Column intColumn of the belt table's row for Belt_Profile, lengths in this pulley's units.
    ''' </summary>
    Private Function BeltValue(ByVal intColumn As Integer) As Double
        If intColumn = 4 Then Return dblBelt(Belt_Profile, 4)
        Return dblBelt(Belt_Profile, intColumn) * If(inch = 1, 1 / Default1.m254, 1)
    End Function

    ''' <summary>
    ''' The pulley's part: the blank revolved to the outside diameter over the face width, one
    ''' groove cut through it and patterned once a tooth, the hub and bore, and the pitch circle as
    ''' a reference sketch. The groove has straight flanks at half the groove angle, a flat bottom
    ''' with bottom radii (or one round bottom) and tip radii into the outside circle.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth, Ro As Double = Diameter_Outside / 2
        Dim Rr As Double = Ro - BeltValue(2), bw As Double = BeltValue(3)
        Dim beta As Double = BeltValue(4) / 2 * Default1.Degree, rb As Double = BeltValue(5), rt As Double = BeltValue(6)
        objPart.PartName = strName
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, 0, Ro), F, F)

        ' The right half of the groove centred on +Y: flank direction (dx, dy), normal toward the
        ' tooth (nx, ny). The bottom radius centre (gx, gy) lies rb above the bottom and rb off
        ' the flank; the flank starts where that radius meets it (B2).
        Dim dx As Double = Math.Sin(beta), dy As Double = Math.Cos(beta), nx As Double = dy, ny As Double = -dx
        Dim gx As Double = 0, gy As Double = Rr + rb
        If bw > 0 Then
            Dim s As Double = rb * (1 - dx) / dy
            gx = bw / 2 + s * dx - rb * nx
        End If
        Dim b2x As Double = gx + rb * nx, b2y As Double = gy + rb * ny
        ' The tip radius centre Q lies rt off the flank and rt inside the outside circle; T1 is on
        ' the flank, T2 on the outside circle.
        Dim wx As Double = b2x + rt * nx, wy As Double = b2y + rt * ny
        Dim wd As Double = wx * dx + wy * dy
        Dim t As Double = -wd + Math.Sqrt(wd * wd - wx * wx - wy * wy + (Ro - rt) ^ 2)
        Dim qx As Double = wx + t * dx, qy As Double = wy + t * dy
        Dim t1x As Double = b2x + t * dx, t1y As Double = b2y + t * dy
        Dim q As Double = Math.Sqrt(qx * qx + qy * qy)
        Dim colRight As New List(Of Double())
        If bw > 0 Then
            colRight.Add(New Double() {0, 0, 0, 0, Rr, gx, Rr})
            colRight.Add(New Double() {1, gx, gy, gx, Rr, b2x, b2y})
        Else
            colRight.Add(New Double() {1, gx, gy, 0, Rr, b2x, b2y})
        End If
        colRight.Add(New Double() {0, 0, 0, b2x, b2y, t1x, t1y})
        colRight.Add(New Double() {1, qx, qy, t1x, t1y, qx * Ro / q, qy * Ro / q})
        objPart.SketchExtrudeTooth = ToothCut(GearGeometry.SymmetricSpaceSketch("ToothSpace", colRight), F, myAP)
        CircularPattern(objPart.Pattern, "ToothPattern", intNumberOfTeeth, Diameter_Pitch / 2)

        Hub_and_Bore.AddToPart(objPart, F)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(Diameter_Pitch)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
