''' <summary>
''' Lists the rows of the bound view as one flat level, optionally under a text root. Each node
''' flagged by CPtr gets a single placeholder child carrying NoExpandNodeValue, so it shows an
''' expand sign without loading anything. The first UpdateTreeView builds this list. Later calls
''' keep the top nodes and only collapse them and reset their children to a fresh placeholder, so a
''' subclass that loads on expansion reads the rows again.
''' </summary>
Public Class dbTreeView_V1
    Inherits dbTreeView

    Public Overrides Sub UpdateTreeView()
        If Nodes.Count = 0 Then
            FillFlatTree()
        Else
            CollapseAll()
            Dim c As myTreeNode
            ' With a root node the top rows hang under it.
            For Each c In If(rootText.Trim <> String.Empty, Nodes(0).Nodes, Nodes)
                c.Nodes.Clear()
                If c.CPtr Then
                    Dim newchild As myTreeNode
                    newchild = New myTreeNode
                    newchild.Value = NoExpandNodeValue
                    c.Nodes.Add(newchild)
                End If
            Next
        End If
    End Sub

    Private Sub FillFlatTree()
        Dim k As Integer
        Dim parentnode As TreeNodeCollection

        BeginUpdate()
        Nodes.Clear()

        'set rootNode
        Dim r As myTreeNode
        If rootText.Trim <> String.Empty Then
            r = New myTreeNode
            r.ImageIndex = NodeImageIndex.Collect
            r.SelectedImageIndex = NodeImageIndex.Collect
            r.Text = rootText
            Nodes.Add(r)
            parentnode = r.Nodes
        Else
            parentnode = Nodes
        End If

        Dim drnode As myTreeNode
        Dim tmpnode As myTreeNode

        For k = 0 To GetDataView().Count - 1
            drnode = New myTreeNode(GetDisplay(k), GetValue(k), -1, HasChild, -1)
            drnode.ImageIndex = NodeImageIndex.Collect
            drnode.SelectedImageIndex = NodeImageIndex.Collect

            ' The placeholder lets the expand handler know it still has to load this branch.
            If drnode.CPtr Then
                tmpnode = New myTreeNode
                tmpnode.Value = NoExpandNodeValue
                drnode.Nodes.Add(tmpnode)
            End If
            parentnode.Add(drnode)
            drnode = Nothing
        Next
        EndUpdate()
    End Sub
End Class
