''' <summary>
''' A component's hub copied and pasted onto another from the Edit menu.
''' </summary>
Public Class HubTests

    ''' <summary>
    ''' The hub fields are set on the source, including a bushing side other than Side_1, so the
    ''' paste can be checked against each of them.
    ''' </summary>
    <Fact> Public Sub CopiedHubIsPastedOntoAnotherComponent()
        CadSession.Begin()
        Dim objFrom As New Spur, objTo As New Sprocket
        objFrom.Hub_and_Bore.Hub_Projection = "0.5"
        objFrom.Hub_and_Bore.Hub_Diameter = "1.5"
        objFrom.Hub_and_Bore.Mounting_Bushing_Side = HubBore.BushingSide.Side_2
        ' Pasting before any copy shows a message, which DialogAnswer closes and records.
        Using objAnswer As New DialogAnswer
            Startup.objGearTeq.AddComponent(objTo)
            Startup.objGearTeq.mnuPasteHub_Click(Nothing, Nothing)
            Assert.Equal({"No hub has been copied. Use Edit>Copy Hub first."}, objAnswer.Messages)
        End Using
        Startup.objGearTeq.grdData.SelectedObject = objFrom
        ' Copy takes the hub of the component selected in the grid, and paste writes it onto the
        ' one selected then, here across types from a Spur to a Sprocket.
        Startup.objGearTeq.mnuCopyHub_Click(Nothing, Nothing)
        Startup.objGearTeq.grdData.SelectedObject = objTo
        Startup.objGearTeq.mnuPasteHub_Click(Nothing, Nothing)
        Assert.Equal(0.5, objTo.Hub_and_Bore.dblProjection, 9)
        Assert.Equal(1.5, objTo.Hub_and_Bore.dblHubDiameter, 9)
        Assert.Equal(HubBore.BushingSide.Side_2, objTo.Hub_and_Bore.Mounting_Bushing_Side)
    End Sub

End Class
