''' <summary>
''' What GraphicsDevice.CreateStrokeStyle creates.
''' </summary>
Public Structure GraphicsStrokeStyleProperties
    Public DashStyle As GraphicsDashStyle
    Public DashCap As GraphicsDashCap
End Structure
