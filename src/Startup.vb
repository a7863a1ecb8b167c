''' <summary>
''' The program's start: the main window, reached both as objGearTeq and as the My.Forms default
''' instance of frmGearTeq, which are one form.
''' </summary>
Public Module Startup

    Public objGearTeq As frmGearTeq

    Public Sub Main()
        Application.EnableVisualStyles()
        objGearTeq = My.Forms.frmGearTeq
        Application.Run(objGearTeq)
    End Sub

End Module
