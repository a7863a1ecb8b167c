Imports System.ComponentModel

''' <summary>
''' An external involute spline (a splined shaft) of fractional pitch P/Ps after ANSI B92.1, or
''' the module-based ISO 4156 / JIS B 1603 form of it. The pitch, base, major, minor and form
''' diameters follow from the teeth, the pitch pair, the pressure angle and the root; tolerance
''' and inspection values from the standard's tables are entered in the grid. The inputs and
''' values it shares with the internal spline are in Spline.
''' </summary>
Public Class SplineExternal
    Inherits Spline

    ''' <summary>
    ''' The fit classes of an external spline (fundamental deviation es) against an H internal.
    ''' </summary>
    Public Enum FitClass
        d
        e
        f
        h
        js
        k
    End Enum

    ''' <summary>
    ''' Creates a 12 tooth 16/32 spline with a hub bore of the options' default bore size.
    ''' </summary>
    Public Sub New()
        Hub_and_Bore.dblBore = DefaultBore()
    End Sub

#Region " Properties - Browsable"

    <Category("c Diameters"), Description("Diameter True Involute Form is the mating internal minor diameter less twice the form clearance: (N-1)/P - 2cF at 30 degrees.")> _
    Public ReadOnly Property Diameter_True_Involute_Form() As Double
        Get
            Return Diameter_Pitch - 2 * dblAddendum - 2 * Form_Clearance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Maximum is the pitch diameter plus two addenda: (N+1)/P at 30 degrees.")> _
    Public ReadOnly Property Diameter_Major_Maximum() As Double
        Get
            Return Diameter_Pitch + 2 * dblAddendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Major Minimum is the maximum less the major diameter tolerance.")> _
    Public ReadOnly Property Diameter_Major_Minimum() As Double
        Get
            Return Diameter_Major_Maximum - Major_Diameter_Tolerance
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Maximum is the pitch diameter less two dedendums: (N-1.35)/P flat root, (N-1.8)/P fillet root at 30 degrees.")> _
    Public ReadOnly Property Diameter_Minor_Maximum() As Double
        Get
            Return Diameter_Pitch - 2 * dblDedendum
        End Get
    End Property

    <Category("c Diameters"), Description("Diameter Minor Minimum is the maximum less the minor diameter tolerance.")> _
    Public ReadOnly Property Diameter_Minor_Minimum() As Double
        Get
            Return Diameter_Minor_Maximum - Minor_Diameter_Tolerance
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Basic is PI/(2P), half the circular pitch.")> _
    Public ReadOnly Property Tooth_Thickness_Basic() As Double
        Get
            Return Pitch_Circular / 2
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Effective Maximum is the basic thickness less the deviation es.")> _
    Public ReadOnly Property Tooth_Thickness_Effective_Maximum() As Double
        Get
            Return Tooth_Thickness_Basic - Deviation
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Effective Minimum is the actual minimum plus the effective variation Teff.")> _
    Public ReadOnly Property Tooth_Thickness_Effective_Minimum() As Double
        Get
            Return Tooth_Thickness_Actual_Minimum + Teff
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Actual Maximum is the effective maximum less the effective variation Teff.")> _
    Public ReadOnly Property Tooth_Thickness_Actual_Maximum() As Double
        Get
            Return Tooth_Thickness_Effective_Maximum - Teff
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Tooth Thickness Actual Minimum is the effective maximum less the total tolerance TG.")> _
    Public ReadOnly Property Tooth_Thickness_Actual_Minimum() As Double
        Get
            Return Tooth_Thickness_Effective_Maximum - TG
        End Get
    End Property

    <Category("d Tooth Thickness"), Description("Clearance Effective Minimum against an H internal spline (EI = 0) is the deviation es.")> _
    Public ReadOnly Property Clearance_Effective_Minimum() As Double
        Get
            Return Deviation
        End Get
    End Property

    <Category("e Tolerances"), Description("Spline Fit Class is the fundamental deviation letter of the external spline.")> _
    Public Property Spline_Fit_Class() As FitClass = FitClass.h

    <Category("e Tolerances"), Description("As is the upper tooth thickness deviation after DIN 5480, from its table.")> _
    Public Property As_() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, actual maximum.")> _
    Public Property Measurement_Over_Pins_Act_Max() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, actual minimum.")> _
    Public Property Measurement_Over_Pins_Act_Min() As Double

    <Category("f Inspection"), Description("Measurement Over Pins, effective maximum.")> _
    Public Property Measurement_Over_Pins_Eff_Max() As Double

#End Region

#Region "Properties Hidden"

    ''' <summary>
    ''' The root (minor) diameter the part is cut to, Diameter_Minor_Maximum.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property dblMinorDiameter() As Double
        Get
            Return Diameter_Minor_Maximum
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Multiplies the stored lengths by f when the units switch.
    ''' </summary>
    Protected Overrides Sub ScaleLengths(ByVal f As Double)
        MyBase.ScaleLengths(f)
        As_ *= f : Measurement_Over_Pins_Act_Max *= f : Measurement_Over_Pins_Act_Min *= f : Measurement_Over_Pins_Eff_Max *= f
    End Sub

    ''' <summary>
    ''' The splined shaft: a round blank to the major diameter, one involute tooth space cut from
    ''' the minor to the major diameter at the maximum effective tooth thickness, patterned round
    ''' the teeth, and the hub and bore.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
        Return SplinePart(myAP, 0, Diameter_Major_Maximum, Pitch_Circular - Tooth_Thickness_Effective_Maximum, Diameter_Minor_Maximum, Diameter_Major_Maximum, False)
    End Function

End Class
