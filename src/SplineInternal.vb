Imports System.ComponentModel

''' <summary>
''' An internal involute spline (a splined hub or a gear's splined bore) of fractional pitch P/Ps
''' after ANSI B92.1, or the module-based ISO 4156 / JIS B 1603 form of it. The pitch, base,
''' major, minor and form diameters follow from the teeth, the pitch pair, the pressure angle and
''' the root; tolerance and inspection values from the standard's tables are entered in the grid.
''' The inputs and values it shares with the external spline are in Spline. Its hub gets no bore
''' at first, because the spline is the bore.
''' </summary>
Public Class SplineInternal
    Inherits Spline

    ''' <summary>
    ''' The fit class of an internal spline: fundamental deviation EI = 0.
    ''' </summary>
    Public Enum FitClass
        H
    End Enum

#Region " Properties - Browsable"

    <Category("b Teeth"), Description("Outside Diameter is the rim of the ring that carries the spline; it must exceed the major diameter.")> _
    Public Property Outside_Diameter() As String
        Get
            Return Format(dblOutsideDiameter, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            If ParseLength(Value, dbl) And dbl > Diameter_Major_Maximum Then dblOutsideDiameter = dbl
        End Set
    End Property

    <Category("c Diameters"), Description("Diameter True Involute Form is the mating external major diameter plus twice the form clearance: (N+1)/P + 2cF at 30 degrees.")> _
    Public ReadOnly Property Diameter_True_Involute_Form() As Double
        Get
            Return Diameter_Pitch + 2 * dblAddendum + 2 * Form_Clearance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Minimum is the pitch diameter plus two dedendums: (N+1.35)/P flat root, (N+1.8)/P fillet root, (N+1)/P major diameter fit at 30 degrees.")> _
    Public ReadOnly Property Diameter_Major_Minimum() As Double
        Get
            If Root_and_Fit = RootAndFit.Flat_Root_Major_Diameter_Fit Then Return Diameter_Pitch + 2 * dblAddendum
            Return Diameter_Pitch + 2 * dblDedendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Maximum is the minimum plus the major diameter tolerance.")> _
    Public ReadOnly Property Diameter_Major_Maximum() As Double
        Get
            Return Diameter_Major_Minimum + Major_Diameter_Tolerance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Minimum is the pitch diameter less two addenda: (N-1)/P at 30 degrees.")> _
    Public ReadOnly Property Diameter_Minor_Minimum() As Double
        Get
            Return Diameter_Pitch - 2 * dblAddendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Maximum is the minimum plus the minor diameter tolerance.")> _
    Public ReadOnly Property Diameter_Minor_Maximum() As Double
        Get
            Return Diameter_Minor_Minimum + Minor_Diameter_Tolerance
        End Get
    End Property

    <Category("d Space Width"), Description("Space Width Basic is PI/(2P), half the circular pitch.")> _
    Public ReadOnly Property Space_Width_Basic() As Double
        Get
            Return Pitch_Circular / 2
        End Get
    End Property

    <Category("d Space Width"), Description("Space Width Effective Minimum is the basic space width plus the deviation EI.")> _
    Public ReadOnly Property Space_Width_Effective_Minimum() As Double
        Get
            Return Space_Width_Basic + Deviation
        End Get
    End Property

    <Category("d Space Width"), Description("Space Width Effective Maximum is the actual maximum less the effective variation Teff.")> _
    Public ReadOnly Property Space_Width_Effective_Maximum() As Double
        Get
            Return Space_Width_Actual_Maximum - Teff
        End Get
    End Property

    <Category("d Space Width"), Description("Space Width Actual Minimum is the effective minimum plus the effective variation Teff.")> _
    Public ReadOnly Property Space_Width_Actual_Minimum() As Double
        Get
            Return Space_Width_Effective_Minimum + Teff
        End Get
    End Property

    <Category("d Space Width"), Description("Space Width Actual Maximum is the effective minimum plus the total tolerance TG.")> _
    Public ReadOnly Property Space_Width_Actual_Maximum() As Double
        Get
            Return Space_Width_Effective_Minimum + TG
        End Get
    End Property

    <Category("e Tolerances"), Description("Spline Fit Class of the internal spline.")> _
    Public Property Spline_Fit_Class() As FitClass = FitClass.H

    <Category("e Tolerances"), Description("Ae is the lower space width deviation after DIN 5480, from its table.")> _
    Public Property Ae() As Double

    <Category("f Inspection"), Description("Measurement Between Pins, actual maximum.")> _
    Public Property Measurement_Between_Pins_Act_Max() As Double

    <Category("f Inspection"), Description("Measurement Between Pins, actual minimum.")> _
    Public Property Measurement_Between_Pins_Act_Min() As Double

    <Category("f Inspection"), Description("Measurement Between Pins, effective minimum.")> _
    Public Property Measurement_Between_Pins_Eff_Min() As Double

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property dblOutsideDiameter() As Double = 1.25

    ''' <summary>
    ''' The hole (minor) diameter the part is bored to, Diameter_Minor_Minimum.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblMinorDiameter() As Double
        Get
            Return Diameter_Minor_Minimum
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the stored lengths by f when the units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        MyBase.ScaleLengths(f)
        dblOutsideDiameter *= f : Ae *= f
        Measurement_Between_Pins_Act_Max *= f : Measurement_Between_Pins_Act_Min *= f : Measurement_Between_Pins_Eff_Min *= f
    End Sub

    ''' <summary>
    ''' The splined ring: a ring blank from the minor diameter to the outside diameter, one
    ''' internal involute tooth space cut from the minor to the major diameter at the minimum
    ''' effective space width, patterned round the teeth, and the hub. As a gear's bore only
    ''' SketchExtrudeTooth, Pattern and AuxiliarySketch are used.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Return SplinePart(myAP, Diameter_Minor_Minimum, dblOutsideDiameter, Space_Width_Effective_Minimum, Diameter_Minor_Minimum, Diameter_Major_Minimum, True)
    End Function

End Class
