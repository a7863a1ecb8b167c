Imports System.ComponentModel

''' <summary>
''' The program's settings, edited in the property grid: CAD templates, involute precision,
''' decimals, annotation case, units and the default bore of new components.
''' </summary>
Public Class Options

    ''' <summary>
    ''' The four precision levels run from finest to coarsest; Involute_Precision starts at Medium.
    ''' </summary>
    Public Enum InvolutePrecision
        Very_High
        High
        Medium
        Low
    End Enum

    ''' <summary>
    ''' Normal shows four decimals, Fine six and Coarse two.
    ''' </summary>
    Public Enum enmDecimalPlaces
        Normal
        Fine
        Coarse
    End Enum

    ''' <summary>
    ''' The figure of a planet system's assembly note. None is no planet system.
    ''' </summary>
    Public Enum PlanetMode
        ''' <summary>
        ''' The values are set explicitly and skip from 2 to 30, so code that reads a mode as a
        ''' number gets 30 for Figure_30, not 3.
        ''' </summary>
        None = 0
        Figure_1 = 1
        Figure_2 = 2
        Figure_30 = 30
    End Enum

    ''' <summary>
    ''' Units and the read-only inch and LengthUnits all work from this field, and it starts in
    ''' inches.
    ''' </summary>
    Private m_Units As ciUnits = ciUnits.Inches

#Region " Properties - Browsable"

    <Category("a CAD"), Description("Template File for Component is the CAD template that a new part starts from.")> _
    Public Property Template_File_for_Component() As String
        Get
            Return strTemplateFilePart
        End Get
        Set(ByVal Value As String)
            strTemplateFilePart = Value
        End Set
    End Property

    <Category("a CAD"), Description("Template File for Assembly is the CAD template that a new assembly starts from.")> _
    Public Property Template_File_for_Assembly() As String
        Get
            Return strTemplateFileAssembly
        End Get
        Set(ByVal Value As String)
            strTemplateFileAssembly = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented with a Medium default, so a new Options object starts at that precision.
    ''' </summary>
    <Category("b Sketch"), Description("Involute Precision sets how many points describe each involute flank.")> _
    Public Property Involute_Precision() As InvolutePrecision = InvolutePrecision.Medium

    <Category("b Sketch"), Description("Constrain Involute Sketch fixes the involute splines in the CAD sketch.")> _
    Public Property Constrain_Involute_Sketch() As Boolean

    <Category("c Display"), Description("Decimal Places sets how many decimals the values show.")> _
    Public Property Decimal_Places() As enmDecimalPlaces = enmDecimalPlaces.Normal

    <Category("c Display"), Description("Display Annotations in Upper Case writes drawing annotations in capitals.")> _
    Public Property Display_Annotations_in_Upper_Case() As Boolean

    <Category("d Units"), Description("Units are the length units of the default bore size.")> _
    Public Property Units() As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal Value As ciUnits)
            ' The units change and the rescale happen only when the value actually differs, so
            ' choosing the current units again leaves the stored lengths alone.
            If Value <> m_Units Then
                ' The field is updated before SwitchPartScale runs, so Me already reports the new
                ' units when it is passed.
                m_Units = Value
                Default1.SwitchPartScale(Me)
            End If
        End Set
    End Property

    <Category("d Units"), Description("Default Bore Size is the bore that a new component gets.")> _
    Public Property Default_Bore_Size() As String
        Get
            ' The format joins the decimals pattern with the unit text, so 0.5 shown with Normal
            ' decimals in inches reads "0.5000in".
            Return Format(dblDefaultBoreSize, strDecimals & LengthUnits)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            ' The entry is parsed to four decimals in the current LengthUnits, and blnValue
            ' reports whether a number was found.
            Default1.ExtractLinearValue(Value, dbl, 4, LengthUnits, blnValue)
            ' Unparsed or negative input is dropped, so the grid shows the previous bore again.
            If blnValue And dbl >= 0 Then dblDefaultBoreSize = dbl
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    <Browsable(False)> Public Property strTemplateFilePart() As String = ""
    <Browsable(False)> Public Property strTemplateFileAssembly() As String = ""
    ''' <summary>
    ''' The 0.5 default is taken in whatever units m_Units holds; it changes only through
    ''' Default_Bore_Size or a units switch.
    ''' </summary>
    <Browsable(False)> Public Property dblDefaultBoreSize() As Double = 0.5

    <Browsable(False)> Public ReadOnly Property inch() As Integer
        Get
            ' Returns the numeric value of the ciUnits enum as an Integer.
            Return m_Units
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LengthUnits() As String
        Get
            ' Only Inches gives "in"; every other unit falls through to "mm".
            If m_Units = ciUnits.Inches Then Return "in"
            Return "mm"
        End Get
    End Property

    ''' <summary>
    ''' The number format that Decimal_Places gives, which the components' values follow.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property strDecimals() As String
        Get
            Select Case Decimal_Places
                Case enmDecimalPlaces.Fine
                    Return "0.000000"
                Case enmDecimalPlaces.Coarse
                    Return "0.00"
                ' Normal and any value outside the enum both land here and get four decimals.
                Case Else
                    Return "0.0000"
            End Select
        End Get
    End Property

#End Region

End Class
