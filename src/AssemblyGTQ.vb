Imports System.ComponentModel

''' <summary>
''' The assembly of all positions. Mode_Planet names the figure of a planet system's note.
''' </summary>
Public Class AssemblyGTQ

    <Browsable(False)> Public Property colAssyPositions() As New Collection

    <Category("a Assembly"), Description("Mode Planet is the figure of the planet system's assembly note; None when the assembly is no planet system.")> _
    Public Property Mode_Planet() As Options.PlanetMode = Options.PlanetMode.None

    <Category("a Assembly"), Description("Positions is the number of components placed in the assembly.")> _
    Public ReadOnly Property Positions() As Integer
        Get
            Return colAssyPositions.Count
        End Get
    End Property

End Class
