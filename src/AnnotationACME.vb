Imports System.ComponentModel

''' <summary>
''' The annotation selector of an ACME screw set: one check box per custom property that
''' ProcessCustomProperty writes on its part (the property name is the custom name with
''' underscores for spaces). CreateAnnotationString lists the checked names for
''' InsertAnnotations.
''' </summary>
Public Class AnnotationACME

    ''' <summary>
    ''' The custom property names in the order ProcessCustomProperty writes them.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = {"ProductType", "Units", "ACME Standard", "ACME Class", _
        "Coefficient Addendum", "Hand Direction", "Pitch", "Number of Starts", "Length Screw", _
        "Pitch Diameter", "Screw Outside Diameter", "Basic Thread Height", "Basic Thread Thickness", _
        "Nut Inside Diameter", "Length Nut", "Diameter Nut Blank", "Angle of Thread", _
        "Allowance on Pitch Diameter", "Allowance on Minor Diameter", "Allowance on Major Diameter", _
        "Addendum", "Dedendum", "Basic Tooth Height", "Major Diameter Max Ext", "Major Diameter Min Ext", _
        "Pitch Diameter Max Ext", "Pitch Diameter Min Ext", "Minor Diameter Max Ext", _
        "Minor Diameter Min Ext", "Major Diameter Min Int", "Major Diameter Max Int", _
        "Pitch Diameter Min Int", "Pitch Diameter Max Int", "Minor Diameter Min Int", _
        "Minor Diameter Max Int"}

#Region " Properties - Browsable"

    ''' <summary>
    ''' Each switch starts False, so a new selector lists nothing until boxes are checked. The 35
    ''' switches are declared in the same order as the 35 entries of strNames, and each one's name
    ''' and category match the property it reports on ACMEScrewThreadSet.
    ''' </summary>
    <Category("a General"), Description("Show ProductType in the annotation.")> Public Property ProductType() As Boolean
    <Category("a General"), Description("Show Units in the annotation.")> Public Property Units() As Boolean
    <Category("a General"), Description("Show ACME Standard in the annotation.")> Public Property ACME_Standard() As Boolean
    ''' <summary>
    ''' ACME_Class decides the pitch diameter allowance on the set, so showing it next to
    ''' Allowance_on_Pitch_Diameter lets a reader trace that value.
    ''' </summary>
    <Category("a General"), Description("Show ACME Class in the annotation.")> Public Property ACME_Class() As Boolean
    <Category("b Thread"), Description("Show Coefficient Addendum in the annotation.")> Public Property Coefficient_Addendum() As Boolean
    <Category("b Thread"), Description("Show Hand Direction in the annotation.")> Public Property Hand_Direction() As Boolean
    ''' <summary>
    ''' On the set, Pitch and Number_of_Starts together give the lead of the thread helix; no name
    ''' in strNames stands for the lead itself.
    ''' </summary>
    <Category("b Thread"), Description("Show Pitch in the annotation.")> Public Property Pitch() As Boolean
    <Category("b Thread"), Description("Show Number of Starts in the annotation.")> Public Property Number_of_Starts() As Boolean
    ''' <summary>
    ''' Length_Screw sits among the thread switches to keep the strNames order. Its "f Parts"
    ''' category puts it with the other part lengths in a categorized property grid, which sorts
    ''' categories alphabetically, so the letter prefixes set the group order.
    ''' </summary>
    <Category("f Parts"), Description("Show Length Screw in the annotation.")> Public Property Length_Screw() As Boolean
    ''' <summary>
    ''' This is the basic pitch diameter of the set, apart from the four pitch diameter limit
    ''' switches further down.
    ''' </summary>
    <Category("b Thread"), Description("Show Pitch Diameter in the annotation.")> Public Property Pitch_Diameter() As Boolean
    <Category("b Thread"), Description("Show Screw Outside Diameter in the annotation.")> Public Property Screw_Outside_Diameter() As Boolean
    <Category("b Thread"), Description("Show Basic Thread Height in the annotation.")> Public Property Basic_Thread_Height() As Boolean
    <Category("b Thread"), Description("Show Basic Thread Thickness in the annotation.")> Public Property Basic_Thread_Thickness() As Boolean
    ''' <summary>
    ''' The set computes Nut_Inside_Diameter as Minor_Diameter_Min_Int, so with both switches on,
    ''' the same value appears under two names.
    ''' </summary>
    <Category("e Nut Limits"), Description("Show Nut Inside Diameter in the annotation.")> Public Property Nut_Inside_Diameter() As Boolean
    <Category("f Parts"), Description("Show Length Nut in the annotation.")> Public Property Length_Nut() As Boolean
    <Category("f Parts"), Description("Show Diameter Nut Blank in the annotation.")> Public Property Diameter_Nut_Blank() As Boolean
    <Category("b Thread"), Description("Show Angle of Thread in the annotation.")> Public Property Angle_of_Thread() As Boolean
    <Category("c Allowances"), Description("Show Allowance on Pitch Diameter in the annotation.")> Public Property Allowance_on_Pitch_Diameter() As Boolean
    <Category("c Allowances"), Description("Show Allowance on Minor Diameter in the annotation.")> Public Property Allowance_on_Minor_Diameter() As Boolean
    <Category("c Allowances"), Description("Show Allowance on Major Diameter in the annotation.")> Public Property Allowance_on_Major_Diameter() As Boolean
    <Category("b Thread"), Description("Show Addendum in the annotation.")> Public Property Addendum() As Boolean
    <Category("b Thread"), Description("Show Dedendum in the annotation.")> Public Property Dedendum() As Boolean
    <Category("b Thread"), Description("Show Basic Tooth Height in the annotation.")> Public Property Basic_Tooth_Height() As Boolean
    ''' <summary>
    ''' The twelve limit switches carry the Ext suffix for the screw and Int for the nut, matching
    ''' the set's limit properties, with min and max in the order strNames lists them.
    ''' </summary>
    <Category("d Screw Limits"), Description("Show Major Diameter Max Ext in the annotation.")> Public Property Major_Diameter_Max_Ext() As Boolean
    <Category("d Screw Limits"), Description("Show Major Diameter Min Ext in the annotation.")> Public Property Major_Diameter_Min_Ext() As Boolean
    <Category("d Screw Limits"), Description("Show Pitch Diameter Max Ext in the annotation.")> Public Property Pitch_Diameter_Max_Ext() As Boolean
    <Category("d Screw Limits"), Description("Show Pitch Diameter Min Ext in the annotation.")> Public Property Pitch_Diameter_Min_Ext() As Boolean
    <Category("d Screw Limits"), Description("Show Minor Diameter Max Ext in the annotation.")> Public Property Minor_Diameter_Max_Ext() As Boolean
    <Category("d Screw Limits"), Description("Show Minor Diameter Min Ext in the annotation.")> Public Property Minor_Diameter_Min_Ext() As Boolean
    <Category("e Nut Limits"), Description("Show Major Diameter Min Int in the annotation.")> Public Property Major_Diameter_Min_Int() As Boolean
    <Category("e Nut Limits"), Description("Show Major Diameter Max Int in the annotation.")> Public Property Major_Diameter_Max_Int() As Boolean
    <Category("e Nut Limits"), Description("Show Pitch Diameter Min Int in the annotation.")> Public Property Pitch_Diameter_Min_Int() As Boolean
    <Category("e Nut Limits"), Description("Show Pitch Diameter Max Int in the annotation.")> Public Property Pitch_Diameter_Max_Int() As Boolean
    <Category("e Nut Limits"), Description("Show Minor Diameter Min Int in the annotation.")> Public Property Minor_Diameter_Min_Int() As Boolean
    <Category("e Nut Limits"), Description("Show Minor Diameter Max Int in the annotation.")> Public Property Minor_Diameter_Max_Int() As Boolean

#End Region

    ''' <summary>
    ''' Appends the name of every checked property, in double quotes, to strInput and returns
    ''' it, e.g. "Number of Teeth""Pitch Diameter".
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        ' The names come from strNames and the switches from this object, and both are handed to
        ' AppendChecked, so a new custom property needs a Boolean property here and an entry in
        ' strNames with the same words. strInput is passed on ByRef, so the caller's string can be
        ' changed as well.
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
