''' <summary>
''' The side toward which ShadowProperties.ShadowPostion puts the shadow. 0 (TopLeft) is the
''' designer's default.
''' </summary>
Public Enum Shadowpositions
    TopLeft
    TopRight
    BottomLeft
    BottomRight
End Enum
