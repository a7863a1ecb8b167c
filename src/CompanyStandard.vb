' Holds one numbered company gear standard (addendum, clearance and fillet coefficients, an
' additional clearance and a normal pressure angle) and keeps it in step with a per-index SOAP
' file under the user's roaming application data folder. The browsable String properties parse and
' range-check text entered in a property grid, store the result in hidden Double properties, and
' save the whole object at once through WriteCoefficients. ReadCoefficients loads the saved file
' back into the current instance and creates it from the current values first if it is missing.
' Set intIndex before reading or writing, because it selects which file is used.
Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization

<Serializable()> Public Class CompanyStandard

#Region " Properties - Browsable"

    <System.ComponentModel.CategoryAttribute("a Standard"), _
     System.ComponentModel.DescriptionAttribute("")> _
     Public ReadOnly Property Standard() As String
        Get
            ' The index is shown in the heading, so index 1 reads "Company Standard 1" and matches
            ' the file CompanyStandard1.xml.
            Return "Company Standard " & intIndex.ToString
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("a Standard"), _
 System.ComponentModel.DescriptionAttribute("Addendum Coefficient is a constant that is divided by the diametral pitch to determine the length of the addendum before any modification.")> _
 Public Property Coefficient_Addendum() As String
        Get
            ' Five decimals are always shown, so a stored 1.25 reads back as "1.25000".
            Return Format(dblAddendumCoefficient, "0.00000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            ' ExtractSimpleValue is called with 6 and reports through blnValue whether the text
            ' parsed. If the text does not parse, nothing is stored and the getter keeps showing
            ' the old value.
            Default1.ExtractSimpleValue(Value, dbl, 6, blnValue)

            If blnValue Then
                ' Only values strictly between 0 and 2 are kept. For example, 1 is stored and
                ' saved, while 0 or 2 is silently dropped without any message.
                If (dbl > 0 And dbl < 2) Then
                    dblAddendumCoefficient = dbl
                    ' Each accepted edit rewrites the whole file at once, so every coefficient is
                    ' saved, not only the one that changed.
                    WriteCoefficients()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("a Standard"), _
        System.ComponentModel.DescriptionAttribute("Clearance Coefficient is a constant that is divided by the diametral pitch to determine the clearance in the root of the gear tooth. ")> _
        Public Property Coefficient_Clearance() As String
        Get
            Return Format(dblClearanceCoefficient, "0.00000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 6, blnValue)

            If blnValue Then
                ' Unlike the addendum, both ends are allowed here, so 0 and 1 are both accepted.
                If (dbl >= 0 And dbl <= 1) Then
                    dblClearanceCoefficient = dbl
                    WriteCoefficients()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("a Standard"), _
 System.ComponentModel.DescriptionAttribute("Clearance Addition is a value added to fine pitch gearing (AGMA). ")> _
Public Property Coefficient_Clearance_Additional() As String
        Get
            Return Format(dblClearanceAdditional, "0.0000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 6, blnValue)

            ' This value has no range check, so any parsed number, including a negative one, is
            ' stored and saved.
            If blnValue Then
                dblClearanceAdditional = dbl
                WriteCoefficients()
            End If
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("a Standard"), _
 System.ComponentModel.DescriptionAttribute("Fillet Coefficient is a constant that is divided by the diametral pitch to determine the radius of the hob tip that creates gear tooth root.")> _
Public Property Coefficient_Fillet() As String
        Get
            Return Format(dblFilletCoefficient, "0.00000")
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            Default1.ExtractSimpleValue(Value, dbl, 6, blnValue)

            If blnValue Then
                ' Zero is rejected but 1 is accepted, so the range is open at 0 and closed at 1.
                If (dbl > 0 And dbl <= 1) Then
                    dblFilletCoefficient = dbl
                    WriteCoefficients()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("f Pressure Angles"), _
     System.ComponentModel.DescriptionAttribute("Pressure Angle, Normal is the angle of the tooth at the pitch diameter normal to the cutter.")> _
     Public Property Pressure_Angle_Normal() As String
        Get
            ' The angle-unit text is appended to the format pattern so that it follows the
            ' four-decimal number.
            Return Format(dblPressureAngle, "0.0000" & Default1.Angle_Units)
        End Get
        Set(ByVal Value As String)
            Dim dbl As Double
            Dim blnValue As Boolean
            ' Degree text is parsed with 4 rather than 6. Any parsed angle is kept, because no
            ' range is applied.
            Default1.ExtractDegreeValue(Value, dbl, 4, blnValue)

            If blnValue Then
                dblPressureAngle = dbl
                WriteCoefficients()
            End If
        End Set
    End Property

#End Region

#Region "Properties Hidden"

    ''' <summary>
    ''' The hidden Doubles are hidden from the grid but still serialized through their m_ fields.
    ''' These starting values are what a fresh instance writes when no file exists yet.
    ''' </summary>
    Private m_dblPressureAngle As Double = 20
    <System.ComponentModel.Browsable(False)> _
    Public Property dblPressureAngle() As Double
        Get
            Return m_dblPressureAngle
        End Get
        Set(ByVal Value As Double)
            m_dblPressureAngle = Value
        End Set
    End Property

    Private m_dblAddendumCoefficient As Double = 0.1
    <System.ComponentModel.Browsable(False)> _
    Public Property dblAddendumCoefficient() As Double
        Get
            Return m_dblAddendumCoefficient
        End Get
        Set(ByVal Value As Double)
            m_dblAddendumCoefficient = Value
        End Set
    End Property

    Private m_dblClearanceCoefficient As Double = 0.1
    <System.ComponentModel.Browsable(False)> _
    Public Property dblClearanceCoefficient() As Double
        Get
            Return m_dblClearanceCoefficient
        End Get
        Set(ByVal Value As Double)
            m_dblClearanceCoefficient = Value
        End Set
    End Property

    Private m_dblFilletCoefficient As Double = 0.1
    <System.ComponentModel.Browsable(False)> _
    Public Property dblFilletCoefficient() As Double
        Get
            Return m_dblFilletCoefficient
        End Get
        Set(ByVal Value As Double)
            m_dblFilletCoefficient = Value
        End Set
    End Property

    Private m_dblClearanceAdditional As Double = 0.0
    <System.ComponentModel.Browsable(False)> _
    Public Property dblClearanceAdditional() As Double
        Get
            Return m_dblClearanceAdditional
        End Get
        Set(ByVal Value As Double)
            m_dblClearanceAdditional = Value
        End Set
    End Property

    ''' <summary>
    ''' The index is not written to the file, so the saved data does not record which slot it came
    ''' from. ReadCoefficients also never copies it from the loaded copy.
    ''' </summary>
    <System.NonSerialized()> _
    Private m_intIndex As Short = 1
    <System.ComponentModel.Browsable(False)> _
    Public Property intIndex() As Short
        Get
            Return m_intIndex
        End Get
        Set(ByVal value As Short)
            m_intIndex = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
Public ReadOnly Property strFileNameLocation() As String
        Get
            ' The folder for the roaming current user 
            Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Oblavio, Inc\GearTeq"

            ' Create the folder if it does not exist
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)

            ' The folder is created if needed each time the path is built, so reading or writing
            ' never fails for a missing folder.
            Return folder & "\" & "CompanyStandard" & intIndex.ToString & ".xml"

        End Get
    End Property

#End Region

    ''' <summary>
    ''' On a failed load the current values are kept unchanged. If the file cannot be read or
    ''' parsed, the method returns without any message.
    ''' </summary>
    Public Sub ReadCoefficients()

        Dim Formatter As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
        Dim SavedStandard As New CompanyStandard
        Dim Stream As FileStream = Nothing

        ' A missing file is first created from the values this instance holds now, so on first use
        ' the read just reloads those values.
        If Not Formulas.DetermineIfFileExists(strFileNameLocation) Then
            WriteCoefficients()
        End If

        ' The path is checked again because WriteCoefficients reports errors in its own message
        ' box instead of throwing. If it failed, the file may still be absent.
        If Formulas.DetermineIfFileExists(strFileNameLocation) Then
            Stream = New FileStream(strFileNameLocation, FileMode.Open)
        Else
            MessageBox.Show("The company standard file could not be located.", "GearTeqSE", MessageBoxButtons.OK, _
                MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, _
                MessageBoxOptions.DefaultDesktopOnly)
            If Stream IsNot Nothing Then Stream.Close()
            Exit Sub
        End If

        Try
            ' A corrupt or incompatible file ends up here. The stream is closed on this path as
            ' well as on the success path below.
            SavedStandard = DirectCast(Formatter.Deserialize(Stream), CompanyStandard)
        Catch ex As Exception
            If Stream IsNot Nothing Then Stream.Close()
            Exit Sub
        End Try

        Stream.Close()

        ' Only the five coefficient values are copied into this instance. The loaded object itself
        ' is then thrown away.
        dblAddendumCoefficient = SavedStandard.dblAddendumCoefficient
        dblClearanceCoefficient = SavedStandard.dblClearanceCoefficient
        dblClearanceAdditional = SavedStandard.dblClearanceAdditional
        dblFilletCoefficient = SavedStandard.dblFilletCoefficient
        dblPressureAngle = SavedStandard.dblPressureAngle

    End Sub

    ''' <summary>
    ''' The SOAP formatter stores every serializable field of this instance and leaves out the index
    ''' field.
    ''' </summary>
    Public Sub WriteCoefficients()

        Dim Formatter As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
        Dim strFileName As String = strFileNameLocation

        If Not Me Is Nothing Then
            Try
                ' FileMode.Create replaces any existing file with the same name. The Using block
                ' closes the stream even if serialization throws.
                Using Stream As New FileStream(strFileName, FileMode.Create)
                    Formatter.Serialize(Stream, Me)
                End Using
            Catch ex As Exception
                ' Failures are shown to the user instead of being raised, so callers cannot tell
                ' whether the save succeeded.
                MessageBox.Show(ex.Message, "GearTeqSE")
            End Try
        End If

    End Sub

End Class
