''' <summary>
''' What GraphicsDevice.CreateTransform creates. Rotate is in degrees about RotateOrigin.
''' </summary>
Public Structure GraphicsTransformProperties
    Public Scale As GraphicsVector
    Public OwnerScale As GraphicsVector
    Public Pan As GraphicsVector
    Public Rotate As GraphicsVector
    Public RotateOrigin As GraphicsVector
    Public CenterOffset As GraphicsVector
End Structure
