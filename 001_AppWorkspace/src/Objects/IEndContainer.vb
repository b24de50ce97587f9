' Describes an object with a start side and an end side; each side exposes a point, an angle and a
' radius of curvature, and only the point is writable.
Namespace Objects
Public Interface IEndContainer
    Enum Side
        Startside
        Endside
    End Enum

    Property Endpoint(Side As Side) As PointF
    ReadOnly Property EndpointAngle(Side As Side) As Single
    ReadOnly Property EndpointRadiusOfCurvature(Side As Side) As Single
End Interface
End Namespace
