' Names two geometry properties; by default enum numbering, Location is 0 and Angle is 1.
Namespace Objects
Public Enum GeometryPropertieIndex
    Location
    Angle
End Enum
End Namespace
