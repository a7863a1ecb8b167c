''' <summary>
''' What the property grid shows, as ComponentActive tells it.
''' </summary>
Public Enum ComponentActiveType
    ComponentActive
    Options
    Registration
    AnnotationSelectorActive
    AssyPosition
    Assembly
    Other
End Enum
