' Places GearTeq data on the active Solid Edge draft sheet, either as a bordered text box or as a
' two-column table, and adds custom properties to CAD documents. Each insert routine reads shared
' module state (the active assembly position, or the active component and the annotation object
' selected in the GearTeq grid). It then gets the CAD application through GetCAD into the shared
' objCAD and returns, silently or with a message, unless the active document is a draft. The
' component routine pulls quoted property names out of an annotation string and looks each one up
' among the custom properties of the model linked first to the draft. It then writes name and
' value pairs, so those properties must already exist on that model, as SetCustomInfo can add
' them.
Partial Module CadRoutines

    ''' <summary>
    ''' Adds strName with strValue to the document's Custom property set for any Action other than
    ''' SAVE, compared case-insensitively through UCase; a SAVE action writes nothing.
    ''' </summary>
    Public Sub SetCustomInfo(ByVal objCadPart As Object, ByVal strName As String, ByVal InfoType As String, ByVal strValue As String, ByVal dblValue As Double, ByVal Action As String)

        Dim oProperties As Object
        Dim ocustomProperties As Object

        oProperties = objCadPart.Properties
        ' Properties is late bound and indexed by set name; the Custom set holds user-defined name
        ' and value pairs.
        ocustomProperties = oProperties("Custom")

        If UCase(Action) = "SAVE" Then
        Else 'Adds a Custom Property to the CAD file in the active GearTeq rxn (automatically active part as well)
            Call ocustomProperties.Add(strName, strValue)
        End If


    End Sub
    ''' <summary>
    ''' When AsText is True, joins the active position's planet assembly note lines into one
    ''' bordered text box on the active draft sheet; the table form only shows a message. Returns
    ''' without output when there is no active position, no readable active document or a non-draft
    ''' document.
    ''' </summary>
    Public Sub InsertAnnotationsPlanetAssemblyNote(ByVal AsText As Boolean)
        Dim eDecimals As Options.enmDecimalPlaces

        ' The setting is saved, forced to Normal and put back at once, so the note text below is
        ' read with the original setting; the later restores write the same saved value again.
        eDecimals = objOptions.Decimal_Places
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
        'addition to prevent crash caused by percision number

        objOptions.Decimal_Places = eDecimals
        Dim objPosition As AssyPosition = objActivePosition
        Dim strInputData As String = ""


        If IsNothing(objPosition) Then Exit Sub

        ' The note text is built before connecting to CAD, so it is gathered even when the CAD
        ' checks below then stop the routine.
        Dim sNoteText() As String = objPosition.GetPlanetAssemblyNoteText

        objCAD = GetCAD()


        'Attempt to connect to the CAD
        Dim objPart As SolidEdgeFramework.SolidEdgeDocument = Nothing
        Try
            ' ActiveDocument throws when no document is open; that case leaves without a message.
            objPart = objCAD.ActiveDocument
        Catch ex As Exception
            Exit Sub
        End Try

        ' TypeOf is False for Nothing as well as for other document types, so both stop here with
        ' the message.
        If Not TypeOf objPart Is SolidEdgeDraft.DraftDocument Then
            MsgBox("Active Solid Edge document must be a part.")
            Exit Sub
        End If

        'Grab related pointers for our document
        Dim doc As SolidEdgeDraft.DraftDocument = CType(objPart, SolidEdgeDraft.DraftDocument)
        Dim sheet As SolidEdgeDraft.Sheet = doc.ActiveSheet

        'Create Planet Assembly Note based on Mode_Planet property of active GearTeqSE assembly
        Select Case objAssemblyGearTeq.Mode_Planet

            ' Cases are tested top to bottom: None stops first, a value equal to one of the three
            ' named figures takes the next branch even if it is below 9, other values below 9 and
            ' then below 13 take the two identical branches after it, and anything else reaches
            ' Case Else and inserts nothing.
            Case Options.PlanetMode.None
                MessageBox.Show("The active GearTeq assembly is not a planet system.", "GearTeqSE", MessageBoxButtons.OK)
                objOptions.Decimal_Places = eDecimals
                Exit Sub

                'Case Planet Assembly Note for Figures 1 and 2
            Case Options.PlanetMode.Figure_1, Options.PlanetMode.Figure_2, Options.PlanetMode.Figure_30
                If AsText Then
                    ' Each line gets vbCrLf after it, so the text ends with a trailing line break;
                    ' an Int16 index limits the note to 32767 lines.
                    For i As Int16 = 0 To sNoteText.Length - 1
                        strInputData = strInputData & sNoteText(i) & vbCrLf
                    Next

                    Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
                    Dim textbox As SolidEdgeFrameworkSupport.TextBox

                    textboxes = sheet.TextBoxes
                    ' The Solid Edge API works in meters, so the corners (0.1, 0.1) and (0.16,
                    ' 0.125) give a 60 by 25 mm box placed 100 mm from the sheet origin.
                    textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

                    textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                    ' Leaves a 5 mm gap between the text and the rectangle border.
                    textbox.BorderOffset = 0.005
                    textbox.Text = strInputData
                Else
                    MessageBox.Show("Sorry, this function is not available for the Solid Edge version at this time.", "GearTeqSE", MessageBoxButtons.OK)
                End If
            Case Is < 9
                If AsText Then
                    For i As Int16 = 0 To sNoteText.Length - 1
                        strInputData = strInputData & sNoteText(i) & vbCrLf
                    Next

                    Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
                    Dim textbox As SolidEdgeFrameworkSupport.TextBox

                    textboxes = sheet.TextBoxes
                    textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

                    textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                    textbox.BorderOffset = 0.005
                    textbox.Text = strInputData
                Else
                    MessageBox.Show("Sorry, this function is not available for the Solid Edge version at this time.", "GearTeqSE", MessageBoxButtons.OK)
                End If
            Case Is < 13
                If AsText Then
                    For i As Int16 = 0 To sNoteText.Length - 1
                        strInputData = strInputData & sNoteText(i) & vbCrLf
                    Next

                    Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
                    Dim textbox As SolidEdgeFrameworkSupport.TextBox

                    textboxes = sheet.TextBoxes
                    textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

                    textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                    textbox.BorderOffset = 0.005
                    textbox.Text = strInputData
                Else
                    MessageBox.Show("Sorry, this function is not available for the Solid Edge version at this time.", "GearTeqSE", MessageBoxButtons.OK)
                End If
            Case Else
        End Select

        ' Reached after every Select branch except None, which restores and exits on its own.
        objOptions.Decimal_Places = eDecimals
    End Sub

    ''' <summary>
    ''' Puts the active position's gear assembly note into a bordered text box on the active draft
    ''' sheet when AsText is True, following the same connection and draft checks as the planet
    ''' note.
    ''' </summary>
    Public Sub InsertAnnotationsGearAssemblyNote(ByVal AsText As Boolean)
        Dim eDecimals As Options.enmDecimalPlaces

        eDecimals = objOptions.Decimal_Places
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
        'addition to prevent crash caused by percision number

        objOptions.Decimal_Places = eDecimals
        Dim objPosition As AssyPosition = objActivePosition
        Dim strInputData As String = ""

        If IsNothing(objPosition) Then Exit Sub

        Dim sNoteText() As String = objPosition.GetAssemblyNoteText

        ' An array of zero or one line is taken to mean the position has no spur with a gear mate;
        ' the decimal setting is restored before leaving.
        If sNoteText.Length <= 1 Then
            MessageBox.Show("The active assembly position does not contain a spur component with a gear mate.", "GearTeqSE", MessageBoxButtons.OK)
            objOptions.Decimal_Places = eDecimals
            Exit Sub
        End If

        objCAD = GetCAD()

        'Attempt to connect to the CAD
        Dim objPart As SolidEdgeFramework.SolidEdgeDocument = Nothing
        Try
            objPart = objCAD.ActiveDocument
        Catch ex As Exception
            Exit Sub
        End Try

        If Not TypeOf objPart Is SolidEdgeDraft.DraftDocument Then
            MsgBox("Active Solid Edge document must be a part.")
            Exit Sub
        End If

        'Grab related pointers for our document
        Dim doc As SolidEdgeDraft.DraftDocument = CType(objPart, SolidEdgeDraft.DraftDocument)

        If AsText Then
            For i As Int16 = 0 To sNoteText.Length - 1
                strInputData = strInputData & sNoteText(i) & vbCrLf
            Next
            Dim strTextString As String = ""
            Dim intColumnAt As Int16 = 37

            Dim sheet As SolidEdgeDraft.Sheet = doc.ActiveSheet
            ' A draft with no active sheet ends the routine before any text box is made.
            If sheet Is Nothing Then Exit Sub
            Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
            Dim textbox As SolidEdgeFrameworkSupport.TextBox

            textboxes = sheet.TextBoxes
            textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

            textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            textbox.BorderOffset = 0.005
            textbox.Text = strInputData
        Else
            MessageBox.Show("Sorry, this function is not available for the Solid Edge version at this time.", "GearTeqSE", MessageBoxButtons.OK)
        End If

        objOptions.Decimal_Places = eDecimals
    End Sub
    ''' <summary>
    ''' Same flow as the gear note but with the spline note text; it never reads or changes the
    ''' decimal places setting.
    ''' </summary>
    Public Sub InsertAnnotationsSplineAssembly(ByVal AsText As Boolean)

        Dim objPosition As AssyPosition = objActivePosition
        Dim strInputData As String = ""

        If IsNothing(objPosition) Then Exit Sub

        Dim sNoteText() As String = objPosition.GetSplineAssemblyNoteText

        ' Reuses the gear-mate message for a note of zero or one line.
        If sNoteText.Length <= 1 Then
            MessageBox.Show("The active assembly position does not contain a spur component with a gear mate.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If

        objCAD = GetCAD()

        'Attempt to connect to the CAD
        Dim objPart As SolidEdgeFramework.SolidEdgeDocument = Nothing
        Try
            objPart = objCAD.ActiveDocument
        Catch ex As Exception
            Exit Sub
        End Try

        If Not TypeOf objPart Is SolidEdgeDraft.DraftDocument Then
            MsgBox("Active Solid Edge document must be a part.")
            Exit Sub
        End If

        'Grab related pointers for our document
        Dim doc As SolidEdgeDraft.DraftDocument = CType(objPart, SolidEdgeDraft.DraftDocument)

        If AsText Then
            For i As Int16 = 0 To sNoteText.Length - 1
                strInputData = strInputData & sNoteText(i) & vbCrLf
            Next
            Dim strTextString As String = ""
            Dim intColumnAt As Int16 = 37

            Dim sheet As SolidEdgeDraft.Sheet = doc.ActiveSheet
            If sheet Is Nothing Then Exit Sub
            Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
            Dim textbox As SolidEdgeFrameworkSupport.TextBox

            textboxes = sheet.TextBoxes
            textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

            textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            textbox.BorderOffset = 0.005
            textbox.Text = strInputData
        Else
            MessageBox.Show("Sorry, this function is not available for the Solid Edge version at this time.", "GearTeqSE", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Builds an annotation for the active component from the annotation object selected in the
    ''' GearTeq grid, then writes its property values either as a text box (AsText True) or as a
    ''' titled DESCRIPTION and VALUE table on the active sheet.
    ''' </summary>
    Public Sub InsertAnnotations(ByVal AsText As Boolean)

        Dim strInputData As String = ""

        objCAD = GetCAD()

        'Attempt to connect to the CAD
        Dim objPart As SolidEdgeFramework.SolidEdgeDocument = Nothing
        Try
            objPart = objCAD.ActiveDocument
        Catch ex As Exception
            Exit Sub
        End Try

        If Not TypeOf objPart Is SolidEdgeDraft.DraftDocument Then
            MsgBox("Active Solid Edge document must be a part.")
            Exit Sub
        End If

        'Grab related pointers for our document
        Dim doc As SolidEdgeDraft.DraftDocument = CType(objPart, SolidEdgeDraft.DraftDocument)

        'Verify we have selected an annotation section for an active component in the GearTeq Table
        Dim vAct As Object
        With Startup.objGearTeq
            ' The grid's selected object must be one of the annotation types accepted by
            ' AnnotationType; any other selection stops with instructions.
            vAct = .grdData.SelectedObject
        End With

        If AnnotationType(vAct) Then
            'Selected object is of Annotation type - we can proceed
        Else
            MessageBox.Show("The 'Annotation Selector' for the GearTeq component must be active." & vbCrLf & "Activate the GearTeq component and select from the menu CAD>Annotation Selector.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If

        Dim strAnnoText As String = ""
        If TypeOf objActiveComponent Is Spur Then
            Dim objSpur As Spur = CType(objActiveComponent, Spur)
            ' vAct is late bound, so CreateAnnotationString resolves at run time on the selected
            ' annotation object; a spur also passes a helical flag, True once the helix angle
            ' exceeds 0.0002, and its external, internal or rack setting.
            strAnnoText = vAct.CreateAnnotationString(strInputData, objSpur.dblHelicalAngle > 0.0002, objSpur.External_Internal_Rack)
        ElseIf TypeOf objActiveComponent Is Bevel Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        ElseIf TypeOf objActiveComponent Is Sprocket Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        ElseIf TypeOf objActiveComponent Is BeltPulley Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        ElseIf TypeOf objActiveComponent Is GearBelt Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        ElseIf TypeOf objActiveComponent Is WormGearSet Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        ElseIf TypeOf objActiveComponent Is SplineExternal Then
            ' Splines call separate EXT and INT builders; if the component matches no listed type,
            ' strAnnoText stays empty and only the blank first slot of the array is produced.
            strAnnoText = vAct.CreateAnnotationStringEXT(strInputData)
        ElseIf TypeOf objActiveComponent Is SplineInternal Then
            strAnnoText = vAct.CreateAnnotationStringINT(strInputData)
        ElseIf TypeOf objActiveComponent Is ACMEScrewThreadSet Then
            strAnnoText = vAct.CreateAnnotationString(strInputData)
        End If


        'Extract data from AnnoText string stored in active gear's 
        '**********************************************************************************************
        Dim objModelLink As Object
        Dim objModel As Object
        Dim objProperties As Object
        Dim objCustomProperties As Object
        objModelLink = Nothing
        Try
            ' Values are read from the first model linked to the draft, not from the draft itself;
            ' a draft with no linked model leaves silently.
            objModelLink = doc.ModelLinks.Item(1)
        Catch ex As Exception
            Exit Sub
        End Try
        objModel = objModelLink.ModelDocument
        objProperties = objModel.Properties
        objCustomProperties = objProperties("Custom")

        Dim strOutput As String = ""
        ' Slot 0 is never filled by the loop below and always stays an empty string.
        Dim sAnnoArray() As String = {""}
        Dim intCloseQuote As Int16 = 0
        Dim intOpenQuote As Int16
        Dim intNameLength As Int16
        Dim strNote As String

        ' Example with the text "Pitch","Teeth": the last quote is at 15; pass one finds quotes at
        ' 1 and 7 and stores Pitch in slot 1; pass two finds 9 and 15 and stores Teeth in slot 2;
        ' then 16 >= 15 ends the loop, giving {"", "Pitch", "Teeth"}.
        Do Until (intCloseQuote + 1) >= InStrRev(strAnnoText, Chr(34)) ' "
            intOpenQuote = InStr(intCloseQuote + 1, strAnnoText, Chr(34)) ' "
            intCloseQuote = InStr(intOpenQuote + 1, strAnnoText, Chr(34)) ' "
            ' The array grows by one slot before the name is checked, so an empty pair of quotes
            ' leaves a Nothing slot that later lookups skip or fail on.
            ReDim Preserve sAnnoArray(sAnnoArray.Length)
            ' InStr returns 0 when no closing quote follows, ending the scan on an unmatched
            ' quote.
            If intCloseQuote = 0 Then Exit Do
            intNameLength = intCloseQuote - intOpenQuote - 1
            If intNameLength < 0 Then Exit Do
            strNote = Mid(strAnnoText, intOpenQuote + 1, intNameLength)
            If strNote <> "" Then
                sAnnoArray(sAnnoArray.Length - 1) = strNote
            End If
        Loop

        Dim objSheet As SolidEdgeDraft.Sheet = doc.ActiveSheet
        Dim intColumnAt As Int16 = 37
        Dim strTextString As String = ""

        Dim CustomPropResult As Object

        If AsText Then

            For i As Int16 = 0 To sAnnoArray.Length - 1
                ' A carriage return is added before each entry only once more than five characters
                ' have been written, so the first line has no leading break.
                If strTextString.Length > 5 Then
                    strTextString = strTextString & vbCr
                End If
                Try
                    strNote = sAnnoArray(i)
                    ' Skips the blank slot 0, a Nothing slot and any name of one or two
                    ' characters.
                    If strNote.Length > 2 Then
                        ' A name missing from the Custom set throws into the empty Catch, so that
                        ' entry is dropped from the text.
                        CustomPropResult = objCustomProperties.Item(strNote)
                        Dim strData As String = CustomPropResult.Value
                        ' Names are padded to 37 characters so the values line up as a second
                        ' column in the text box.
                        strTextString = strTextString & CadCase(strNote & ":").PadRight(intColumnAt) & strData
                    End If
                Catch ex As Exception
                End Try
            Next

            Dim textboxes As SolidEdgeFrameworkSupport.TextBoxes
            Dim textbox As SolidEdgeFrameworkSupport.TextBox

            textboxes = objSheet.TextBoxes
            textbox = textboxes.AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)

            textbox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            textbox.BorderOffset = 0.005
            textbox.Text = strTextString
        Else

            ' The new table is not returned by Add, so the last item in the Tables collection is
            ' taken as the one just created.
            doc.Tables.Add()
            Dim objTables As SolidEdgeDraft.Tables = doc.Tables
            Dim objTable As SolidEdgeDraft.Table = objTables.Item(objTables.Count)

            Dim objTableColumns As SolidEdgeDraft.TableColumns = objTable.Columns
            ' Two columns are added and then fetched by position, giving DESCRIPTION as column 1
            ' and VALUE as column 2.
            objTableColumns.Add(1)
            objTableColumns.Add(1)
            Dim objTableColumn1 As SolidEdgeDraft.TableColumn = objTableColumns.Item(1)
            Dim objTableColumn2 As SolidEdgeDraft.TableColumn = objTableColumns.Item(2)
            objTable.ShowColumnHeader = True
            objTableColumn1.Header = "DESCRIPTION"
            objTableColumn2.Header = "VALUE"
            objTableColumn1.DataAlignment = SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHzAlignLeft
            objTableColumn2.DataAlignment = SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHzAlignLeft

            Dim intColumnAt1 As Int16 = 37
            Dim Index As Int16 = 1
            Dim strData1 As String
            For Each row1 As String In sAnnoArray
                ' One row is added per array entry, blank slot 0 included, before any cell is
                ' filled.
                objTable.Rows.Add(1, True)
            Next

            For Each strNote In sAnnoArray
                Try
                    ' A successful lookup fills row Index and moves Index down one, so rows are
                    ' filled top to bottom with no gaps.
                    CustomPropResult = objCustomProperties.Item(strNote)
                    strData1 = CustomPropResult.Value.ToString
                    Dim objTableCell1 As SolidEdgeDraft.TableCell = objTable(Index, 1)
                    objTableCell1.value = strNote
                    Dim objTableCell2 As SolidEdgeDraft.TableCell = objTable(Index, 2)
                    objTableCell2.value = strData1
                    Index = Index + 1

                Catch ex As Exception
                    ' Each failed lookup, such as the blank slot 0, removes the last row, so the
                    ' rows left match the entries actually filled.
                    objTable.Rows.Item(objTable.Rows.Count).Delete()
                End Try
            Next

            ' Places the table origin 100 mm right and 200 mm up on the sheet, in the API's meter
            ' units.
            objTable.SetOrigin(0.1, 0.2)
            Dim objTableTitles As SolidEdgeDraft.TableTitles = objTable.Titles
            objTable.Margin = 0.001
            objTable.Titles.Add()
            Dim objTableTitle As SolidEdgeDraft.TableTitle = objTableTitles.Item(1)
            Dim ipos01 As Int16 = InStr((objActiveComponent.GetType.ToString), ".")
            ' Takes the type name after its first dot: for "Root.Spur" the dot is at 5, the length
            ' is 9, and Right keeps 4 characters, giving a title of "SPUR DATA".
            Dim strTab As String = Microsoft.VisualBasic.Right(objActiveComponent.GetType.ToString, (objActiveComponent.GetType.ToString.Length) - ipos01)
            objTableTitle.value = strTab.ToUpper & " DATA"
            objTableTitle.Position = SolidEdgeDraft.TitlePosition.igHeader
        End If

    End Sub

    ''' <summary>
    ''' Returns True when objIN is one of the nine listed annotation types; each matching branch is
    ''' empty and falls through to Return True, and every other object, Nothing included, gives
    ''' False.
    ''' </summary>
    Public Function AnnotationType(ByVal objIN As Object) As Boolean

        If TypeOf objIN Is AnnotationBeltPulley Then
        ElseIf TypeOf objIN Is AnnotationBevel Then
        ElseIf TypeOf objIN Is AnnotationGearBelt Then
        ElseIf TypeOf objIN Is AnnotationSplineExternal Then
        ElseIf TypeOf objIN Is AnnotationSplineInternal Then
        ElseIf TypeOf objIN Is AnnotationSprocket Then
        ElseIf TypeOf objIN Is AnnotationSpur Then
        ElseIf TypeOf objIN Is AnnotationWorm Then
        ElseIf TypeOf objIN Is AnnotationACME Then
        Else
            Return False
        End If
        Return True
    End Function

    Public Function swRevisionNumber(ByVal objCAD As Object) As Integer

    End Function

    Private Sub dummy()

    End Sub

    Public Enum swUserPreferenceStringValue_e As Integer
        swDefaultTemplatePart = 8
    End Enum

End Module
