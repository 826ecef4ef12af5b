''' <summary>
''' Split directions, where None is zero and therefore the default.
''' </summary>
Public Enum splitterFangXiang
    None
    Right
    Left
    Up
    Bottom
End Enum
