''' <summary>
''' What an undo record of an object restores. PropertyValue is 0, the type of a record made for
''' one property, which sets no type.
''' </summary>
Public Enum GraphicsEditorChangeType
    ''' <summary>One property value.</summary>
    PropertyValue = 0
    AddObject
    RemoveObject
    ''' <summary>Whole-object snapshot.</summary>
    UpdateObject
    ''' <summary>Z-index.</summary>
    MoveObject
    ''' <summary>Whole-object snapshot, kept only when it changed.</summary>
    ChangeObject
    RenameObject
End Enum
