''' <summary>
''' Names three menu entry kinds: Code, Category and Root.
''' </summary>
Public Enum CodeMenuType
    Code
    Category
    Root
End Enum
