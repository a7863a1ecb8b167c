''' <summary>
''' What the annotation selectors share: the listing of the custom property names they check.
''' </summary>
Public Module AnnotationNames

    ''' <summary>
    ''' Appends to strInput the name of every property among strNames that objSelector has checked
    ''' (the property name is the custom name with underscores for spaces), in double quotes and in
    ''' their order, and returns it, e.g. "Number of Teeth""Pitch Diameter".
    ''' </summary>
    Public Function AppendChecked(ByVal objSelector As Object, ByVal strNames() As String, ByRef strInput As String) As String
        For Each strName As String In strNames
            If CBool(CallByName(objSelector, strName.Replace(" ", "_"), CallType.Get)) Then strInput &= Chr(34) & strName & Chr(34)
        Next
        Return strInput
    End Function

End Module
