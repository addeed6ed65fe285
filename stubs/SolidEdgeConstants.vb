' Stand-in for the CAD system's automation library (SolidEdgeConstants namespace): the constants the
' program names, with the numbers its code implies.
Namespace SolidEdgeConstants

    ''' <summary>Which point of an element: 1 start and 2 end (as the code numbers them), 32 a point between.</summary>
    Public Enum KeyPointType
        igStart = 1
        igEnd = 2
        igMiddle = 32
    End Enum

    Public Enum PointTypeConstants
        igPointOnPath = 1
    End Enum

    Public Enum KeypointEndConditionConstants
        igKeyPointNormal = 1
    End Enum

    Public Enum FeatureTopologyQueryTypeConstants
        igQueryAll = 1
    End Enum

End Namespace
