Imports System.ComponentModel
Imports System.Collections.Generic

''' <summary>
''' A V-belt sheave for classical (A, B, C, D) or narrow (3V, 5V, 8V) belts, with standard or
''' deep grooves. The part is one revolved outline with its V grooves in it.
''' </summary>
Public Class BeltPulley
    Inherits GearComponent

    ''' <summary>
    ''' The belt cross sections: classical A to D and narrow 3V, 5V and 8V.
    ''' </summary>
    Public Enum BeltSection
        A
        B
        C
        D
        Narrow_3V
        Narrow_5V
        Narrow_8V
    End Enum

    ' One row a belt section, in inches: groove top width, groove depth, outside less pitch
    ' diameter (2a), groove spacing and edge distance, first for the standard groove and then for
    ' the deep groove.
    Private Shared ReadOnly dblGroove(,) As Double = {
        {0.494, 0.46, 0.25, 0.625, 0.375, 0.589, 0.615, 0.56, 0.75, 0.438},
        {0.637, 0.55, 0.35, 0.75, 0.5, 0.747, 0.73, 0.71, 0.875, 0.562},
        {0.879, 0.75, 0.4, 1.0, 0.688, 1.066, 1.055, 1.01, 1.25, 0.812},
        {1.259, 1.02, 0.6, 1.438, 0.875, 1.513, 1.435, 1.43, 1.75, 1.062},
        {0.35, 0.34, 0.05, 0.406, 0.344, 0.421, 0.49, 0.35, 0.5, 0.375},
        {0.6, 0.59, 0.1, 0.688, 0.5, 0.71, 0.79, 0.5, 0.812, 0.562},
        {1.0, 0.99, 0.2, 1.125, 0.75, 1.148, 1.24, 0.8, 1.312, 0.844}}

    ' One row a belt section: the groove angle (degrees) up to a diameter (inches), the next
    ' angle up to the next diameter, and so on; the last angle holds beyond. Classical sheaves go
    ' by pitch diameter, narrow ones by outside diameter.
    Private Shared ReadOnly dblAngle(,) As Double = {
        {34, 5.4, 38, 5.4, 38, 5.4, 38}, {34, 7.0, 38, 7.0, 38, 7.0, 38},
        {34, 7.99, 36, 12.0, 38, 12.0, 38}, {34, 12.99, 36, 17.0, 38, 17.0, 38},
        {36, 3.49, 38, 6.0, 40, 12.0, 42}, {38, 10.0, 40, 16.0, 42, 16.0, 42},
        {38, 16.0, 40, 22.4, 42, 22.4, 42}}

#Region " Properties - Browsable"

    <Category("b Belt"), Description("Belt Section is the V-belt's cross section, which sets the groove.")> _
    Public Property Belt_Section() As BeltSection = BeltSection.A

    <Category("b Belt"), Description("Deep Groove uses the deeper groove for quarter-turn and other twisted drives.")> _
    Public Property Deep_Groove() As Boolean

    <Category("c Pulley"), Description("Number of Grooves is how many belts the pulley carries, from 1 to 20.")> _
    Public Property Number_of_Grooves() As String
        Get
            Return intNumberOfGrooves.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfGrooves, 1, 20)
        End Set
    End Property

    <Category("c Pulley"), Description("Pitch Diameter is the diameter at the belt's pitch line.")> _
    Public Property Diameter_Pitch() As String
        Get
            Return Format(dblPitchDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblPitchDiameter, False)
        End Set
    End Property

    <Category("c Pulley"), Description("Pulley OD is the outside diameter: pitch diameter + 2a of the groove. Entering it sets the pitch diameter.")> _
    Public Property Pulley_OD() As String
        Get
            Return Format(dblOutsideDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseLength(Value, dbl) And dbl > GrooveValue(2) Then dblPitchDiameter = dbl - GrooveValue(2)
        End Set
    End Property

    <Category("d Groove"), Description("Groove Angle is the included angle of the groove, from the belt section and the diameter.")> _
    Public ReadOnly Property Groove_Angle() As Double
        Get
            Dim i As Integer = Belt_Section
            ' Classical sheaves go by pitch diameter and narrow ones by outside diameter, in inches.
            Dim dblD As Double = If(Belt_Section >= BeltSection.Narrow_3V, dblOutsideDiameter, dblPitchDiameter) / dblInch
            For j As Integer = 0 To 4 Step 2
                If dblD <= dblAngle(i, j + 1) Then Return dblAngle(i, j)
            Next
            Return dblAngle(i, 6)
        End Get
    End Property

    <Category("d Groove"), Description("Groove Top Width is the width of the groove at the outside diameter.")> _
    Public ReadOnly Property Groove_Top_Width() As Double
        Get
            Return GrooveValue(0)
        End Get
    End Property

    <Category("d Groove"), Description("Groove Depth is the depth of the groove from the outside diameter.")> _
    Public ReadOnly Property Groove_Depth() As Double
        Get
            Return GrooveValue(1)
        End Get
    End Property

    <Category("d Groove"), Description("Groove Spacing is the distance between the centres of neighbouring grooves.")> _
    Public ReadOnly Property Groove_Spacing() As Double
        Get
            Return GrooveValue(3)
        End Get
    End Property

    <Category("d Groove"), Description("Face Width is the width of the pulley rim: (grooves − 1) × groove spacing + 2 × edge distance.")> _
    Public ReadOnly Property Face_Width() As Double
        Get
            Return (intNumberOfGrooves - 1) * GrooveValue(3) + 2 * GrooveValue(4)
        End Get
    End Property

    <Category("z Hub Data"), Description("Hub and Bore are the hub, bore, keyway and mounting bushing of the pulley.")> _
    Public Property Hub_and_Bore() As HubBore = NewHub()

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberOfGrooves() As Integer = 1
    <Browsable(False)> Public Property dblPitchDiameter() As Double = 5

    <Browsable(False)> Public ReadOnly Property dblOutsideDiameter() As Double
        Get
            Return dblPitchDiameter + GrooveValue(2)
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property dblFaceWidth() As Double
        Get
            Return Face_Width
        End Get
    End Property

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
    ''' Multiplies the pitch diameter, the one stored length, by f when the units switch; the
    ''' groove values come from the tables (in inches) in the new units.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        dblPitchDiameter *= f
    End Sub

    ''' <summary>
    ''' Column intColumn (0 top width, 1 depth, 2 2a, 3 spacing, 4 edge distance) of the groove
    ''' table for Belt_Section and Deep_Groove, in this pulley's units.
    ''' </summary>
    Private Function GrooveValue(ByVal intColumn As Integer) As Double
        Return dblGroove(Belt_Section, intColumn + If(Deep_Groove, 5, 0)) * dblInch
    End Function

    ''' <summary>
    ''' The pulley's part: one revolved outline from the axis out to the outside diameter with
    ''' every V groove in it (flanks at half the groove angle, flat bottom at the groove depth),
    ''' the hub and bore, and the pitch circle as a reference sketch. There is no tooth cut.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth, Ro As Double = dblOutsideDiameter / 2
        Dim bg As Double = GrooveValue(0), hg As Double = GrooveValue(1)
        Dim bb As Double = bg - 2 * hg * Math.Tan(Groove_Angle / 2 * Default1.Degree)
        Dim dblPoints As New List(Of Double) From {0, -F / 2, Ro, -F / 2}
        For i As Integer = 0 To intNumberOfGrooves - 1
            Dim yc As Double = -F / 2 + GrooveValue(4) + i * GrooveValue(3)
            dblPoints.AddRange(New Double() {Ro, yc - bg / 2, Ro - hg, yc - bb / 2, Ro - hg, yc + bb / 2, Ro, yc + bg / 2})
        Next
        dblPoints.AddRange(New Double() {Ro, F / 2, 0, F / 2})
        objPart.PartName = strName
        Dim objBlank As New SketchCI
        objBlank.SketchName = "Blank"
        objBlank.Entities = GearGeometry.Outline(dblPoints.ToArray)
        RevolveBlank(objPart, objBlank, F, F)

        Hub_and_Bore.AddToPart(objPart, F)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(dblPitchDiameter)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
