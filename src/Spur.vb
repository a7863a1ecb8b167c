Imports System.ComponentModel

''' <summary>
''' A spur or helical gear: external, internal (ring) or rack. The browsable string properties are
''' edited in the property grid and parse into the hidden typed values behind them. The tooth
''' geometry follows from the teeth, the pitch (kept once, as the transverse module in mm), the
''' normal pressure angle, the helix angle and the coefficients of the gear standard; tolerance,
''' inspection and material data are values the user enters. PartCAD describes the part for CAD.
''' </summary>
Public Class Spur
    Inherits GearComponent

    ''' <summary>
    ''' The kind of gear: external teeth, internal teeth (ring gear) or a straight rack.
    ''' </summary>
    Public Enum ExternalInternalRack
        External
        Internal
        ''' <summary>
        ''' For a rack, dblPitchDiameter and every diameter property return 0, and PartCAD builds a
        ''' straight bar whose tooth spaces are patterned along its length rather than around an
        ''' axis.
        ''' </summary>
        Rack
    End Enum

    ''' <summary>
    ''' How the teeth are cut. Full_Fillet_Radius gives the root the full round that fits the
    ''' tool tip; the others use the standard's fillet coefficient.
    ''' </summary>
    Public Enum ManufacturingMethod
        Hobbed
        Shaped
        ''' <summary>
        ''' Only Fillet_Radius reads the manufacturing method in this class, and it singles out this
        ''' value alone, so Hobbed and Shaped give the same geometry here.
        ''' </summary>
        Full_Fillet_Radius
    End Enum

    ''' <summary>
    ''' The tooth form. The fixed standards carry their own coefficients and pressure angle, the
    ''' company standards read theirs from CompanyStandardN.xml, and Custom keeps what the user
    ''' enters.
    ''' </summary>
    Public Enum GearStandard
        AGMA_Full_Depth
        AGMA_Fine_Pitch
        ISO_53_Profile_A
        ISO_53_Profile_B
        ISO_53_Profile_C
        ISO_53_Profile_D
        ''' <summary>
        ''' The Gear_Standard setter does nothing for Custom, so choosing it keeps the current
        ''' coefficients and pressure angle as they are.
        ''' </summary>
        Custom
        ''' <summary>
        ''' SetCoefficient compares standards by order (&gt;= Company_Standard_1), and the setter
        ''' numbers them by subtracting this member. Every company standard must therefore stay at
        ''' the end of the enum, after Custom and the fixed standards.
        ''' </summary>
        Company_Standard_1
        Company_Standard_2
        Company_Standard_3
        Company_Standard_4
        Company_Standard_5
    End Enum

    ''' <summary>
    ''' The bore of an external gear: a plain (keyed) bore from Hub_and_Bore, or an internal
    ''' spline cut into it.
    ''' </summary>
    Public Enum BoreType
        Plain
        Spline
    End Enum

    ''' <summary>
    ''' The shape of a tip (APL) or root (BPL) profile modification.
    ''' </summary>
    Public Enum ProfileModification
        None
        Linear
        Parabolic
    End Enum

    ''' <summary>
    ''' SetCoefficient writes this backing field directly to mark the gear Custom. Changing the
    ''' standard through Gear_Standard would run the setter's Select again.
    ''' </summary>
    Private m_GearStandard As GearStandard = GearStandard.AGMA_Full_Depth

    ''' <summary>
    ''' A new gear: 24 teeth, 12 diametral pitch, 20 degree AGMA full depth, 0.5in face, with the
    ''' default bore of the options in this gear's units.
    ''' </summary>
    Public Sub New()
        ' The setter is used rather than just the field's initialiser because it also loads the
        ' AGMA full depth coefficients (1.0, 0.25, 0, 0.3) and 20 degrees. The coefficient
        ' properties have no initialisers, so without this call they would stay 0.
        Gear_Standard = GearStandard.AGMA_Full_Depth
    End Sub

#Region " Properties - Browsable"

    ''' <summary>
    ''' Every geometry property checks this value each time it is read, so changing the kind
    ''' reshapes all derived diameters at once without any recalculation step.
    ''' </summary>
    <Category("a General"), Description("External Internal Rack is the kind of gear: external teeth, internal teeth (ring gear) or a rack.")> _
    Public Property External_Internal_Rack() As ExternalInternalRack = ExternalInternalRack.External

    <Category("a General"), Description("Manufacturing Method is how the teeth are cut. Full Fillet Radius rounds the root with the largest radius the tool tip allows.")> _
    Public Property Manufacturing_Method() As ManufacturingMethod = ManufacturingMethod.Hobbed

    <Category("b Teeth"), Description("Number of Teeth of the gear, or of tooth spaces along a rack.")> _
    Public Property Number_of_Teeth() As String
        Get
            Return intNumberOfTeeth.ToString
        End Get
        Set(ByVal Value As String)
            ' intNumberOfTeeth is a property passed ByRef, so VB passes a copy and writes it back
            ' after SetCount returns. The same copy-in, copy-out holds for the SetLength and
            ' SetCoefficient calls below.
            SetCount(Value, intNumberOfTeeth, 3)
        End Set
    End Property

    <Category("b Teeth"), Description("Pitch Diametral is the number of teeth per inch of pitch diameter (transverse). It is the same pitch as Modular: 25.4 / module.")> _
    Public Property Pitch_Diametral() As String
        Get
            ' Only the module is stored, so this and Modular always show the same pitch. With the
            ' default module of Default1.m254 / 12 this returns 12.0000. No unit conversion
            ' happens, because dblModule stays in mm whatever the gear's units are.
            Return Format(Default1.m254 / dblModule, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' Both tests must pass. Rejected input leaves dblModule unchanged, so the getter's
            ' division never sees a zero module from here. Entering 10 stores Default1.m254 / 10.
            If ParseNumber(Value, dbl) And dbl > 0 Then dblModule = Default1.m254 / dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Modular is the module in mm (transverse): pitch diameter in mm / teeth. It is the same pitch as Pitch Diametral.")> _
    Public Property Modular() As String
        Get
            Return Format(dblModule, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseNumber(Value, dbl) And dbl > 0 Then dblModule = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Pressure Angle Normal is the angle of the tooth at the pitch diameter normal to the tooth, as the cutter makes it (greater than 0, less than 45).")> _
    Public Property Pressure_Angle_Normal() As String
        Get
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' The pressure angle is in degrees and limited to the open range 0..45. Other code
            ' converts it to radians with Default1.Degree before any trigonometry.
            If ParseAngle(Value, dbl) And dbl > 0 And dbl < 45 Then dblPressureAngle = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Helix Angle is the angle of the teeth to the axis at the pitch diameter; 0 is a straight spur gear or rack (0 to less than 90).")> _
    Public Property Helix_Angle() As String
        Get
            Return Format(dblHelicalAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' Keeping the angle below 90 keeps cos(helix) above 0. Normal_Module,
            ' Pitch_Diametral_Normal, dblTransversePressureAngle and the helical rack's division
            ' by c all divide by that cosine or by a value built from it.
            If ParseAngle(Value, dbl) And dbl >= 0 And dbl < 90 Then dblHelicalAngle = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Helix Direction is the hand of the helical teeth.")> _
    Public Property Helix_Direction() As HelixDirection = HelixDirection.Right_Hand

    <Category("b Teeth"), Description("Face Width is the width of the teeth along the axis (across a rack).")> _
    Public Property Face_Width() As String
        Get
            Return Format(dblFaceWidth, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblFaceWidth, False)
        End Set
    End Property

    <Category("b Teeth"), Description("Rack Length is the length of a rack; 0 makes it the number of teeth times the circular pitch.")> _
    Public Property Rack_Length() As String
        Get
            Return Format(dblRackLength, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            SetLength(Value, dblRackLength, True)
        End Set
    End Property

    <Category("b Teeth"), Description("Addendum Modification Coefficient (profile shift x) moves the tooth out by x times the normal module: a longer addendum, a shorter dedendum and a thicker tooth (-1 to 1).")> _
    Public Property Addendum_Modification_Coefficient() As String
        Get
            Return Format(dblAddendumModification, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            ' x enters Addendum with a plus sign and Dedendum with a minus sign, so Whole_Depth
            ' does not depend on it. For example, x = 0.5 with a normal module of 2 mm adds 1 mm
            ' to the addendum, takes 1 mm from the dedendum and thickens Tooth_Thickness by
            ' 2·0.5·tan(PA)·module.
            If ParseNumber(Value, dbl) And dbl >= -1 And dbl <= 1 Then dblAddendumModification = dbl
        End Set
    End Property

    <Category("b Teeth"), Description("Backlash is the circular backlash at the pitch diameter (transverse) that this gear's tooth thickness is reduced by.")> _
    Public Property Backlash() As String
        Get
            Return Format(dblBacklash, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            ' Backlash is subtracted from Tooth_Thickness, so in PartCAD it widens the cut space s
            ' = p - Tooth_Thickness by the same amount.
            SetLength(Value, dblBacklash, True)
        End Set
    End Property

    <Category("b Teeth"), Description("Topping Adjustment shortens the addendum (tip) by this amount, e.g. to keep the clearance of shifted gears.")> _
    Public Property Topping_Adjustment() As String
        Get
            Return Format(dblToppingAdjustment, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            ' The topping adjustment is subtracted only from Addendum, after the module scaling.
            ' It therefore lowers the tip diameter and Whole_Depth but leaves the dedendum and
            ' root untouched.
            SetLength(Value, dblToppingAdjustment, True)
        End Set
    End Property

    <Category("c Standard"), Description("Gear Standard is the tooth form. A fixed standard or a company standard sets the coefficients and the pressure angle; editing a coefficient of a fixed standard makes it Custom.")> _
    Public Property Gear_Standard() As GearStandard
        Get
            Return m_GearStandard
        End Get
        Set(ByVal Value As GearStandard)
            ' The field is stored before the Select, so Custom and the company standards also
            ' record the choice. SetCoefficient later reads this field to decide whether edits are
            ' allowed.
            m_GearStandard = Value
            Select Case Value
                Case GearStandard.AGMA_Full_Depth
                    ' SetStandard's arguments are the addendum, clearance, additional-clearance
                    ' (inches) and fillet coefficients. Each fixed standard also resets the normal
                    ' pressure angle to 20 degrees.
                    SetStandard(1.0, 0.25, 0, 0.3)
                Case GearStandard.AGMA_Fine_Pitch
                    SetStandard(1.0, 0.2, 0.002, 0.3)
                Case GearStandard.ISO_53_Profile_A
                    SetStandard(1.0, 0.25, 0, 0.38)
                Case GearStandard.ISO_53_Profile_B
                    SetStandard(1.0, 0.25, 0, 0.3)
                Case GearStandard.ISO_53_Profile_C
                    SetStandard(1.0, 0.25, 0, 0.25)
                Case GearStandard.ISO_53_Profile_D
                    SetStandard(1.0, 0.4, 0, 0.39)
                Case GearStandard.Custom
                Case Else
                    ' Case Else is reached only by the five company standards. Company_Standard_3
                    ' (enum value 9) gives 9 - 7 + 1 = 3, and that number is handed to
                    ' Default1.AssignCoefficients together with this gear.
                    Default1.AssignCoefficients(Me, CShort(Value - GearStandard.Company_Standard_1 + 1))
            End Select
        End Set
    End Property

    <Category("c Standard"), Description("Coefficient Addendum times the normal module is the addendum before any modification (greater than 0, less than 2).")> _
    Public Property Coefficient_Addendum() As String
        Get
            Return Format(dblAddendumCoef, "0.00000")
        End Get
        Set(ByVal Value As String)
            ' False excludes the minimum, so the addendum coefficient is accepted when it is above
            ' 0 and not above 2. The fillet coefficient below follows the same rule with a maximum
            ' of 1.
            SetCoefficient(Value, dblAddendumCoef, 0, 2, False)
        End Set
    End Property

    <Category("c Standard"), Description("Coefficient Clearance times the normal module is the clearance at the root (0 to 1).")> _
    Public Property Coefficient_Clearance() As String
        Get
            Return Format(dblClearanceCoef, "0.00000")
        End Get
        Set(ByVal Value As String)
            ' True admits the minimum, so a clearance of exactly 0 is accepted. The additional
            ' clearance uses the same 0..1 range.
            SetCoefficient(Value, dblClearanceCoef, 0, 1, True)
        End Set
    End Property

    <Category("c Standard"), Description("Coefficient Clearance Additional is a clearance in inches added to fine pitch gearing (AGMA 0.002).")> _
    Public Property Coefficient_Clearance_Additional() As String
        Get
            Return Format(dblClearanceAdditional, "0.0000")
        End Get
        Set(ByVal Value As String)
            SetCoefficient(Value, dblClearanceAdditional, 0, 1, True)
        End Set
    End Property

    <Category("c Standard"), Description("Coefficient Fillet times the normal module is the radius of the tool tip that forms the root fillet (greater than 0, at most 1).")> _
    Public Property Coefficient_Fillet() As String
        Get
            Return Format(dblFilletCoef, "0.00000")
        End Get
        Set(ByVal Value As String)
            SetCoefficient(Value, dblFilletCoef, 0, 1, False)
        End Set
    End Property

    <Category("d Geometry"), Description("Pitch Diametral Normal is the diametral pitch normal to the teeth: Pitch Diametral / cos(helix angle).")> _
    Public ReadOnly Property Pitch_Diametral_Normal() As Double
        Get
            ' This divides by the normal module, so helical teeth give a finer normal pitch. For
            ' example, 12 DP at a 30 degree helix gives 12 / cos 30 ≈ 13.8564.
            Return Default1.m254 / Normal_Module
        End Get
    End Property

    <Category("d Geometry"), Description("Normal Module is the module in mm normal to the teeth: module x cos(helix angle).")> _
    Public ReadOnly Property Normal_Module() As Double
        Get
            ' This value stays in mm whatever the gear's units are. The geometry below uses
            ' dblNormalModuleLength, the same value converted to the gear's units.
            Return dblModule * Math.Cos(dblHelicalAngle * Default1.Degree)
        End Get
    End Property

    <Category("d Geometry"), Description("Pressure Angle is the transverse pressure angle in degrees: tan = tan(normal pressure angle) / cos(helix angle).")> _
    Public ReadOnly Property Pressure_Angle() As Double
        Get
            ' For example, 20 degrees normal at a 30 degree helix gives atan(0.36397 / 0.86603) =
            ' atan(0.42028) ≈ 22.796 degrees. At helix 0 this equals the normal angle.
            Return dblTransversePressureAngle / Default1.Degree
        End Get
    End Property

    <Category("d Geometry"), Description("Diameter Pitch is teeth x module (0 for a rack, whose pitch line is straight).")> _
    Public ReadOnly Property Diameter_Pitch() As Double
        Get
            Return dblPitchDiameter
        End Get
    End Property

    <Category("d Geometry"), Description("Diameter Base is the pitch diameter x cos(transverse pressure angle).")> _
    Public ReadOnly Property Diameter_Base() As Double
        Get
            ' The base diameter uses the transverse angle so that it suits helical teeth. The
            ' default 24 tooth, 12 DP spur gear in inches gives 2.0 · cos 20 ≈ 1.8794. A rack
            ' gives 0.
            Return dblPitchDiameter * Math.Cos(dblTransversePressureAngle)
        End Get
    End Property

    <Category("d Geometry"), Description("Diameter True Involute Form is where the involute meets the root fillet. External: generated by a rack tool, the base diameter when the tooth is undercut. Internal: the pitch diameter plus twice the dedendum less the fillet's rise. 0 for a rack.")> _
    Public ReadOnly Property Diameter_True_Involute_Form() As Double
        Get
            If External_Internal_Rack = ExternalInternalRack.Rack Then Return 0
            ' The straight flank of the tool ends hf from the pitch line, where its tip radius
            ' begins.
            Dim hf As Double = Dedendum - Fillet_Radius * (1 - Math.Sin(dblPressureAngle * Default1.Degree))
            ' For internal teeth the form point lies outward of the pitch circle at that same
            ' depth, and no undercut test is made.
            If External_Internal_Rack = ExternalInternalRack.Internal Then Return dblPitchDiameter + 2 * hf
            ' That point of the rack generates the involute on the line of action hf / sin from
            ' the pitch point.
            Dim dblSin As Double = Math.Sin(dblTransversePressureAngle)
            ' R·sin is the distance from the pitch point to where the line of action touches the
            ' base circle. For the default gear, 1.0 · 0.34202 - 0.087717 / 0.34202 = 0.08555.
            ' With 10 teeth, R·sin is 0.14251, which is less than 0.25647, so the clamp gives 0
            ' (undercut).
            Dim dblAlong As Double = Math.Max(0, dblPitchDiameter / 2 * dblSin - hf / dblSin)
            ' The line of action is tangent to the base circle, so a point dblAlong along it lies
            ' at radius sqrt(rb² + dblAlong²). The default gives 2 · sqrt(0.883022 + 0.007319) ≈
            ' 1.8872. A clamped 0 returns the base diameter.
            Return 2 * Math.Sqrt((Diameter_Base / 2) ^ 2 + dblAlong ^ 2)
        End Get
    End Property

    <Category("d Geometry"), Description("Diameter Minor is the smallest diameter: the root of external teeth, the tip of internal teeth (0 for a rack).")> _
    Public ReadOnly Property Diameter_Minor() As Double
        Get
            Select Case External_Internal_Rack
                Case ExternalInternalRack.External
                    ' Default external gear: 2.0 - 2 · 0.104167 = 1.7917 at the root.
                    Return dblPitchDiameter - 2 * Dedendum
                Case ExternalInternalRack.Internal
                    ' Internal teeth point inward, so their tip (the addendum) is the smallest
                    ' diameter. The default gear made internal gives 2.0 - 2 · 0.083333 = 1.8333.
                    Return dblPitchDiameter - 2 * Addendum
            End Select
            ' Reached only by a rack, which has no Select case.
            Return 0
        End Get
    End Property

    <Category("d Geometry"), Description("Diameter Major is the largest diameter: the tip of external teeth, the root of internal teeth (0 for a rack).")> _
    Public ReadOnly Property Diameter_Major() As Double
        Get
            Select Case External_Internal_Rack
                Case ExternalInternalRack.External
                    ' Default external gear: 2.0 + 2 · 0.083333 = 2.1667 at the tip.
                    Return dblPitchDiameter + 2 * Addendum
                Case ExternalInternalRack.Internal
                    Return dblPitchDiameter + 2 * Dedendum
            End Select
            Return 0
        End Get
    End Property

    <Category("d Geometry"), Description("Addendum is the tooth height above the pitch circle: (addendum coefficient + x) x normal module, less the topping adjustment.")> _
    Public ReadOnly Property Addendum() As Double
        Get
            ' The module term is in the gear's units, so the topping adjustment, already a length,
            ' can be subtracted directly. The default gives 1.0 · 0.083333 = 0.083333.
            Return (dblAddendumCoef + dblAddendumModification) * dblNormalModuleLength - dblToppingAdjustment
        End Get
    End Property

    <Category("d Geometry"), Description("Dedendum is the depth below the pitch circle: (addendum + clearance coefficient - x) x normal module, plus the additional clearance.")> _
    Public ReadOnly Property Dedendum() As Double
        Get
            ' The additional clearance is stored in inches and enters multiplied by dblInch, so it
            ' does not grow with the module. AGMA Fine Pitch is the only fixed standard with a
            ' non-zero value (0.002). The default gives 1.25 · 0.083333 = 0.104167.
            Return (dblAddendumCoef + dblClearanceCoef - dblAddendumModification) * dblNormalModuleLength + dblClearanceAdditional * dblInch
        End Get
    End Property

    <Category("d Geometry"), Description("Whole Depth is addendum + dedendum.")> _
    Public ReadOnly Property Whole_Depth() As Double
        Get
            ' The default gear gives 0.083333 + 0.104167 = 0.1875. Only the topping adjustment and
            ' the coefficients change this; x cancels out.
            Return Addendum + Dedendum
        End Get
    End Property

    <Category("d Geometry"), Description("Tooth Thickness is the transverse circular tooth thickness at the pitch diameter: (pi/2 + 2 x tan(normal pressure angle)) x normal module / cos(helix angle), less the backlash.")> _
    Public ReadOnly Property Tooth_Thickness() As Double
        Get
            ' The transverse module length makes this a transverse thickness. The default gear
            ' with x = 0 and no backlash gives π/2 · 1/12 = 0.1309, exactly half of
            ' Circular_Pitch.
            Return (Math.PI / 2 + 2 * dblAddendumModification * Math.Tan(dblPressureAngle * Default1.Degree)) * dblModuleLength - dblBacklash
        End Get
    End Property

    <Category("d Geometry"), Description("Tooth Thickness Normal is the circular tooth thickness at the pitch diameter normal to the teeth: tooth thickness x cos(helix angle).")> _
    Public ReadOnly Property Tooth_Thickness_Normal() As Double
        Get
            ' Spur teeth give the same value as Tooth_Thickness. A 30 degree helix gives 0.866 of
            ' it.
            Return Tooth_Thickness * Math.Cos(dblHelicalAngle * Default1.Degree)
        End Get
    End Property

    <Category("d Geometry"), Description("Fillet Radius is the root fillet: fillet coefficient x normal module, or for Full Fillet Radius the largest round the tool tip allows.")> _
    Public ReadOnly Property Fillet_Radius() As Double
        Get
            Dim an As Double = dblPressureAngle * Default1.Degree
            If Manufacturing_Method = ManufacturingMethod.Full_Fillet_Radius Then
                ' Half the tool tip's width (the gear's normal space at the root line) rounded
                ' by one radius tangent to both flanks and the tip line.
                Dim w As Double = (Math.PI / 4 - dblAddendumModification * Math.Tan(an)) * dblNormalModuleLength - Dedendum * Math.Tan(an)
                ' 0.027536 · 0.93969 / 0.65798 ≈ 0.0393, larger than the 0.025 that the 0.3 fillet
                ' coefficient gives. Fillet_Radius reads Dedendum but Dedendum never reads
                ' Fillet_Radius, so Diameter_True_Involute_Form can use both without a cycle.
                Return w * Math.Cos(an) / (1 - Math.Sin(an))
            End If
            ' Default gear: 0.3 · 0.083333 = 0.025.
            Return dblFilletCoef * dblNormalModuleLength
        End Get
    End Property

    <Category("d Geometry"), Description("Circular Pitch is the transverse distance from tooth to tooth along the pitch circle or line: pi x module.")> _
    Public ReadOnly Property Circular_Pitch() As Double
        Get
            ' The default gives π / 12 ≈ 0.2618. PartCAD uses this as the rack's linear pattern
            ' step and to find the space width.
            Return Math.PI * dblModuleLength
        End Get
    End Property

    <Category("d Geometry"), Description("Addendum Modification is the profile shift: x x normal module.")> _
    Public ReadOnly Property Addendum_Modification() As Double
        Get
            Return dblAddendumModification * dblNormalModuleLength
        End Get
    End Property

    <Category("d Geometry"), Description("Lead is how far a tooth advances along the axis in one turn: pi x pitch diameter / tan(helix angle); 0 for straight teeth or a rack.")> _
    Public ReadOnly Property Lead() As Double
        Get
            ' This test comes first because tan(0) = 0 would make the division below give
            ' infinity. A rack also gets 0 when helical, because its pitch diameter is 0.
            If dblHelicalAngle = 0 Then Return 0
            ' For example, a 2.0 pitch diameter at a 30 degree helix gives π · 2 / 0.57735 ≈
            ' 10.883. PartCAD passes this to the helical cut as its lead.
            Return Math.PI * dblPitchDiameter / Math.Tan(dblHelicalAngle * Default1.Degree)
        End Get
    End Property

    <Category("d Geometry"), Description("Hob Protuberance is the undercut that the hob's protuberance leaves at the root for finishing.")> _
    Public Property Hob_Protuberance() As Double

    <Category("e Quality"), Description("AGMA Class is the AGMA quality number of the gear.")> _
    Public Property AGMA_Class() As Integer

    <Category("e Quality"), Description("Gear Tooth Quality is the DIN 3961/3962 quality grade of the gear.")> _
    Public Property Gear_Tooth_Quality() As Integer
        Get
            Return intDINGearToothQuality
        End Get
        Set(ByVal Value As Integer)
            ' This is a pass-through to the hidden integer with no range check. AGMA_Class above
            ' is stored separately, and neither affects the geometry.
            intDINGearToothQuality = Value
        End Set
    End Property

    <Category("e Quality"), Description("Code Tooth Thickness is the tooth thickness tolerance code of the standard.")> _
    Public Property Code_Tooth_Thickness() As String = ""
    ''' <summary>
    ''' These tolerances are values the user enters; nothing here computes them. ScaleLengths
    ''' multiplies each Double tolerance of this group on a units switch, while the two DIN series
    ''' strings are left as they are.
    ''' </summary>
    <Category("e Quality"), Description("Radial Runout tolerance.")> Public Property Radial_Runout() As Double
    <Category("e Quality"), Description("Pitch Variation tolerance.")> Public Property Pitch_Variation() As Double
    <Category("e Quality"), Description("Profile tolerance.")> Public Property Profile() As Double
    <Category("e Quality"), Description("Tooth Alignment tolerance.")> Public Property Tooth_Alignment() As Double
    <Category("e Quality"), Description("Total Composite tolerance.")> Public Property Total_Composite() As Double
    <Category("e Quality"), Description("Tooth to Tooth Composite tolerance.")> Public Property Tooth_to_Tooth_Composite() As Double
    <Category("e Quality"), Description("Tolerance Tooth Thickness.")> Public Property Tolerance_Tooth_Thickness() As Double
    <Category("e Quality"), Description("Cumulative Pitch Deviation Tolerance.")> Public Property Cumulative_Pitch_Deviation_Tolerance() As Double
    <Category("e Quality"), Description("Diameter Tolerance of the major (tip) diameter.")> Public Property Diameter_Tolerance() As Double
    <Category("e Quality"), Description("Helix Form Tolerance.")> Public Property Helix_Form_Tolerance() As Double
    <Category("e Quality"), Description("Helix Slope Tolerance.")> Public Property Helix_Slope_Tolerance() As Double
    <Category("e Quality"), Description("Helix Tolerance Total.")> Public Property Helix_Tolerance_Total() As Double
    <Category("e Quality"), Description("Profile Form Tolerance.")> Public Property Profile_Form_Tolerance() As Double
    <Category("e Quality"), Description("Profile Slope Tolerance.")> Public Property Profile_Slope_Tolerance() As Double
    <Category("e Quality"), Description("Profile Tolerance Total.")> Public Property Profile_Tolerance_Total() As Double
    <Category("e Quality"), Description("Single Flank Composite Tolerance, tooth to tooth.")> Public Property Single_Flank_Composite_Tolerance_T2T() As Double
    <Category("e Quality"), Description("Single Flank Composite Tolerance, total.")> Public Property Single_Flank_Composite_Tolerance_Total() As Double
    <Category("e Quality"), Description("Single Pitch Deviation Tolerance.")> Public Property Single_Pitch_Deviation_Tolerance() As Double
    <Category("e Quality"), Description("Series Allowance is the DIN 3967 tooth thickness allowance series (e.g. cd).")> Public Property Series_Allowance() As String = ""
    <Category("e Quality"), Description("Series Tolerance is the DIN 3967 tooth thickness tolerance series (e.g. 25).")> Public Property Series_Tolerance() As String = ""
    <Category("e Quality"), Description("Tooth Thickness Tolerance of the DIN series.")> Public Property Tooth_Thickness_Tolerance() As Double
    <Category("e Quality"), Description("Upper Tooth Thickness Allowance of the DIN series.")> Public Property Upper_Tooth_Thickness_Allowance() As Double

    ''' <summary>
    ''' ScaleLengths rescales every Double in this inspection group.
    ''' Span_Measurement_Teeth_to_Gage_Over is a count and is left alone.
    ''' </summary>
    <Category("f Inspection"), Description("Measurement Over Under Pin is the largest measurement over pins or balls (external) or between them (internal).")> _
    Public Property Measurement_Over_Under_Pin() As Double
    <Category("f Inspection"), Description("Measurement Over Under Pin Minimum is the smallest measurement over or between pins or balls.")> _
    Public Property Measurement_Over_Under_Pin_Minimum() As Double
    <Category("f Inspection"), Description("Pin Diameter is the diameter of the measuring pins (balls for helical teeth).")> Public Property Pin_Diameter() As Double
    <Category("f Inspection"), Description("Span Measurement is the largest measurement over the teeth spanned.")> Public Property Span_Measurement() As Double
    <Category("f Inspection"), Description("Span Measurement Minimum is the smallest span measurement.")> Public Property Span_Measurement_Minimum() As Double
    <Category("f Inspection"), Description("Span Measurement Teeth to Gage Over is the number of teeth the span measurement spans.")> Public Property Span_Measurement_Teeth_to_Gage_Over() As Integer
    <Category("f Inspection"), Description("Chordal Tooth Height is the height from the tip to the chord of the tooth thickness.")> Public Property Chordal_Tooth_Height() As Double
    <Category("f Inspection"), Description("Chordal Tooth Reference Circle is the diameter the chordal thickness is measured on.")> Public Property Chordal_Tooth_Reference_Circle() As Double
    <Category("f Inspection"), Description("Chordal Tooth Thickness is the chord of the tooth thickness.")> Public Property Chordal_Tooth_Thickness() As Double
    <Category("f Inspection"), Description("Test Master Gear Pitch Diameter of the composite test.")> Public Property Test_Master_Gear_Pitch_Diameter() As Double
    <Category("f Inspection"), Description("Test Radius Max is the test radius at the largest tooth thickness.")> Public Property Test_Radius_Max() As Double
    <Category("f Inspection"), Description("Test Radius Min is the test radius at the smallest tooth thickness.")> Public Property Test_Radius_Min() As Double

    <Category("g Material"), Description("Material of the gear.")> Public Property Material() As String = ""
    ''' <summary>
    ''' Material values carry their units in their names (PSI, KSI) or have none. ScaleLengths
    ''' leaves them unchanged.
    ''' </summary>
    <Category("g Material"), Description("Compressive Yield Strength in PSI.")> Public Property Compressive_Yield_Strength_PSI() As Double
    <Category("g Material"), Description("Modulus of Elasticity in KSI.")> Public Property Modulus_of_Elasticity_KSI() As Double
    <Category("g Material"), Description("Poisson's Ratio of the material.")> Public Property Poissons_Ratio() As Double
    <Category("g Material"), Description("Safe Bending Strength in PSI.")> Public Property Safe_Bending_Strength_PSI() As Double
    <Category("g Material"), Description("Shrinkage Rate of a moulded material.")> Public Property Shrinkage_Rate() As Double
    <Category("g Material"), Description("Tensile Strength Ultimate in PSI.")> Public Property Tensile_Strength_Ultimate_PSI() As Double

    ''' <summary>
    ''' The amounts, diameters and lengths of both reliefs are rescaled by ScaleLengths. The two
    ''' Type values are not. None of them feed PartCAD.
    ''' </summary>
    <Category("h Profile Modification"), Description("Amount of the tip relief (APL).")> Public Property Modification_Profile_APL_Amount() As Double
    <Category("h Profile Modification"), Description("Diameter where the tip relief (APL) starts.")> Public Property Modification_Profile_APL_Diameter() As Double
    <Category("h Profile Modification"), Description("Length of the tip relief (APL) along the profile.")> Public Property Modification_Profile_APL_Length() As Double
    <Category("h Profile Modification"), Description("Shape of the tip relief (APL).")> Public Property Modification_Profile_APL_Type() As ProfileModification
    <Category("h Profile Modification"), Description("Amount of the root relief (BPL).")> Public Property Modification_Profile_BPL_Amount() As Double
    <Category("h Profile Modification"), Description("Diameter where the root relief (BPL) starts.")> Public Property Modification_Profile_BPL_Diameter() As Double
    <Category("h Profile Modification"), Description("Length of the root relief (BPL) along the profile.")> Public Property Modification_Profile_BPL_Length() As Double
    <Category("h Profile Modification"), Description("Shape of the root relief (BPL).")> Public Property Modification_Profile_BPL_Type() As ProfileModification

    <Category("z Hub Data"), Description("Hub and Bore of an external gear: hub, bore, keyway and mounting bushing.")> _
    Public Property Hub_and_Bore() As HubBore = NewHub()

    <Category("z Hub Data"), Description("Bore Type is a plain bore, or an internal spline (Spline Bore) cut into the bore of an external gear.")> _
    Public Property Bore_Type() As BoreType
        Get
            ' No separate field exists: the bore type is derived from whether objSplineBore is
            ' set.
            Return If(objSplineBore Is Nothing, BoreType.Plain, BoreType.Spline)
        End Get
        Set(ByVal Value As BoreType)
            If Value = BoreType.Plain Then
                ' Choosing Plain discards the spline and all its data. Choosing Spline again later
                ' creates a fresh default SplineInternal.
                objSplineBore = Nothing
            ElseIf objSplineBore Is Nothing Then
                ' An existing spline is kept when Spline is chosen while it is already set.
                objSplineBore = New SplineInternal
            End If
        End Set
    End Property

    <Category("z Hub Data"), Description("Spline Bore is the internal spline cut into the bore when Bore Type is Spline."), _
     TypeConverter(GetType(ExpandableObjectConverter))> _
    Public ReadOnly Property Spline_Bore() As SplineInternal
        Get
            ' The spline is shown in the grid but cannot be replaced there. It is Nothing for a
            ' plain bore.
            Return objSplineBore
        End Get
    End Property

#End Region

#Region "Properties Hidden"

    ''' <summary>
    ''' The hidden properties are public but Browsable(False), so the grid shows only the validated
    ''' string wrappers above. Code that writes these directly skips the range checks, and the
    ''' standard stays unchanged.
    ''' </summary>
    <Browsable(False)> Public Property intNumberOfTeeth() As Integer = 24
    ''' <summary>
    ''' The transverse module in mm, always: 25.4 / diametral pitch.
    ''' </summary>
    <Browsable(False)> Public Property dblModule() As Double = Default1.m254 / 12
    ''' <summary>
    ''' The normal pressure angle in degrees.
    ''' </summary>
    <Browsable(False)> Public Property dblPressureAngle() As Double = 20
    ''' <summary>
    ''' The helix angle in degrees; 0 is a straight spur gear or rack.
    ''' </summary>
    <Browsable(False)> Public Property dblHelicalAngle() As Double
    <Browsable(False)> Public Property dblFaceWidth() As Double = 0.5
    ''' <summary>
    ''' A value of 0 means PartCAD uses intNumberOfTeeth × Circular_Pitch as the rack's length.
    ''' </summary>
    <Browsable(False)> Public Property dblRackLength() As Double
    <Browsable(False)> Public Property dblAddendumModification() As Double
    <Browsable(False)> Public Property dblBacklash() As Double
    <Browsable(False)> Public Property dblToppingAdjustment() As Double
    ''' <summary>
    ''' No initialiser is needed here or for the clearance and fillet coefficients: the constructor
    ''' fills all four through Gear_Standard.
    ''' </summary>
    <Browsable(False)> Public Property dblAddendumCoef() As Double
    <Browsable(False)> Public Property dblClearanceCoef() As Double
    ''' <summary>
    ''' The additional clearance in inches, whatever the gear's units.
    ''' </summary>
    <Browsable(False)> Public Property dblClearanceAdditional() As Double
    <Browsable(False)> Public Property dblFilletCoef() As Double
    <Browsable(False)> Public Property intDINGearToothQuality() As Integer
    ''' <summary>
    ''' The internal spline cut into the bore, or Nothing for a plain bore.
    ''' </summary>
    <Browsable(False)> Public Property objSplineBore() As SplineInternal

    ''' <summary>
    ''' The pitch diameter in this gear's units: teeth x module; 0 for a rack, so that a pinion's
    ''' centre distance to the rack's pitch line is its own pitch radius.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblPitchDiameter() As Double
        Get
            If External_Internal_Rack = ExternalInternalRack.Rack Then Return 0
            ' The module length is already in the gear's units, so for the default gear 24 · 1/12
            ' = 2.0.
            Return intNumberOfTeeth * dblModuleLength
        End Get
    End Property

    ''' <summary>
    ''' The transverse module in this gear's units.
    ''' </summary>
    Private ReadOnly Property dblModuleLength() As Double
        Get
            ' When inch = 1, dividing by Default1.m254 converts the mm module to inches; otherwise
            ' it is used as is. The default module Default1.m254 / 12 gives 1/12. Because inch is
            ' read on every call, a units switch changes this without touching dblModule.
            Return dblModule / If(inch = 1, Default1.m254, 1)
        End Get
    End Property

    ''' <summary>
    ''' The normal module in this gear's units.
    ''' </summary>
    Private ReadOnly Property dblNormalModuleLength() As Double
        Get
            ' Every normal-section length (addendum, dedendum, fillet, profile shift) is scaled by
            ' this value.
            Return dblModuleLength * Math.Cos(dblHelicalAngle * Default1.Degree)
        End Get
    End Property

    ''' <summary>
    ''' The hub, which a units switch rescales with the gear.
    ''' </summary>
    Protected Overrides ReadOnly Property objHub() As HubBore
        Get
            Return Hub_and_Bore
        End Get
    End Property

    ''' <summary>
    ''' The transverse pressure angle in radians.
    ''' </summary>
    Private ReadOnly Property dblTransversePressureAngle() As Double
        Get
            ' At helix 0 the cosine is 1, so this is just the normal angle in radians.
            Return Math.Atan(Math.Tan(dblPressureAngle * Default1.Degree) / Math.Cos(dblHelicalAngle * Default1.Degree))
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Sets the coefficients and the pressure angle of a fixed standard.
    ''' </summary>
    Private Sub SetStandard(ByVal dblAddendum As Double, ByVal dblClearance As Double, ByVal dblAdditional As Double, ByVal dblFillet As Double)
        dblAddendumCoef = dblAddendum
        dblClearanceCoef = dblClearance
        dblClearanceAdditional = dblAdditional
        dblFilletCoef = dblFillet
        ' Every fixed standard forces 20 degrees here, overwriting any pressure angle entered
        ' before the standard was chosen. Set the standard first, then the angle.
        dblPressureAngle = 20
    End Sub

    ''' <summary>
    ''' Parses a coefficient typed in the grid. A company standard's coefficients come from its
    ''' file and are not changed here; a fixed standard whose coefficient is changed becomes
    ''' Custom. Input outside dblMin..dblMax (dblMin itself only when blnMinIncluded) is dropped.
    ''' </summary>
    Private Sub SetCoefficient(ByVal Value As String, ByRef dblCoefficient As Double, ByVal dblMin As Double, ByVal dblMax As Double, ByVal blnMinIncluded As Boolean)
        Dim dbl As Double
        ' While a company standard is selected, coefficient input is ignored without any message.
        ' The user must pick Custom or a fixed standard before editing.
        If m_GearStandard >= GearStandard.Company_Standard_1 Then Exit Sub
        ' The extra 6 is passed on to ParseNumber. With dblMin 0 and blnMinIncluded False, an
        ' entry of 0 is refused and 0.0001 is accepted.
        If ParseNumber(Value, dbl, 6) And (dbl > dblMin Or (blnMinIncluded And dbl = dblMin)) And dbl <= dblMax Then
            dblCoefficient = dbl
            ' Any accepted entry, even one equal to the old value, marks the gear Custom. The
            ' pressure angle is left as it is.
            m_GearStandard = GearStandard.Custom
        End If
    End Sub

    ''' <summary>
    ''' Multiplies every stored length of this gear by f, as a units switch needs (the hub is
    ''' rescaled with it, see objHub).
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        ' Only lengths stored in the gear's units are scaled. dblModule (always mm), the unitless
        ' coefficients, the angles and dblClearanceAdditional (inches) are left alone, because the
        ' derived geometry already converts through inch. A new length property must be added
        ' here, or it keeps its old number after a units switch.
        dblFaceWidth *= f : dblRackLength *= f : dblBacklash *= f : dblToppingAdjustment *= f : Hob_Protuberance *= f
        Radial_Runout *= f : Pitch_Variation *= f : Profile *= f : Tooth_Alignment *= f : Total_Composite *= f
        Tooth_to_Tooth_Composite *= f : Tolerance_Tooth_Thickness *= f : Cumulative_Pitch_Deviation_Tolerance *= f
        Diameter_Tolerance *= f : Helix_Form_Tolerance *= f : Helix_Slope_Tolerance *= f : Helix_Tolerance_Total *= f
        Profile_Form_Tolerance *= f : Profile_Slope_Tolerance *= f : Profile_Tolerance_Total *= f
        Single_Flank_Composite_Tolerance_T2T *= f : Single_Flank_Composite_Tolerance_Total *= f
        Single_Pitch_Deviation_Tolerance *= f : Tooth_Thickness_Tolerance *= f : Upper_Tooth_Thickness_Allowance *= f
        Measurement_Over_Under_Pin *= f : Measurement_Over_Under_Pin_Minimum *= f : Pin_Diameter *= f
        Span_Measurement *= f : Span_Measurement_Minimum *= f
        Chordal_Tooth_Height *= f : Chordal_Tooth_Reference_Circle *= f : Chordal_Tooth_Thickness *= f
        Test_Master_Gear_Pitch_Diameter *= f : Test_Radius_Max *= f : Test_Radius_Min *= f
        Modification_Profile_APL_Amount *= f : Modification_Profile_APL_Diameter *= f : Modification_Profile_APL_Length *= f
        Modification_Profile_BPL_Amount *= f : Modification_Profile_BPL_Diameter *= f : Modification_Profile_BPL_Length *= f
    End Sub

    ''' <summary>
    ''' The part in this gear's length units. External: a revolved blank cut by one involute tooth
    ''' space (extruded, or swept along a helix when the helix angle is above 0) patterned round
    ''' the axis, with the hub, the bore (plain or spline) and the pitch circle. Internal: a ring
    ''' from the tip circle out to two whole depths past the root, cut the same way. Rack: an
    ''' extruded bar cut by one trapezoid tooth space (on a plane tilted by the helix angle for a
    ''' helical rack) patterned along its length, with the pitch line.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Dim objPart As New PartFeaturesALL
        Dim F As Double = dblFaceWidth
        Dim a As Double = Addendum
        Dim b As Double = Dedendum
        Dim p As Double = Circular_Pitch
        ' s is the transverse space width on the pitch circle or line. The default gives 0.2618 -
        ' 0.1309 = 0.1309.
        Dim s As Double = p - Tooth_Thickness
        Dim blnHelical As Boolean = dblHelicalAngle > 0
        Dim blnRightHand As Boolean = Helix_Direction = HelixDirection.Right_Hand
        objPart.PartName = strName
        objPart.colJoinedObjects = GearGeometry.JoinedPositions(myAP)
        ' The pattern starts as circular for the round gears. The rack branch changes it to Linear
        ' before returning.
        objPart.Pattern.PatternType = EntitiesCI.PatternType.Circular
        objPart.Pattern.Name = "ToothPattern"
        ' CShort throws an OverflowException for a tooth count above 32767.
        objPart.Pattern.TeethToPattern = CShort(intNumberOfTeeth)

        If External_Internal_Rack = ExternalInternalRack.Rack Then
            ' The bar lies on the Front plane: its length along sketch Y, its height along sketch
            ' X from the tips (X = addendum) back three whole depths, the pitch line at X = 0.
            ' The first tooth space is half a pitch from the +Y end, the pattern steps toward -Y.
            Dim L As Double = If(dblRackLength > 0, dblRackLength, intNumberOfTeeth * p)
            ' The default gives 0.083333 - 3 · 0.1875 = -0.479167, leaving the bar deeper than the
            ' teeth.
            Dim xBack As Double = a - 3 * (a + b)
            With objPart.SketchExtrudeBase
                .SketchCI.Plane = PartFeaturesALL.PlanesCI.Front
                .SketchCI.SketchName = "Blank"
                ' The values are X, Y pairs for the corners in order: back at -Y, tip at -Y, tip
                ' at +Y, back at +Y.
                .SketchCI.Entities = GearGeometry.Outline(New Double() {xBack, -L / 2, a, -L / 2, a, L / 2, xBack, L / 2})
                ' Equal depths on both sides centre the face width on the Front plane.
                .Depth1 = F / 2 : .Depth2 = F / 2 : .intSideSE = 1 : .Name = "Blank"
            End With
            ' The tooth space: straight flanks at the transverse pressure angle, from the root
            ' line to the tip line. A helical rack's cut plane is tilted by the helix angle, so
            ' its section (the normal section) is the transverse one shortened by cos along Y.
            Dim y0 As Double = L / 2 - p / 2
            Dim t As Double = Math.Tan(dblTransversePressureAngle)
            Dim c As Double = If(blnHelical, Math.Cos(dblHelicalAngle * Default1.Degree), 1)
            Dim objSpace As New SketchCI
            objSpace.Plane = PartFeaturesALL.PlanesCI.Front
            objSpace.SketchName = If(blnHelical, "HelicalToothSketch", "Tooth")
            ' Flanks are offset by t per unit of X, so the space is s wide at the pitch line,
            ' wider at the tip line and narrower at the root. The default gives 0.1309 + 2 ·
            ' 0.083333 · 0.36397 = 0.1916 at the tip and 0.1309 - 2 · 0.104167 · 0.36397 = 0.0551
            ' at the root. Only the Y values are multiplied by c.
            objSpace.Entities = GearGeometry.Outline(New Double() {-b, (y0 - s / 2 + b * t) * c, a, (y0 - s / 2 - a * t) * c,
                                                                   a, (y0 + s / 2 + a * t) * c, -b, (y0 + s / 2 - b * t) * c})
            If blnHelical Then
                With objPart.HelicalRackTooth
                    .CutName = "HelicalTooth" : .SketchCI = objSpace : .SketchName = objSpace.SketchName
                    .dblHelixAngle = dblHelicalAngle : .Clockwise = blnRightHand : .IsCut = True
                    ' Half the face width measured across the tilted plane, so the cut passes
                    ' through the whole face.
                    .dblHelixDepth = F / 2 / c
                End With
            Else
                ' A straight rack's space is cut through the face by the shared ToothCut.
                objPart.SketchExtrudeTooth = ToothCut(objSpace, F, myAP)
            End If
            objPart.Pattern.PatternType = EntitiesCI.PatternType.Linear
            ' The count stays intNumberOfTeeth whatever Rack_Length is, so the spaces span (teeth
            ' - 1) × p from the first one.
            objPart.Pattern.RepeatIncrement = p
            Dim objLine As New LineCI
            objLine.Ys = -L / 2 : objLine.Ye = L / 2 : objLine.Construction = True
            Dim objAux As New SketchCI
            objAux.SketchName = "PitchLine" : objAux.Plane = PartFeaturesALL.PlanesCI.Front
            objAux.Entities = New Collection From {objLine}
            objPart.AuxiliarySketch.SketchCI = objAux
            ' The rack returns here, so it never receives the hub, bore or pitch circle added
            ' below.
            Return objPart
        End If

        Dim R As Double = dblPitchDiameter / 2
        Dim blnInternal As Boolean = External_Internal_Rack = ExternalInternalRack.Internal
        Dim dblMinorR As Double = Diameter_Minor / 2
        Dim dblMajorR As Double = Diameter_Major / 2
        Dim objBlank As SketchCI
        If blnInternal Then
            ' A ring gear's blank runs from its tip circle out past the root by two whole depths.
            ' The default gear made internal gives radii of 0.9167 to 1.1042 + 0.375 = 1.4792.
            objBlank = GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, dblMinorR, dblMajorR + 2 * (a + b))
        Else
            ' The external blank is solid from the axis to the tip circle. The bore comes only
            ' from Hub_and_Bore.AddToPart below.
            objBlank = GearGeometry.RevolveSketch("Blank", -F / 2, F / 2, 0, dblMajorR)
        End If
        ' The hub's projection is added to half the face width, so the revolved outline also
        ' reaches out to the hub.
        RevolveBlank(objPart, objBlank, F / 2 + Hub_and_Bore.dblProjection, F)
        ' The space between two teeth, centred on +Y: root to tip for external teeth, tip to root
        ' for internal ones.
        Dim objSpaceSketch As SketchCI = GearGeometry.ToothSpaceSketch(If(blnHelical, "HelicalToothSketch", "Tooth"), R, Diameter_Base / 2, s / 2 / R, dblMinorR, dblMajorR, blnInternal)
        If blnHelical Then
            With objPart.HelicalGearTooth
                .CutName = "HelicalTooth" : .HelixName = "Helix" : .SketchName = objSpaceSketch.SketchName
                .ToothPlaneName = "ToothPlane" : .HelixPlaneName = "HelixPlane"
                ' The helix is swept on the pitch diameter, with Lead as its lead, and starts half
                ' the face width from the Top plane.
                .dblPlaneOffset = F / 2 : .dblHelixDiameter = dblPitchDiameter : .dblYc = 0 : .dblWormLead = Lead
                .StartPlane = PartFeaturesALL.PlanesCI.Top : .HelixPlane = PartFeaturesALL.PlanesCI.Top
                .Clockwise = blnRightHand : .SketchCI = objSpaceSketch
            End With
        Else
            objPart.SketchExtrudeTooth = ToothCut(objSpaceSketch, F, myAP)
        End If
        ' The angular step is Default1.PI2 divided by the tooth count, so the spaces are spread
        ' evenly around the pitch radius R.
        objPart.Pattern.RepeatIncrement = Default1.PI2 / intNumberOfTeeth
        objPart.Pattern.dblPatternRadius = R
        ' The hub and bore belong to external gears: a ring gear's bore is its teeth.
        If Not blnInternal Then
            Hub_and_Bore.AddToPart(objPart, F)
            ' objBore stays Nothing for a plain bore, because objSplineBore is then Nothing.
            objPart.objBore = objSplineBore
        End If
        ' Both round gears get the pitch circle; the rack drew its pitch line instead.
        objPart.AuxiliarySketch.SketchCI = PitchCircleSketch(dblPitchDiameter)
        Return objPart
    End Function

End Class
