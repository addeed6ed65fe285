' Stand-in for the CAD system's automation library (SolidEdgeConstants namespace): the constants the
' program names, with the numbers its code implies.
Namespace SolidEdgeConstants

    ''' <summary>Which point of an element: its start, its end, or a point between.</summary>
    Public Enum KeyPointType
        igKeyPointStart = 1
        igKeyPointEnd = 2
        igKeyPointMiddle = 32
    End Enum

    Public Enum PointTypeConstants
        igKeyPoint = 1
    End Enum

    Public Enum KeypointEndConditionConstants
        seKeypointEndConditionNatural = 1
    End Enum

    Public Enum FeatureTopologyQueryTypeConstants
        igQueryAll = 1
    End Enum

End Namespace
