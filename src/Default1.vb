' Holds the program's shared state and the helpers that use it: the global interface,
' registration, assembly, options and edit form objects, unit constants, and routines for parsing
' numbers typed by the user. ExtractLinearValue is the main parser; when it finds an arithmetic
' operator it hands the text to SimpleMathAdd, which splits it and calls ExtractLinearValue on
' each side, so expressions are evaluated recursively. Plain values have their decimal separator
' adjusted, are converted from the typed unit into the caller's unit, and are written back
' formatted. ConvertFile passes file text through ConvertCI to rewrite older namespace paths.
' Other helpers rescale values between inch and millimetre and classify the property grid
' selection.
Imports System.IO
Imports GearTeqSE.AssyPosition
Module Default1

    Public myYGI As New YourGearInterface
    Public objRegistration As New Registration
    Public colGears As New Collection
    Public objAssemblyGearTeq As New AssemblyGTQ
    Public strPartExtension As String = ".par"
    Public strAssemblyExtension As String = ".asm"
    Public AddingNewComponent As Boolean = False
    Public CreatingNewComponent As Boolean = False
    Public objCadAssy As Object 'AssyPosition
    Public Const strGearTeq As String = "GearTeqSE"
    Public objBaseModel As SolidEdgePart.Model
    Public objActiveComponent As Object 'GearTeqSE.Spur And GearTeqSE.WormGearSet And GearTeqSE.BeltPulley And GearTeqSE.Bevel And GearTeqSE.SplineExternal And GearTeqSE.SplineInternal And GearTeqSE.PlanetCarrier And GearTeqSE.ACMEScrewThreadSet
    Public objActivePosition As AssyPosition
    Public objAddGearBelt As frmAddGearBelt
    Public objOptions As New Options
    Public objEditComp As New frmCadEditModels
    ''' <summary>
    ''' Millimetres per inch; ExtractLinearValue and SwitchPartScale use it for inch conversions,
    ''' e.g. 1 in becomes 25.4 mm.
    ''' </summary>
    Public Const m254 As Double = 25.4
    ''' <summary>
    ''' Metres per inch, used when the target or source unit is metres, e.g. 2 in * 0.0254 = 0.0508
    ''' m.
    ''' </summary>
    Public Const m0254 As Double = 0.0254
    Public Weight_Units As String = "gram"
    Public Spring_Units As String = "gram/mm"
    Public Velocity_Units As String = "mm/sec"
    Public Angle_Units As String = "deg"
    Public um As String = Convert.ToChar(181) + "m"
    ''' <summary>
    ''' Multiplying degrees by this gives radians, e.g. 90 * Degree = PI / 2.
    ''' </summary>
    Public Const Degree As Double = Math.PI / 180
    Public Const PI2 As Double = 2 * Math.PI
    Public Const intAlpha As Integer = 120
    Public blnMouseDownSmoothing As Boolean
    Public blnDoNotRecalculate As Boolean = False

    ''' <summary>
    ''' Copies one standard's tooth-form coefficients onto the given spur gear; intIndex must be set
    ''' before ReadCoefficients so the right standard is loaded.
    ''' </summary>
    Public Sub AssignCoefficients(ByVal objSpur As Spur, ByVal Index As Short)
        Dim objStandard As New CompanyStandard
        objStandard.intIndex = Index
        objStandard.ReadCoefficients()
        objSpur.dblAddendumCoef = objStandard.dblAddendumCoefficient
        objSpur.dblClearanceCoef = objStandard.dblClearanceCoefficient
        objSpur.dblClearanceAdditional = objStandard.dblClearanceAdditional
        objSpur.dblFilletCoef = objStandard.dblFilletCoefficient
        objSpur.dblPressureAngle = objStandard.dblPressureAngle
    End Sub

    ''' <summary>
    ''' Searches the assembly positions in collection order and returns the first bevel whose parent
    ''' position also holds a bevel: the child goes in objBevel01 and the parent in objBevel02. If
    ''' no such pair exists, both are set to Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Sub GetBevelGearSet(ByRef objBevel01 As Bevel, ByRef objBevel02 As Bevel)
        Dim Pos As AssyPosition
        Dim PPos As AssyPosition

        For Each Pos In objAssemblyGearTeq.colAssyPositions
            If TypeOf Pos.objComponent Is Bevel Then
                PPos = Pos.objParentAssyPosition
                If PPos IsNot Nothing Then
                    If TypeOf PPos.objComponent Is Bevel Then
                        objBevel01 = Pos.objComponent
                        objBevel02 = PPos.objComponent
                        Exit Sub
                    End If
                End If
            End If
        Next
        objBevel01 = Nothing
        objBevel02 = Nothing

    End Sub

    ''' <summary>
    ''' Returns True if the text holds any of three legacy markers. strOUT is always set: the null
    ''' sort-version element is removed and both older namespace paths are rewritten to the
    ''' GearTeqSE path. Text with no markers comes back unchanged with False.
    ''' </summary>
    Public Function ConvertCI(ByVal strIN As String, ByRef strOUT As String) As Boolean

        Dim myFixed As Boolean = False

        ' The element is built with Chr(34) so the quote characters around 1 match the XML
        ' attribute exactly.
        If InStr(strIN, "<m_SortVersion xsi:null=" & Chr(34) & "1" & Chr(34) & "/>") <> 0 Then
            myFixed = True
        End If
        If InStr(strIN, "/nsassem/GearTeq/GearTeq%") <> 0 Then
            myFixed = True
        End If
        If InStr(strIN, "/nsassem/GearTeqAI/GearTeqAI%") <> 0 Then
            myFixed = True
        End If

        strIN = strIN.Replace("<m_SortVersion xsi:null=" & Chr(34) & "1" & Chr(34) & "/>", "")
        strOUT = strIN.Replace("/nsassem/GearTeq/GearTeq%", "/nsassem/GearTeqSE/GearTeqSE%")
        strOUT = strOUT.Replace("/nsassem/GearTeqAI/GearTeqAI%", "/nsassem/GearTeqSE/GearTeqSE%")

        Return myFixed

    End Function

    ''' <summary>
    ''' Rewrites a file in place only when ConvertCI reports a change, so files that need no
    ''' conversion are not touched. If the file cannot be opened, the sub returns without reporting
    ''' anything.
    ''' </summary>
    Public Sub ConvertFile(ByVal myFile As String)

        Dim myReader As StreamReader = Nothing
        Dim myWriter As StreamWriter = Nothing
        Dim strIN As String
        Dim strOUT As String
        Dim myError As Exception
        Dim myConverted As Boolean

        Try
            myReader = My.Computer.FileSystem.OpenTextFileReader(myFile)
        Catch myError
            If myReader IsNot Nothing Then myReader.Close()
            Exit Sub
        End Try

        ' The whole file is read and the reader is closed before the writer opens the same path;
        ' the writer would fail or clash if the reader were still open.
        strIN = myReader.ReadToEnd
        myReader.Close()

        myConverted = ConvertCI(strIN, strOUT)
        If myConverted = True Then
            ' Append is False, so the converted text replaces the file's contents rather than
            ' being added to them.
            myWriter = My.Computer.FileSystem.OpenTextFileWriter(myFile, False)
            myWriter.Write(strOUT)
            myWriter.Close()
        End If

    End Sub

    ''' <summary>
    ''' Pass reports whether the text was numeric. On success ExtractedValue holds the number and
    ''' StringInOut is rewritten with exactly Places decimals, e.g. "-,5" with Places 2 becomes
    ''' "-0,5", then -0.5, then "-0.50" (or "-0,50" under a comma culture).
    ''' </summary>
    Public Sub ExtractSimpleValue(ByRef StringInOut As String, ByRef ExtractedValue As Double, ByVal Places As Short, ByRef Pass As Boolean)

        ' This function extracts simple doubles (float)values from a string or number.
        ' The format DOES NOT include units.

        Dim i As Integer
        Dim myCI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim strDigit As String = myCI.NumberFormat.NumberDecimalSeparator
        Dim strFormat As String = "###0."

        ' Builds a format like "###0.000" for Places = 3; with Places = 0 the format ends in a
        ' bare point.
        For i = 1 To Places
            strFormat = strFormat & "0"
        Next

        'Handle a special case: dblStringInOut is a negative decimal number without '0' in front of the decimal symbol

        If Left(StringInOut, 2) = "-," Then StringInOut = "-0," & Right(StringInOut, Len(StringInOut) - 2) ' E.g. -,20 inch -> -0,20 inch
        If Left(StringInOut, 2) = "-." Then StringInOut = "-0." & Right(StringInOut, Len(StringInOut) - 2) ' E.g. -.20 inch -> -0.20 inch

        ' IsNumeric follows the current culture, but Val only reads a point as the decimal mark,
        ' so commas are turned into points before Val is called.
        If IsNumeric(StringInOut) Then
            For i = 1 To Len(StringInOut)
                If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
            Next
            ExtractedValue = Val(StringInOut)
            StringInOut = Format(ExtractedValue, strFormat)
            Pass = True
        Else
            Pass = False
        End If

    End Sub

    ''' <summary>
    ''' Accepts angles typed with or without a "d", "de" or "deg" suffix, normalises the suffix to
    ''' "deg", then parses the number in front of it. On success StringInOut becomes the formatted
    ''' value followed by "deg", e.g. "30.5d" with Places 1 becomes "30.5deg".
    ''' </summary>
    Public Sub ExtractDegreeValue(ByRef StringInOut As String, ByRef ExtractedValue As Double, ByVal Places As Short, ByRef Pass As Boolean)

        ' This function extracts angle values in degrees from a String
        ' on success it returns the ExtractedValue as a Double and
        ' the string (passed by reference) formatted in degrees

        Dim i As Integer
        Dim FirstDigitValue As String
        Dim strFormat As String = "###0."
        Dim pass2 As Boolean


        For i = 1 To Places
            strFormat = strFormat & "0"
        Next

        ' replace the metric comma by the point
        'Handle a special case: dblStringInOut is a negative decimal number without '0' in front of the decimal symbol

        StringInOut = LCase(StringInOut) 'we do not allow upper case for sizes

        ' These three checks complete a partial suffix, so "12d", "12de" and "12" all end up as
        ' "12deg".
        If Right(StringInOut, 1) = "d" Then
            StringInOut = StringInOut & "eg"
        End If
        If Right(StringInOut, 2) = "de" Then
            StringInOut = StringInOut & "g"
        End If
        If Right(StringInOut, 3) <> "deg" Then
            StringInOut = StringInOut & "deg"
        End If
        If Left(StringInOut, 2) = "-," Then StringInOut = "-0," & Right(StringInOut, Len(StringInOut) - 2) ' E.g. -,20 inch -> -0,20 inch

        ' The text must hold more than the bare suffix and the part in front of "deg" must be
        ' numeric, otherwise the sub exits without setting the outputs.
        If Len(StringInOut) > 3 Then
            If Right(StringInOut, 3) = "deg" Then
                If IsNumeric(Left(StringInOut, Len(StringInOut) - 3)) Then
                    pass2 = False
                    ' This probe conversion is guarded: if it raises, the handler at nextx sets
                    ' pass2 to True and resumes on the next line, choosing the comma-to-point
                    ' branch below.
                    On Error GoTo nextx
                    FirstDigitValue = ciVal("1000,00")
                    On Error GoTo 0

                    If pass2 = True Then
                        For i = 1 To Len(StringInOut)
                            If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
                        Next
                    Else
                        ' When the probe succeeds, points become commas under a culture whose
                        ' separator is not ".", e.g. "12.5deg" becomes "12,5deg"; ciVal later
                        ' turns the comma back into a point for Val.
                        If FirstDigitValue = ciVal("1000,00") Then
                            If DecimalSeparator() = "." Then
                            Else
                                For i = 1 To Len(StringInOut)
                                    If Mid(StringInOut, i, 1) = "." Then Mid(StringInOut, i, 1) = ","
                                Next
                            End If
                        Else
                            For i = 1 To Len(StringInOut)
                                If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
                            Next
                        End If
                    End If

                    ' ciVal reads only up to the first non-numeric character, so the "deg" suffix
                    ' is cut off here before parsing.
                    ExtractedValue = ciVal(Left(StringInOut, Len(StringInOut) - 3))
                    StringInOut = Format(ExtractedValue, strFormat) & "deg"
                    Pass = True
                Else
                    Exit Sub
                End If

            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        Exit Sub

nextx:

        pass2 = True
        Resume Next

    End Sub

    ''' <summary>
    ''' Splits StringInOut at the last occurrence of the chosen operator and parses each side as a
    ''' linear value, so ExtractLinearValue may recurse into the left side. Splitting at the last
    ''' operator makes repeated operators left-associative: "10-2-3" becomes ("10-2") - "3" = 5.
    ''' </summary>
    Public Sub SimpleMathAdd(ByRef StringInOut As String, ByRef ExtractedValue As Double, ByVal Places As Short, ByVal Length_Units As String, ByRef Pass As Boolean, ByVal MT As MathType)

        Dim strOperand1 As String
        Dim strOperand2 As String
        Dim dblOperand1 As Double
        Dim dblOperand2 As Double
        Dim intOperatorPos As Short
        Dim strFormat As String

        Select Case MT
            Case MathType.Plus
                intOperatorPos = InStrRev(StringInOut, "+")
            Case MathType.Minus
                intOperatorPos = InStrRev(StringInOut, "-")
            Case MathType.Multiply
                intOperatorPos = InStrRev(StringInOut, "*")
            Case MathType.Divide
                intOperatorPos = InStrRev(StringInOut, "/")
        End Select

        ' No operator of the requested kind means there is nothing to split, so Pass is set False.
        If intOperatorPos = 0 Then
            Pass = False
            Exit Sub
        End If

        strOperand1 = Left(StringInOut, intOperatorPos - 1)
        strOperand2 = Right(StringInOut, StringInOut.Length - intOperatorPos)
        ExtractLinearValue(strOperand1, dblOperand1, Places, Length_Units, Pass)
        ' The right operand is parsed only if the left one succeeded, so Pass reflects the first
        ' failure.
        If Pass = True Then ExtractLinearValue(strOperand2, dblOperand2, Places, Length_Units, Pass)
        If Pass = True Then

            Select Case MT
                Case MathType.Plus
                    ExtractedValue = dblOperand1 + dblOperand2
                Case MathType.Minus
                    ExtractedValue = dblOperand1 - dblOperand2
                Case MathType.Multiply
                    ExtractedValue = dblOperand1 * dblOperand2
                Case MathType.Divide
                    ExtractedValue = dblOperand1 / dblOperand2
            End Select
            strFormat = "###0."
            For i As Short = 1 To Places
                strFormat = strFormat & "0"
            Next
            ' Each operand has already been converted into Length_Units, so the result is
            ' formatted in that unit, e.g. "1in+10mm" with Length_Units "mm" and Places 2 gives
            ' 25.4 + 10 = "35.40mm".
            StringInOut = Format(ExtractedValue, strFormat & Length_Units)
        End If

    End Sub

    ''' <summary>
    ''' Formats 0.5 with the current culture and takes its second character, which is the decimal
    ''' separator, e.g. "0,5" yields ",".
    ''' </summary>
    Public Function DecimalSeparator() As String
        Return Mid(0.5, 2, 1)
    End Function

    ''' <summary>
    ''' Pass reports success; Nothing input returns with every output untouched. Length_Units is the
    ''' target unit: "mm", "cm", "m " (with a trailing space), "in" or "ft". A trailing unit on the
    ''' typed value selects the source unit.
    ''' </summary>
    Public Sub ExtractLinearValue(ByRef StringInOut As String, ByRef ExtractedValue As Double, ByVal Places As Short, ByVal Length_Units As String, ByRef Pass As Boolean)
        ' This function extracts linear values, like sizes and distances, from a String
        ' on success it returns the dblExtractedValue as a Double and
        ' the string (passed by reference) in the unit of the drawing (passed
        ' as parameter)

        Dim i As Integer
        Dim FirstDigitValue As String
        Dim strFormat As String = "###0."
        Dim pass2 As Boolean


        If StringInOut Is Nothing Then Exit Sub

        ' Operators are checked in the order +, -, *, /, so + and - split first and bind loosest:
        ' "2+3*4" becomes "2" + "3*4" = 14. Each test requires the operator to be neither the
        ' first nor the last character.
        If InStr(StringInOut, "+") > 1 And InStr(StringInOut, "+") < StringInOut.Length Then
            SimpleMathAdd(StringInOut, ExtractedValue, Places, Length_Units, Pass, MathType.Plus)
            Exit Sub
        End If

        ' Searching for "-" from position 2 skips a leading minus sign, so "-5mm" is read as a
        ' negative number, not as a subtraction.
        If InStr(2, StringInOut, "-") > 1 And InStr(2, StringInOut, "-") < StringInOut.Length Then
            SimpleMathAdd(StringInOut, ExtractedValue, Places, Length_Units, Pass, MathType.Minus)
            Exit Sub
        End If

        If InStr(StringInOut, "*") > 1 And InStr(StringInOut, "*") < StringInOut.Length Then
            SimpleMathAdd(StringInOut, ExtractedValue, Places, Length_Units, Pass, MathType.Multiply)
            Exit Sub
        End If

        If InStr(StringInOut, "/") > 1 And InStr(StringInOut, "/") < StringInOut.Length Then
            SimpleMathAdd(StringInOut, ExtractedValue, Places, Length_Units, Pass, MathType.Divide)
            Exit Sub
        End If


        For i = 1 To Places
            strFormat = strFormat & "0"
        Next

        ' replace the metric comma by the point
        'Handle a special case: dblStringInOut is a negative decimal number without '0' in front of the decimal symbol

        StringInOut = LCase(StringInOut) 'we do not allow upper case for sizes
        If Left(StringInOut, 2) = "-," Then StringInOut = "-0," & Right(StringInOut, Len(StringInOut) - 2) ' E.g. -,20 inch -> -0,20 inch


        ' A failure in this probe jumps to nextx, which resumes on the next line with pass2 still
        ' False.
        On Error GoTo nextx
        FirstDigitValue = Val("1000,00")
        On Error GoTo 0

        If pass2 = True Then
            For i = 1 To Len(StringInOut)
                If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
            Next
        Else
            ' When the probe round-trips, points become commas under a culture whose separator is
            ' not "."; otherwise commas become points. This lets the culture-aware IsNumeric and
            ' CDbl checks below accept the text.
            If FirstDigitValue = Val("1000,00") Then
                If DecimalSeparator() = "." Then
                Else
                    For i = 1 To Len(StringInOut)
                        If Mid(StringInOut, i, 1) = "." Then Mid(StringInOut, i, 1) = ","
                    Next
                End If
            Else
                For i = 1 To Len(StringInOut)
                    If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
                Next
            End If
        End If

        ' A value typed as ",5" gets a leading zero so that it parses as 0,5.
        If Left(StringInOut, 1) = "," Then StringInOut = "0" & StringInOut
        If Left(StringInOut, 2) = "-," Then StringInOut = "-0" & Right(StringInOut, StringInOut.Length - 1) ' E.g. -,20 inch -> -0,20 inch
        ' A lone "m" suffix gets a trailing space so the last two characters read "m ", matching
        ' the metre case below; "mm" and "cm" are left alone.
        If Right(StringInOut, 1) = "m" Then
            If Right(StringInOut, 2) <> "mm" Then
                If Right(StringInOut, 2) <> "cm" Then
                    StringInOut = StringInOut & " "
                End If
            End If
        End If

        Pass = True


        ' A bare number with no unit is taken to be in Length_Units already and is only
        ' reformatted, e.g. "12,5" with Places 2 and "mm" becomes "12.50mm".
        If IsNumeric(StringInOut) Then
            For i = 1 To Len(StringInOut)
                If Mid(StringInOut, i, 1) = "," Then Mid(StringInOut, i, 1) = "."
            Next
            ExtractedValue = Val(StringInOut)
            StringInOut = Format(ExtractedValue, strFormat & Length_Units)
            Exit Sub
        End If

        ' Two characters or fewer cannot hold both a number and a two-letter unit, so the text is
        ' rejected.
        If Len(StringInOut) <= 2 Then
            Pass = False
            Exit Sub
        End If

        If Left(StringInOut, 1) = "," Then StringInOut = "0" & StringInOut
        ' Everything except the last two characters must be numeric, so an unknown or misspelled
        ' unit fails here rather than in the conversion.
        If Not IsNumeric(Left(StringInOut, StringInOut.Length - 2)) Then
            Pass = False
            Exit Sub
        End If

        ' The outer case is the unit typed by the user and the inner case is the target unit.
        ' ciVal reads the leading number and ignores the suffix, e.g. "1in" into "mm" gives 1 *
        ' 25.4 = 25.4.
        Select Case Right(StringInOut, 2)
            Case "mm"
                ExtractedValue = CDbl(Left(StringInOut, Len(StringInOut) - 2))
                Select Case Length_Units
                    Case "mm"
                        ExtractedValue = ciVal(StringInOut)
                    Case "cm"
                        ExtractedValue = ciVal(StringInOut) / 10
                    Case "m "
                        ExtractedValue = ciVal(StringInOut) / 1000
                    Case "in"
                        ExtractedValue = ciVal(StringInOut) / m254
                    Case "ft"
                        ' A foot is 12 inches, so millimetres are divided by 25.4 * 12 = 304.8.
                        ExtractedValue = ciVal(StringInOut) / (m254 * 12)
                End Select
            Case "cm"
                ExtractedValue = CDbl(Left(StringInOut, Len(StringInOut) - 2))
                Select Case Length_Units
                    Case "mm"
                        ExtractedValue = ciVal(StringInOut) * 10
                    Case "cm"
                        ExtractedValue = ciVal(StringInOut)
                    Case "m "
                        ExtractedValue = ciVal(StringInOut) / 100
                    Case "in"
                        ' One inch is 2.54 cm, so centimetres are divided by 25.4 / 10.
                        ExtractedValue = ciVal(StringInOut) / (m254 / 10)
                    Case "ft"
                        ExtractedValue = ciVal(StringInOut) / (m254 / 10 * 12)
                End Select
            Case "m "
                ExtractedValue = CDbl(Left(StringInOut, Len(StringInOut) - 2))
                Select Case Length_Units
                    Case "mm"
                        ExtractedValue = ciVal(StringInOut) * 1000
                    Case "cm"
                        ExtractedValue = ciVal(StringInOut) * 100
                    Case "m "
                        ExtractedValue = ciVal(StringInOut)
                    Case "in"
                        ExtractedValue = ciVal(StringInOut) / m0254
                    Case "ft"
                        ExtractedValue = ciVal(StringInOut) / (m0254 * 12)
                End Select
            Case "in"
                ExtractedValue = ciVal(StringInOut)
                Select Case Length_Units
                    Case "mm"
                        ExtractedValue = ciVal(StringInOut) * m254
                    Case "cm"
                        ExtractedValue = ciVal(StringInOut) * (m254 / 10)
                    Case "m "
                        ExtractedValue = ciVal(StringInOut) * m0254
                    Case "in"
                        ExtractedValue = ciVal(StringInOut) / 1
                    Case "ft"
                        ExtractedValue = ciVal(StringInOut) / 12
                End Select
            Case "ft"
                ExtractedValue = ciVal(StringInOut)
                Select Case Length_Units
                    Case "mm"
                        ExtractedValue = ciVal(StringInOut) * (m254 * 12)
                    Case "cm"
                        ExtractedValue = ciVal(StringInOut) * (m254 / 10 * 12)
                    Case "m "
                        ExtractedValue = ciVal(StringInOut) * (m0254 * 12)
                    Case "in"
                        ExtractedValue = ciVal(StringInOut) * 12
                    Case "ft"
                        ExtractedValue = ciVal(StringInOut)
                End Select
            ' A suffix that is not a known unit, such as the last two digits of a longer number,
            ' leaves the value as the number in front of it, with no scaling.
            Case Else
                ExtractedValue = CDbl(Left(StringInOut, Len(StringInOut) - 2))
        End Select

        ' The unit string is appended to the number format, so the result reads like "25.40in" in
        ' the target unit.
        StringInOut = Format(ExtractedValue, strFormat & Length_Units)

        Exit Sub

nextx:
        Resume Next

    End Sub

    ''' <summary>
    ''' Parsing stops at the first space, and the first comma is replaced by a point, so "12,5 mm"
    ''' gives 12.5. Val then reads digits up to the first character it cannot use, which is how a
    ''' unit suffix such as "mm" is ignored.
    ''' </summary>
    Public Function ciVal(ByVal strText As Object) As Double
        'ciVal is a locale insensitive conversion of a string to a double
        'ciVal is intended for reading text files that are written in ENGLISH FORMAT
        'In English format the decimal separator is the '.' character.

        Dim strText2 As String
        Dim lngNumber As Long

        strText2 = strText
        lngNumber = InStr(strText2, " ")
        If lngNumber > 0 Then strText2 = Left(strText, lngNumber - 1)
        lngNumber = InStr(strText2, ",")
        If lngNumber > 0 Then
            Mid$(strText2, lngNumber, 1) = "."
            Return Val(strText2)
        End If
        ciVal = Val(strText2)

    End Function

    ''' <summary>
    ''' The factor divides by 25.4 when the object's inch flag is 1 and multiplies by 25.4
    ''' otherwise, e.g. a carrier OD of 100 with inch = 1 becomes about 3.937. Only Options and
    ''' PlanetCarrier values are changed; the other recognised types fall into empty branches.
    ''' </summary>
    Public Sub SwitchPartScale(ByVal myObj As Object)

        ' The factor is a Single, so 1 / 25.4 is stored with single precision before it is applied
        ' to Double fields.
        Dim sngPart As Single

        ' inch is read late-bound, so any object passed in must expose it or this line throws
        ' before the type checks.
        If myObj.inch = 1 Then
            sngPart = (1 / m254)
        Else
            sngPart = m254
        End If

        Dim Spur As Spur = TryCast(myObj, Spur)
        Dim Pulley As BeltPulley = TryCast(myObj, BeltPulley)
        Dim Bevel As Bevel = TryCast(myObj, Bevel)
        Dim WormGearSet As WormGearSet = TryCast(myObj, WormGearSet)
        Dim SprocketWheel As Sprocket = TryCast(myObj, Sprocket)
        Dim GearBelt As GearBelt = TryCast(myObj, GearBelt)
        Dim SplineInternal As SplineInternal = TryCast(myObj, SplineInternal)
        Dim SplineExternal As SplineExternal = TryCast(myObj, SplineExternal)
        Dim Options As Options = TryCast(myObj, Options)
        Dim Carrier As PlanetCarrier = TryCast(myObj, PlanetCarrier)

        If Spur IsNot Nothing Then
        ElseIf Pulley IsNot Nothing Then
        ElseIf SprocketWheel IsNot Nothing Then
        ElseIf GearBelt IsNot Nothing Then
        ElseIf WormGearSet IsNot Nothing Then
        ElseIf Bevel IsNot Nothing Then
        ElseIf SplineInternal IsNot Nothing Then
        ElseIf SplineExternal IsNot Nothing Then
            'This part is really plate already scaled
        ElseIf Options IsNot Nothing Then
            myObj.dblDefaultBoreSize = myObj.dblDefaultBoreSize * sngPart
        ElseIf Carrier IsNot Nothing Then
            Carrier.dblCarrierOD = Carrier.dblCarrierOD * sngPart
            Carrier.dblCarrierThickness = Carrier.dblCarrierThickness * sngPart
        End If

    End Sub

    ''' <summary>
    ''' Classifies the property grid's current selection. The checks run in a fixed order: gear and
    ''' spline components first, then Options, Registration, annotation types, an assembly position
    ''' and the assembly itself, and anything else gives Other.
    ''' </summary>
    Public Function ComponentActive() As ComponentActiveType

        Dim objSelected As Object = Startup.objGearTeq.grdData.SelectedObject

        Dim Spur As Spur = TryCast(objSelected, Spur)
        Dim Pulley As BeltPulley = TryCast(objSelected, BeltPulley)
        Dim Bevel As Bevel = TryCast(objSelected, Bevel)
        Dim WormGearSet As WormGearSet = TryCast(objSelected, WormGearSet)
        Dim SprocketWheel As Sprocket = TryCast(objSelected, Sprocket)
        Dim GearBelt As GearBelt = TryCast(objSelected, GearBelt)
        Dim SplineInternal As SplineInternal = TryCast(objSelected, SplineInternal)
        Dim SplineExternal As SplineExternal = TryCast(objSelected, SplineExternal)
        Dim Carrier As PlanetCarrier = TryCast(objSelected, PlanetCarrier)
        Dim ACME As ACMEScrewThreadSet = TryCast(objSelected, ACMEScrewThreadSet)

        ' Or evaluates every test; each variable is Nothing unless the selection is of that type,
        ' so the result is True when any one matches.
        If Spur IsNot Nothing Or Pulley IsNot Nothing Or SprocketWheel IsNot Nothing Or GearBelt IsNot Nothing Or WormGearSet IsNot Nothing Or Bevel IsNot Nothing _
        Or SplineInternal IsNot Nothing Or SplineExternal IsNot Nothing _
         Or Carrier IsNot Nothing Or ACME IsNot Nothing Then
            Return ComponentActiveType.ComponentActive
        End If

        Dim Options As Options = TryCast(objSelected, Options)
        If Options IsNot Nothing Then Return ComponentActiveType.Options

        Dim Registration As Registration = TryCast(objSelected, Registration)
        If Registration IsNot Nothing Then Return ComponentActiveType.Registration

        Dim APulley As AnnotationBeltPulley = TryCast(objSelected, AnnotationBeltPulley)
        Dim ABevel As AnnotationBevel = TryCast(objSelected, AnnotationBevel)
        Dim AGearBelt As AnnotationGearBelt = TryCast(objSelected, AnnotationGearBelt)
        Dim ASplineInternal As AnnotationSplineInternal = TryCast(objSelected, AnnotationSplineInternal)
        Dim ASplineExternal As AnnotationSplineExternal = TryCast(objSelected, AnnotationSplineExternal)
        Dim ASprocketWheel As AnnotationSprocket = TryCast(objSelected, AnnotationSprocket)
        Dim ASpur As AnnotationSpur = TryCast(objSelected, AnnotationSpur)
        Dim AWorm As AnnotationWorm = TryCast(objSelected, AnnotationWorm)

        If APulley IsNot Nothing Or ABevel IsNot Nothing Or AGearBelt IsNot Nothing Or ASplineInternal IsNot Nothing Or ASplineExternal IsNot Nothing _
        Or ASprocketWheel IsNot Nothing Or ASpur IsNot Nothing Or AWorm IsNot Nothing Then
            Return ComponentActiveType.AnnotationSelectorActive
        End If


        Dim AssyPosition As AssyPosition = TryCast(objSelected, AssyPosition)
        If AssyPosition IsNot Nothing Then Return ComponentActiveType.AssyPosition

        Dim Assy As AssemblyGTQ = TryCast(objSelected, AssemblyGTQ)
        If Assy IsNot Nothing Then Return ComponentActiveType.Assembly

        Return ComponentActiveType.Other

    End Function

    ''' <summary>
    ''' Returns annotation text in upper case when the option is set, and unchanged otherwise.
    ''' </summary>
    Public Function CadCase(ByVal strIN As String) As String
        If objOptions.Display_Annotations_in_Upper_Case = True Then
            Return UCase(strIN)
        End If
        Return strIN
    End Function

    Public vbWhite As Color = Color.White

    Public varRetString As String
    Public PenHidden As System.Drawing.SystemPens

End Module
