''' <summary>
''' Two-member enumeration naming a mode: Add is 0 and Edit is 1.
''' </summary>
Public Enum ModeEnum
    Add
    Edit
End Enum
