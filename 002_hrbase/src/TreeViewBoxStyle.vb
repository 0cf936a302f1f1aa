''' <summary>
''' Checkbox modes for a tree view: none, multiple checks, or multiple checks with child nodes.
''' </summary>
Public Enum TreeViewBoxStyle
    UnChecked = 0
    MultiCheck = 1
    MultiCheckWithChild = 2
End Enum
