Imports System.ComponentModel

''' <summary>
''' An ACME screw and its nut after ASME B1.5 (general purpose, 29 degree thread angle). The
''' diameter limits follow from the nominal major diameter, the pitch, the class allowance and the
''' pitch diameter tolerance entered from the standard's table.
''' </summary>
Public Class ACMEScrewThreadSet
    Inherits GearComponent

    ''' <summary>
    ''' The ACME thread standard.
    ''' </summary>
    Public Enum AcmeStandard
        ASME_B1_5_General_Purpose
    End Enum

    ''' <summary>
    ''' The general purpose classes; the pitch diameter allowance is 0.008, 0.006 and 0.004 times
    ''' the square root of the major diameter (inches).
    ''' </summary>
    Public Enum AcmeClass
        Class_2G
        Class_3G
        ''' <summary>
        ''' Class_4G is reached through the Case Else branch of Allowance_on_Pitch_Diameter, so it
        ''' shares the factor 0.004 with any value outside the three named ones.
        ''' </summary>
        Class_4G
    End Enum

#Region " Properties - Browsable"

    <Category("a General"), Description("ACME Standard the thread is made to.")> _
    Public Property ACME_Standard() As AcmeStandard = AcmeStandard.ASME_B1_5_General_Purpose

    ''' <summary>
    ''' The class is read only by Allowance_on_Pitch_Diameter. It therefore moves both screw pitch
    ''' diameter limits and the diameter at which PartCADScrew cuts its thread, while every nut
    ''' limit stays put.
    ''' </summary>
    <Category("a General"), Description("ACME Class sets the pitch diameter allowance: 2G, 3G or 4G.")> _
    Public Property ACME_Class() As AcmeClass = AcmeClass.Class_2G

    <Category("b Thread"), Description("Screw Outside Diameter is the nominal (basic major) diameter D.")> _
    Public Property Screw_Outside_Diameter() As String
        Get
            Return Format(dblScrewOD, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' Both tests are evaluated, and the diameter is kept only when it parses and exceeds
            ' the current pitch; otherwise the old value stays. With D = 1 and P = 0.2, entering
            ' 0.15 is ignored.
            If ParseLength(Value, dbl) And dbl > dblPitch Then dblScrewOD = dbl
        End Set
    End Property

    <Category("b Thread"), Description("Pitch P is the axial distance from thread to thread, 1 / threads per inch (enter 1/5in for 5 threads per inch).")> _
    Public Property Pitch() As String
        Get
            Return Format(dblPitch, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' This check mirrors the one on the diameter and keeps 0 < P < D, so to enlarge both,
            ' set the diameter first. With D = 1, a pitch of 0.2 is taken and 1.2 is refused.
            If ParseLength(Value, dbl) And dbl > 0 And dbl < dblScrewOD Then dblPitch = dbl
        End Set
    End Property

    <Category("b Thread"), Description("Number of Starts of the thread; the lead is the pitch times the starts.")> _
    Public Property Number_of_Starts() As String
        Get
            Return intStarts.ToString
        End Get
        Set(ByVal Value As String)
            ' The start count sets the lead in ThreadedPart (pitch times starts) and the number of
            ' helix cuts in the circular pattern.
            SetCount(Value, intStarts, 1)
        End Set
    End Property

    <Category("b Thread"), Description("Hand Direction of the thread.")> _
    Public Property Hand_Direction() As HelixDirection = HelixDirection.Right_Hand

    <Category("b Thread"), Description("Coefficient Addendum times the pitch is the addendum; 0.25 gives the full B1.5 thread height of P/2.")> _
    Public Property Coefficient_Addendum() As String
        Get
            Return Format(dblAddendumCoefficient, "0.00000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' Only values in (0, 0.25] are kept. With P = 0.2, a coefficient of 0.25 gives an
            ' addendum of 0.05 and a thread height of 0.1 = P/2. A coefficient of 0.2 gives 0.04
            ' and 0.08, a shallower thread with a larger pitch diameter.
            If ParseNumber(Value, dbl, 6) And dbl > 0 And dbl <= 0.25 Then dblAddendumCoefficient = dbl
        End Set
    End Property

    ''' <summary>
    ''' This is a plain number with no check, and it starts at 0, where each pair of minimum and
    ''' maximum limits built on it coincides. ScaleLengths converts it with the lengths, and 1.5
    ''' times it sets the screw minor and nut major bands.
    ''' </summary>
    <Category("b Thread"), Description("Pitch Diameter Tolerance of the class, from the B1.5 table.")> _
    Public Property Pitch_Diameter_Tolerance() As Double

    <Category("b Thread"), Description("Angle of Thread is the included angle of the flanks.")> _
    Public ReadOnly Property Angle_of_Thread() As Double
        Get
            ' Only ThreadedPart reads this angle, and it halves it to a 14.5 degree flank lean; no
            ' diameter limit depends on it.
            Return 29
        End Get
    End Property

    <Category("b Thread"), Description("Pitch Diameter is the basic pitch diameter, D less the basic thread height.")> _
    Public ReadOnly Property Pitch_Diameter() As Double
        Get
            ' The defaults D = 1, P = 0.2 and coefficient 0.25 give a height of 0.1 and a basic
            ' pitch diameter of 0.9, the value both nut pitch limits and the screw's upper limit
            ' start from.
            Return dblScrewOD - Basic_Thread_Height
        End Get
    End Property

    <Category("b Thread"), Description("Basic Thread Height is twice the addendum, P/2 for the full thread.")> _
    Public ReadOnly Property Basic_Thread_Height() As Double
        Get
            Return 2 * Addendum
        End Get
    End Property

    <Category("b Thread"), Description("Basic Thread Thickness is P/2 at the pitch line.")> _
    Public ReadOnly Property Basic_Thread_Thickness() As Double
        Get
            ' Unlike the thread height, this does not change with the addendum coefficient.
            Return dblPitch / 2
        End Get
    End Property

    <Category("b Thread"), Description("Addendum is the coefficient times the pitch.")> _
    Public ReadOnly Property Addendum() As Double
        Get
            Return dblAddendumCoefficient * dblPitch
        End Get
    End Property

    <Category("b Thread"), Description("Dedendum is the addendum plus half the minor diameter allowance (the root clearance).")> _
    Public ReadOnly Property Dedendum() As Double
        Get
            ' Only half the allowance is used because the allowance is taken on the diameter, one
            ' half per side. The default P = 0.2 is coarser than 10 threads per inch, so with
            ' dblInch = 1 the allowance is 0.04 and the dedendum is 0.05 + 0.02 = 0.07.
            Return Addendum + Allowance_on_Minor_Diameter / 2
        End Get
    End Property

    <Category("b Thread"), Description("Basic Tooth Height is the addendum plus the dedendum, the depth of the screw thread.")> _
    Public ReadOnly Property Basic_Tooth_Height() As Double
        Get
            Return Addendum + Dedendum
        End Get
    End Property

    <Category("c Allowances"), Description("Allowance on Pitch Diameter of the screw: 0.008, 0.006 or 0.004 times the square root of D (inches) for 2G, 3G, 4G.")> _
    Public ReadOnly Property Allowance_on_Pitch_Diameter() As Double
        Get
            Dim dblK As Double
            Select Case ACME_Class
                Case AcmeClass.Class_2G
                    dblK = 0.008
                Case AcmeClass.Class_3G
                    dblK = 0.006
                Case Else
                    dblK = 0.004
            End Select
            ' D is put into inches before the square root and the result is put back into length
            ' units, because a square root does not scale with units. Class 2G gives 0.008 for D =
            ' 1 inch and 0.016 for D = 4 inches.
            Return dblK * Math.Sqrt(dblScrewOD / dblInch) * dblInch
        End Get
    End Property

    <Category("c Allowances"), Description("Allowance on Minor Diameter of the screw: 0.020in for 10 threads per inch and finer, 0.040in for coarser.")> _
    Public ReadOnly Property Allowance_on_Minor_Diameter() As Double
        Get
            ' The bound sits just above 0.1 so that a pitch meant as exactly 10 threads per inch
            ' but carrying rounding error still gets 0.020 inch. The default P = 0.2 gets 0.040.
            Return If(dblPitch / dblInch <= 0.1000001, 0.02, 0.04) * dblInch
        End Get
    End Property

    <Category("c Allowances"), Description("Allowance on Major Diameter of the nut over D: 0.020in for 10 threads per inch and finer, 0.040in for coarser.")> _
    Public ReadOnly Property Allowance_on_Major_Diameter() As Double
        Get
            ' This uses the same threshold and values as the minor allowance, so the two are equal
            ' for every pitch. The defaults put the nut's smallest major diameter at 1.04.
            Return If(dblPitch / dblInch <= 0.1000001, 0.02, 0.04) * dblInch
        End Get
    End Property

    <Category("d Screw Limits"), Description("Major Diameter Max of the screw is D.")> _
    Public ReadOnly Property Major_Diameter_Max_Ext() As Double
        Get
            Return dblScrewOD
        End Get
    End Property

    <Category("d Screw Limits"), Description("Major Diameter Min of the screw is D less 0.05P.")> _
    Public ReadOnly Property Major_Diameter_Min_Ext() As Double
        Get
            Return dblScrewOD - 0.05 * dblPitch
        End Get
    End Property

    <Category("d Screw Limits"), Description("Pitch Diameter Max of the screw is the basic pitch diameter less the allowance.")> _
    Public ReadOnly Property Pitch_Diameter_Max_Ext() As Double
        Get
            ' With class 2G defaults this is 0.9 - 0.008 = 0.892. The screw takes the whole
            ' allowance, because the nut's lowest pitch diameter is the basic 0.9.
            Return Pitch_Diameter - Allowance_on_Pitch_Diameter
        End Get
    End Property

    <Category("d Screw Limits"), Description("Pitch Diameter Min of the screw is the maximum less the pitch diameter tolerance.")> _
    Public ReadOnly Property Pitch_Diameter_Min_Ext() As Double
        Get
            Return Pitch_Diameter_Max_Ext - Pitch_Diameter_Tolerance
        End Get
    End Property

    <Category("d Screw Limits"), Description("Minor Diameter Max of the screw is D less twice the thread height less the minor diameter allowance.")> _
    Public ReadOnly Property Minor_Diameter_Max_Ext() As Double
        Get
            ' One thread height comes off each side, plus the whole minor allowance. The defaults
            ' give 1 - 0.2 - 0.04 = 0.76, the root of the screw's modelled thread space.
            Return dblScrewOD - 2 * Basic_Thread_Height - Allowance_on_Minor_Diameter
        End Get
    End Property

    <Category("d Screw Limits"), Description("Minor Diameter Min of the screw is the maximum less 1.5 times the pitch diameter tolerance.")> _
    Public ReadOnly Property Minor_Diameter_Min_Ext() As Double
        Get
            Return Minor_Diameter_Max_Ext - 1.5 * Pitch_Diameter_Tolerance
        End Get
    End Property

    <Category("e Nut Limits"), Description("Major Diameter Min of the nut is D plus the major diameter allowance.")> _
    Public ReadOnly Property Major_Diameter_Min_Int() As Double
        Get
            Return dblScrewOD + Allowance_on_Major_Diameter
        End Get
    End Property

    <Category("e Nut Limits"), Description("Major Diameter Max of the nut is the minimum plus 1.5 times the pitch diameter tolerance.")> _
    Public ReadOnly Property Major_Diameter_Max_Int() As Double
        Get
            Return Major_Diameter_Min_Int + 1.5 * Pitch_Diameter_Tolerance
        End Get
    End Property

    <Category("e Nut Limits"), Description("Pitch Diameter Min of the nut is the basic pitch diameter.")> _
    Public ReadOnly Property Pitch_Diameter_Min_Int() As Double
        Get
            ' Because the nut starts at the basic pitch diameter, the least pitch clearance is the
            ' class allowance: 0.9 - 0.892 = 0.008 with class 2G defaults.
            Return Pitch_Diameter
        End Get
    End Property

    <Category("e Nut Limits"), Description("Pitch Diameter Max of the nut is the minimum plus the pitch diameter tolerance.")> _
    Public ReadOnly Property Pitch_Diameter_Max_Int() As Double
        Get
            Return Pitch_Diameter_Min_Int + Pitch_Diameter_Tolerance
        End Get
    End Property

    <Category("e Nut Limits"), Description("Minor Diameter Min of the nut is D less twice the thread height.")> _
    Public ReadOnly Property Minor_Diameter_Min_Int() As Double
        Get
            ' The screw's largest minor diameter is this value less the minor allowance, so the
            ' screw root clears the nut bore by that allowance: 0.8 against 0.76 with the
            ' defaults.
            Return dblScrewOD - 2 * Basic_Thread_Height
        End Get
    End Property

    <Category("e Nut Limits"), Description("Minor Diameter Max of the nut is the minimum plus 0.05P.")> _
    Public ReadOnly Property Minor_Diameter_Max_Int() As Double
        Get
            Return Minor_Diameter_Min_Int + 0.05 * dblPitch
        End Get
    End Property

    <Category("e Nut Limits"), Description("Nut Inside Diameter is the bore of the nut, its minimum minor diameter.")> _
    Public ReadOnly Property Nut_Inside_Diameter() As Double
        Get
            ' PartCADNut bores its ring blank to this diameter, the smallest minor diameter the
            ' nut allows.
            Return Minor_Diameter_Min_Int
        End Get
    End Property

    <Category("f Parts"), Description("Length Screw is the length of the screw.")> _
    Public Property Length_Screw() As String
        Get
            Return Format(dblLengthScrew, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblLengthScrew, False)
        End Set
    End Property

    <Category("f Parts"), Description("Length Nut is the length of the nut.")> _
    Public Property Length_Nut() As String
        Get
            Return Format(dblLengthNut, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblLengthNut, False)
        End Set
    End Property

    <Category("f Parts"), Description("Diameter Nut Blank is the outside diameter of the nut; it must exceed the nut's major diameter.")> _
    Public Property Diameter_Nut_Blank() As String
        Get
            Return Format(dblNutBlankDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' The blank must be larger than the nut's biggest major diameter so that a wall
            ' remains outside the thread space. The test uses the limits in force when the value
            ' is entered, and later changes to D, pitch or tolerance do not repeat it. With the
            ' defaults, 1.75 is taken and 1.0 is refused.
            If ParseLength(Value, dbl) And dbl > Major_Diameter_Max_Int Then dblNutBlankDiameter = dbl
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    ''' <summary>
    ''' These hold the values in the current length units. The string properties only parse, check
    ''' and format them, and every limit is recomputed from them on each read. Writing them directly
    ''' bypasses the setter checks.
    ''' </summary>
    <Browsable(False)> Public Property dblScrewOD() As Double = 1
    <Browsable(False)> Public Property dblPitch() As Double = 0.2
    ''' <summary>
    ''' Starts and the addendum coefficient are a count and a ratio, so ScaleLengths leaves them
    ''' alone.
    ''' </summary>
    <Browsable(False)> Public Property intStarts() As Integer = 1
    <Browsable(False)> Public Property dblAddendumCoefficient() As Double = 0.25
    <Browsable(False)> Public Property dblLengthScrew() As Double = 6
    <Browsable(False)> Public Property dblLengthNut() As Double = 1.5
    <Browsable(False)> Public Property dblNutBlankDiameter() As Double = 1.75

    ''' <summary>
    ''' The width the set meets other parts with: the nut length.
    ''' </summary>
    <Browsable(False)> Public Property dblFaceWidth() As Double
        Get
            Return dblLengthNut
        End Get
        Set(ByVal Value As Double)
            dblLengthNut = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the stored lengths by f when the units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        ' The allowances are not stored but rebuilt from dblScrewOD, dblPitch and dblInch on each
        ' read, so they need no scaling here.
        dblScrewOD *= f : dblPitch *= f : dblLengthScrew *= f : dblLengthNut *= f
        dblNutBlankDiameter *= f : Pitch_Diameter_Tolerance *= f
    End Sub

    ''' <summary>
    ''' The screw: a round blank of the major diameter and the screw length, and the thread space
    ''' (29 degree trapezoid from the minor to the major diameter at the maximum pitch diameter)
    ''' cut along the thread helix, one helix per start.
    ''' </summary>
    Public ReadOnly Property PartCADScrew() As PartFeaturesALL
        Get
            ' The screw is a solid blank (inner diameter 0) out to the largest major diameter. Its
            ' thread space runs from the largest minor to the largest major diameter and is sized
            ' at the largest pitch diameter: 0.76 to 1.0 at 0.892 with the defaults.
            Return ThreadedPart(" Screw", dblLengthScrew, 0, Major_Diameter_Max_Ext, Pitch_Diameter_Max_Ext, Minor_Diameter_Max_Ext, Major_Diameter_Max_Ext, False)
        End Get
    End Property

    ''' <summary>
    ''' The nut: a ring blank from the nut's minor diameter to the nut blank diameter and the nut
    ''' length, and its internal thread space (from the minor to the major diameter at the minimum
    ''' pitch diameter) cut along the thread helix.
    ''' </summary>
    Public ReadOnly Property PartCADNut() As PartFeaturesALL
        Get
            ' The nut is flagged internal so its flanks lean the other way. The defaults give a
            ' ring from 0.8 to 1.75 and a thread space from 0.8 to 1.04, sized at 0.9.
            Return ThreadedPart(" Nut", dblLengthNut, Minor_Diameter_Min_Int, dblNutBlankDiameter, Pitch_Diameter_Min_Int, Minor_Diameter_Min_Int, Major_Diameter_Min_Int, True)
        End Get
    End Property

    ''' <summary>
    ''' The set built as one part is its screw, with the parts joined to its position.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        ' PartCADScrew builds a new part through ThreadedPart on each read, so the joined
        ' positions set here belong to this returned object alone.
        Dim objPart As PartFeaturesALL = PartCADScrew
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        Return objPart
    End Function

    ''' <summary>
    ''' A threaded part dblLength long: a blank revolved from dblBlankD1 to dblBlankD2 and a thread
    ''' space from dblInnerD to dblOuterD on the Front plane at the start face (y = -L/2), swept
    ''' along the helix of the lead about the axis. The space is P/2 wide at dblPitchD and its
    ''' flanks lean 14.5 degrees; it widens outward on the screw and narrows outward in the nut.
    ''' </summary>
    Private Function ThreadedPart(ByVal strPart As String, ByVal dblLength As Double, ByVal dblBlankD1 As Double, ByVal dblBlankD2 As Double,
                                  ByVal dblPitchD As Double, ByVal dblInnerD As Double, ByVal dblOuterD As Double, ByVal blnInternal As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim y0 As Double = -dblLength / 2
        ' Math.Tan takes radians, hence the factor; tan 14.5 degrees is about 0.2586. The sign is
        ' made negative for the nut so that its space narrows outward.
        Dim dblTan As Double = Math.Tan(Angle_of_Thread / 2 * Default1.Degree) * If(blnInternal, -1, 1)
        ' These are the half widths of the space at the inner and outer diameters: P/4 at the
        ' pitch diameter plus half the diameter difference times the slope. The screw defaults
        ' give 0.05 - 0.066 * 0.2586 ≈ 0.0329 and 0.05 + 0.054 * 0.2586 ≈ 0.0640; the nut defaults
        ' give ≈ 0.0629 and ≈ 0.0319.
        Dim wIn As Double = dblPitch / 4 + (dblInnerD - dblPitchD) / 2 * dblTan
        Dim wOut As Double = dblPitch / 4 + (dblOuterD - dblPitchD) / 2 * dblTan
        objPart.PartName = strName & strPart
        RevolveBlank(objPart, GearGeometry.RevolveSketch("Blank", -dblLength / 2, dblLength / 2, dblBlankD1 / 2, dblBlankD2 / 2), dblLength, dblLength)
        With objPart.WormHelix
            .CutName = "ThreadCut"
            .HelixName = "ThreadHelix"
            .SketchName = "ThreadSketch"
            .HelixPlaneName = "ThreadHelixPlane"
            .SketchCI.SketchName = "ThreadSketch"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Front
            ' The corners are given as radius and axial position pairs, two on the inner diameter
            ' and two on the outer, centred on the start face y0.
            .SketchCI.Entities = GearGeometry.Outline(New Double() {dblInnerD / 2, y0 - wIn, dblOuterD / 2, y0 - wOut, dblOuterD / 2, y0 + wOut, dblInnerD / 2, y0 + wIn})
            .dblPlaneOffset = dblLength / 2
            .dblHelixDiameter = dblPitchD
            ' With P = 0.2 and two starts, the lead is 0.4 per turn.
            .dblWormLead = dblPitch * intStarts
            .intWormThreads = intStarts
            .Clockwise = (Hand_Direction = HelixDirection.Right_Hand)
            .StartPlane = PartFeaturesALL.PlanesCI.Top
            .HelixPlane = PartFeaturesALL.PlanesCI.Front
        End With
        ' A multi-start thread repeats the helix cut round the axis; one start gives a step of
        ' 2 PI, which CreatePartInCad does not pattern.
        CircularPattern(objPart.Pattern, "ThreadPattern", intStarts, dblPitchD / 2)
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(dblPitchD)
        Return objPart
    End Function

End Class
