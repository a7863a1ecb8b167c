' Stand-in for the Solid Edge COM API (namespace SolidEdgeConstants): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API. The values are this stand-in's own.

Namespace SolidEdgeConstants

    ''' <summary>Which point of an edge is meant.</summary>
    Public Enum KeyPointType
        igKeyPointStart = 1
        igKeyPointMiddle = 2
        igKeyPointEnd = 3
    End Enum

    Public Enum PointTypeConstants
        igSpacePoint = 1
    End Enum

    ''' <summary>What Body.Faces returns.</summary>
    Public Enum FeatureTopologyQueryTypeConstants
        igQueryCylinder = 2
    End Enum

    ''' <summary>The kind of a face's geometry (Face.Geometry.Type).</summary>
    Public Enum GNTTypePropertyConstants
        igPlane = 1
        igCylinder = 2
        igCone = 3
    End Enum

    ''' <summary>What Profile.End is given (the program imports it as SEconst); Profile.End checks for a closed profile whatever it is given.</summary>
    Public Enum ProfileValidationConstants
        igClosed = 1
        igLineEnd = 2
    End Enum

End Namespace
