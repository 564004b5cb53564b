''' <summary>
''' What an undo record of an animation builder restores.
''' </summary>
Public Enum GraphicsEditorChangeStoryboardType
    Add
    Remove
    Update
End Enum
