' Stand-in for Visual Basic's GetObject, compiled into GearTeqSE itself (not into the Solid Edge
' stand-in library). On this machine GetObject(, "SolidEdge.Application") fails with error 429,
' because the run-time has no running-object table to find a running CAD session in. This module
' lives in the program's root namespace, so an unqualified GetObject in the program finds it before
' the run-time's Interaction.GetObject. With no path it hands over to CreateObject, which reaches
' the one shared session of the Solid Edge stand-in; with a path it calls the run-time's GetObject.

Public Module ComObjects

    ''' <summary>
    ''' Returns the running application of the class when no path is given (the Solid Edge
    ''' stand-in's shared session), otherwise the run-time's GetObject(PathName, Class).
    ''' </summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If String.IsNullOrEmpty(PathName) Then
            Return Microsoft.VisualBasic.Interaction.CreateObject([Class])
        End If
        Return Microsoft.VisualBasic.Interaction.GetObject(PathName, [Class])
    End Function

End Module
