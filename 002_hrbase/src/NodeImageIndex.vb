''' <summary>
''' Image-list indexes for tree nodes: collection, new and edited nodes.
''' </summary>
Public Enum NodeImageIndex
    Collect = 17
    NewNode = 16
    EditNode = 15
End Enum
