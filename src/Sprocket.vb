Imports System.ComponentModel
Imports System.Collections.Generic

''' <summary>
''' A roller chain sprocket for ANSI (ASME B29.1) chain. The chain number gives pitch, roller
''' diameter and roller width; the teeth follow the ANSI tooth form. The part is a revolved blank
''' with one tooth space cut and patterned about the axis.
''' </summary>
Public Class Sprocket
    Inherits GearComponent

    ''' <summary>
    ''' The ANSI chain numbers; each value is the number itself.
    ''' </summary>
    Public Enum ChainNumber
        ANSI_25 = 25
        ANSI_35 = 35
        ANSI_40 = 40
        ANSI_50 = 50
        ANSI_60 = 60
        ANSI_80 = 80
        ANSI_100 = 100
        ANSI_120 = 120
        ANSI_140 = 140
        ANSI_160 = 160
        ANSI_180 = 180
        ANSI_200 = 200
        ANSI_240 = 240
    End Enum

    ''' <summary>
    ''' The chain series: standard, or heavy (H) with thicker link plates on the same rollers.
    ''' </summary>
    Public Enum ChainSeries
        Standard
        Heavy
    End Enum

    ' One row a chain number, in inches: number, pitch, roller diameter, roller width (between
    ' the inner plates) and transverse pitch of multiple strand chain.
    Private Shared ReadOnly dblChain(,) As Double = {
        {25, 0.25, 0.13, 0.125, 0.252}, {35, 0.375, 0.2, 0.188, 0.399}, {40, 0.5, 0.312, 0.312, 0.566},
        {50, 0.625, 0.4, 0.375, 0.713}, {60, 0.75, 0.469, 0.5, 0.897}, {80, 1.0, 0.625, 0.625, 1.153},
        {100, 1.25, 0.75, 0.75, 1.409}, {120, 1.5, 0.875, 1.0, 1.789}, {140, 1.75, 1.0, 1.0, 1.924},
        {160, 2.0, 1.125, 1.25, 2.305}, {180, 2.25, 1.406, 1.406, 2.592}, {200, 2.5, 1.562, 1.5, 2.817},
        {240, 3.0, 1.875, 1.875, 3.458}}

#Region " Properties - Browsable"

    <Category("b Chain"), Description("Chain Number is the ANSI roller chain number, which sets pitch, roller diameter and width.")> _
    Public Property Chain_Number() As ChainNumber = ChainNumber.ANSI_40

    <Category("b Chain"), Description("Series is the chain series: standard or heavy.")> _
    Public Property Chain_Series() As ChainSeries = ChainSeries.Standard

    <Category("b Chain"), Description("Double Pitch Single Duty is a sprocket for double pitch chain (twice the pitch, same rollers) with one tooth for each pitch.")> _
    Public Property Double_Pitch_Single_Duty() As Boolean

    <Category("b Chain"), Description("Number of Strands is how many strands the chain has, from 1 to 10.")> _
    Public Property Number_of_Strands() As String
        Get
            Return intNumberOfStrands.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberOfStrands, 1, 10)
        End Set
    End Property

    <Category("c Sprocket"), Description("Number of Teeth is the tooth count, from 5 to 250.")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberofTeeth.ToString
        End Get
        Set(ByVal Value As String)
            SetCount(Value, intNumberofTeeth, 5, 250)
        End Set
    End Property

    <Category("c Sprocket"), Description("Pointed Tooth runs the tooth flanks up to a point instead of topping them at the ANSI outside diameter (not on a double pitch sprocket, whose teeth are wide).")> _
    Public Property Pointed_Tooth() As Boolean

    <Category("d Dimensions"), Description("Chain Pitch is the chain's pitch, doubled for double pitch chain.")> _
    Public ReadOnly Property Chain_Pitch() As Double
        Get
            Return ChainValue(1) * If(Double_Pitch_Single_Duty, 2, 1)
        End Get
    End Property

    <Category("d Dimensions"), Description("Roller Diameter is the chain's nominal roller diameter.")> _
    Public ReadOnly Property Roller_Diameter() As Double
        Get
            Return ChainValue(2)
        End Get
    End Property

    <Category("d Dimensions"), Description("Pitch Diameter is the circle of the roller centres: pitch / sin(180° / teeth).")> _
    Public ReadOnly Property Diameter_Pitch() As Double
        Get
            Return Chain_Pitch / Math.Sin(Math.PI / intNumberofTeeth)
        End Get
    End Property

    <Category("d Dimensions"), Description("Outside Diameter is pitch × (0.6 + cot(180° / teeth)), or where the flanks meet when that is smaller or the tooth is pointed. On a double pitch sprocket the teeth stand as high above the pitch circle as on a standard sprocket with twice the teeth.")> _
    Public ReadOnly Property Diameter_Outside() As Double
        Get
            If Double_Pitch_Single_Duty Then
                Dim p As Double = ChainValue(1), dblHalf As Double = Math.PI / (2 * intNumberofTeeth)
                Return Diameter_Pitch + p * (0.6 + 1 / Math.Tan(dblHalf)) - p / Math.Sin(dblHalf)
            End If
            Dim dblPointed As Double = 2 * ToothForm()(10)
            If Pointed_Tooth Then Return dblPointed
            Return Math.Min(dblPointed, Chain_Pitch * (0.6 + 1 / Math.Tan(Math.PI / intNumberofTeeth)))
        End Get
    End Property

    <Category("d Dimensions"), Description("Bottom Diameter is the pitch diameter less the roller diameter.")> _
    Public ReadOnly Property Diameter_Bottom() As Double
        Get
            Return Diameter_Pitch - Roller_Diameter
        End Get
    End Property

    <Category("d Dimensions"), Description("Caliper Diameter is the bottom diameter for an even tooth count, and pitch diameter × cos(90° / teeth) less the roller diameter for an odd one.")> _
    Public ReadOnly Property Diameter_Caliper() As Double
        Get
            If intNumberofTeeth Mod 2 = 0 Then Return Diameter_Bottom
            Return Diameter_Pitch * Math.Cos(Math.PI / 2 / intNumberofTeeth) - Roller_Diameter
        End Get
    End Property

    <Category("d Dimensions"), Description("Sprocket Width is the tooth width of one strand: 0.93, 0.90 (2 and 3 strands) or 0.88 (4 and more) × roller width − 0.006 in.")> _
    Public ReadOnly Property Sprocket_Width() As Double
        Get
            Dim dblFactor As Double = If(intNumberOfStrands = 1, 0.93, If(intNumberOfStrands <= 3, 0.9, 0.88))
            Return dblFactor * ChainValue(3) - 0.006 * dblInch
        End Get
    End Property

    <Category("d Dimensions"), Description("Face Width is the width over all strands: (strands − 1) × transverse pitch + sprocket width.")> _
    Public ReadOnly Property Face_Width() As Double
        Get
            Return (intNumberOfStrands - 1) * ChainValue(4) + Sprocket_Width
        End Get
    End Property

    <Category("z Hub Data"), Description("Hub and Bore are the hub, bore, keyway and mounting bushing of the sprocket.")> _
    Public Property Hub_and_Bore() As HubBore = NewHub()

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property intNumberofTeeth() As Integer = 20
    <Browsable(False)> Public Property intNumberOfStrands() As Integer = 1

    <Browsable(False)> Public ReadOnly Property dblFaceWidth() As Double
        Get
            Return Face_Width
        End Get
    End Property

    ''' <summary>
    ''' The hub, the one length a units switch rescales: the chain values come from the table in
    ''' the new units.
    ''' </summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return Hub_and_Bore
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Column intColumn of the chain table's row for Chain_Number, in this sprocket's units (the
    ''' table is in inches).
    ''' </summary>
    Private Function ChainValue(ByVal intColumn As Integer) As Double
        For i As Integer = 0 To dblChain.GetUpperBound(0)
            If dblChain(i, 0) = Chain_Number Then Return dblChain(i, intColumn) * dblInch
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The ANSI tooth form of the right flank of the tooth space centred on +Y, about the
    ''' sprocket centre: {roller centre y, seating radius, working curve centre x, y, topping
    ''' curve centre x, y, seat end x, y, working curve end x, y, pointed tip radius, line end x,
    ''' y}. The working curve (radius 1.3025 Dr + 0.0015 in) meets the seating curve (0.5025 Dr +
    ''' 0.0015 in) at angle A = 35° + 60°/N below the horizontal and turns B = 18° − 56°/N; a
    ''' straight line of Dr (1.4 sin(17° − 64°/N) − 0.8 sin B) joins it to the topping curve,
    ''' whose centre lies 1.4 Dr from the roller centre toward the next roller.
    ''' </summary>
    Private Function ToothForm() As Double()
        Dim P As Double = Chain_Pitch, Dr As Double = Roller_Diameter, N As Integer = intNumberofTeeth
        Dim dblHalf As Double = Math.PI / N
        Dim ay As Double = P / 2 / Math.Sin(dblHalf)
        Dim R As Double = 0.5025 * Dr + 0.0015 * dblInch
        Dim A As Double = (35 + 60 / N) * Default1.Degree, B As Double = (18 - 56 / N) * Default1.Degree
        Dim cx As Double = -0.8 * Dr * Math.Cos(A), cy As Double = ay + 0.8 * Dr * Math.Sin(A)
        Dim E As Double = R + 0.8 * Dr
        Dim xx As Double = R * Math.Cos(A), xy As Double = ay - R * Math.Sin(A)
        Dim yx As Double = cx + E * Math.Cos(B - A), yy As Double = cy + E * Math.Sin(B - A)
        Dim L As Double = Dr * (1.4 * Math.Sin((17 - 64 / N) * Default1.Degree) - 0.8 * Math.Sin(B))
        Dim zx As Double = yx - L * Math.Sin(B - A), zy As Double = yy + L * Math.Cos(B - A)
        Dim bx As Double = 1.4 * Dr * Math.Cos(dblHalf), by As Double = ay - 1.4 * Dr * Math.Sin(dblHalf)
        Dim F As Double = Math.Sqrt((zx - bx) ^ 2 + (zy - by) ^ 2)
        ' The pointed tip is where the topping curve crosses the tooth's centre line.
        Dim sb As Double = Math.Sin(dblHalf) * bx + Math.Cos(dblHalf) * by
        Dim dblTip As Double = sb + Math.Sqrt(sb * sb - bx * bx - by * by + F * F)
        Return New Double() {ay, R, cx, cy, bx, by, xx, xy, yx, yy, dblTip, zx, zy}
    End Function

    ''' <summary>
    ''' The sprocket's part: the blank revolved to the outside diameter over the face width, one
    ''' ANSI tooth space cut through it and patterned once a tooth, the hub and bore, and the
    ''' pitch circle as a reference sketch.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth
        Dim Ro As Double = Diameter_Outside / 2
        Dim t() As Double = ToothForm()
        objPart.PartName = strName
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, 0, Ro), F, F)

        ' The tip of the right flank: on the tooth's centre line when pointed, otherwise where the
        ' topping curve meets the outside circle on the space's side of its centre.
        Dim px As Double = Ro * Math.Sin(Math.PI / intNumberofTeeth), py As Double = Ro * Math.Cos(Math.PI / intNumberofTeeth)
        If Ro < t(10) Or Double_Pitch_Single_Duty Then
            Dim d As Double = Math.Sqrt(t(4) ^ 2 + t(5) ^ 2)
            Dim F2 As Double = (t(11) - t(4)) ^ 2 + (t(12) - t(5)) ^ 2
            Dim a As Double = (Ro * Ro - F2 + d * d) / (2 * d), h As Double = Math.Sqrt(Ro * Ro - a * a)
            px = (a * t(4) - h * t(5)) / d : py = (a * t(5) + h * t(4)) / d
        End If
        Dim colRight As New List(Of Double()) From {
            New Double() {1, 0, t(0), 0, t(0) - t(1), t(6), t(7)},
            New Double() {1, t(2), t(3), t(6), t(7), t(8), t(9)},
            New Double() {0, 0, 0, t(8), t(9), t(11), t(12)},
            New Double() {1, t(4), t(5), t(11), t(12), px, py}}
        objPart.SketchExtrudeTooth = ToothCut(GearGeometry.SymmetricSpaceSketch("ToothSpace", colRight), F, myAP)
        CircularPattern(objPart.Pattern, "ToothPattern", intNumberofTeeth, Diameter_Pitch / 2)

        Hub_and_Bore.AddToPart(objPart, F)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(Diameter_Pitch)
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

End Class
