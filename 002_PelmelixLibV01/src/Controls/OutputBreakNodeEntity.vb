' Lets a user build a chain of break levels: each registered OutputBreakNode gets a link label in
' the group box, and clicking a label appends its level to the end of a single-path tree view, or
' removes it if it is already there. The tree is read from the root down through first children to
' fill a BreakLevels list and to build a comma-joined sort list or ORDER BY clause. The level name
' is the key in OutputBreakNodes, the label's Name and the tree node's key, so every tree node
' must have a registered entry.
Imports Pelmelix.Lib.V01.Output
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace Controls
Public Class OutputBreakNodeEntity

    ''' <summary>
    ''' Upper bound on tree nodes counted at every depth; once it is reached, AddItem ignores
    ''' further clicks.
    ''' </summary>
    Public Property MaxCapacity As Integer

    ''' <summary>
    ''' Top of the most recently placed link label; each new label goes 22 pixels below it, and each
    ''' removal moves it back up by 22.
    ''' </summary>
    Private FLabelTop As Single = 0
    Private FMinWidth As Integer = 45
    Private FMinHeight As Integer = 79
    ''' <summary>
    ''' Number of entries already in the BreakLevels list before the tree levels are inserted, used
    ''' as the offset added to each node's depth.
    ''' </summary>
    Private FBreakLevelInitialCount As Integer = 0
    Private FNodesCount As Integer = 0

    Public ReadOnly Property OutputBreakNodes As New SortedList(Of String, OutputBreakNode)

    ''' <summary>
    ''' Counts nested nodes too, so for the chain it equals the chain's length.
    ''' </summary>
    Public ReadOnly Property NodesCount As Integer
        Get
            Return Me.TreeView.GetNodeCount(True)
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()
        ' Labels are stacked from the group box's own Top, so the first label lands 22 pixels
        ' below it.
        Me.FLabelTop = Me.grpFiltros.Top
        MaxCapacity = 3
    End Sub
    ''' <summary>
    ''' The label stays visible but can no longer be clicked to add its level.
    ''' </summary>
    Public Sub HiddenLinkControl(ByVal ALabelName As String)
        Me.grpFiltros.Controls(ALabelName).Enabled = False
    End Sub
    Public Sub AddOutputBreakNode(ByVal AOutputBreakNode As OutputBreakNode, Optional ByVal AAddTreeNode As Boolean = False)
        ' A repeated level name is ignored, so the first registration wins and no second label is
        ' created.
        If Me.OutputBreakNodes.ContainsKey(AOutputBreakNode.LevelName) Then Exit Sub
        Me.AddLinkLabel(AOutputBreakNode.LevelName, AOutputBreakNode.Label)
        Me.OutputBreakNodes.Add(AOutputBreakNode.LevelName, AOutputBreakNode)
        ' Also places the level in the tree at once, as a click would, still subject to
        ' MaxCapacity.
        If AAddTreeNode Then
            Me.AddItem(AOutputBreakNode.LevelName, AOutputBreakNode.Label)
            Me.TreeView.ExpandAll()
        End If
    End Sub
    Public Sub RemoveOutputBreakNode(ByVal ANodeName As String)
        If Me.OutputBreakNodes.ContainsKey(ANodeName) Then
            Me.OutputBreakNodes.Remove(ANodeName)
            Me.RemoveLinkLabel(ANodeName)
        End If
    End Sub
    ''' <summary>
    ''' Example: with AClearBreakLevels False, one existing entry and the tree Month→Day, the offset
    ''' is 1, so Month is inserted at index 1 and Day at index 2; with the default clearing they go
    ''' to 0 and 1.
    ''' </summary>
    Public Sub ConfigBreakLevels(ByRef ABreakLevels As BreakLevels, Optional ByVal AClearBreakLevels As Boolean = True)
        If AClearBreakLevels Then
            ABreakLevels.Clear()
        End If
        Me.FBreakLevelInitialCount = ABreakLevels.Count
        Me.AddBreakLevel(ABreakLevels, If(Me.TreeView.Nodes.Count > 0, Me.TreeView.Nodes(0), Nothing))
    End Sub
    Public Sub ConfigBreakLevelsWithTotal(ByRef ABreakLevels As BreakLevels, ByVal ATotalLevel As ITotalLevel)
        ' "Total" stays at index 0, so the tree's levels follow it from index 1.
        ABreakLevels.Clear()
        ABreakLevels.Add(New BreakLevel("Total", "", ATotalLevel))
        Me.FBreakLevelInitialCount = ABreakLevels.Count
        Me.AddBreakLevel(ABreakLevels, If(Me.TreeView.Nodes.Count > 0, Me.TreeView.Nodes(0), Nothing))
    End Sub
    ''' <summary>
    ''' Example: root SortFields "A;B" and child "B,C" give "A,B,B,C," from the walk; the trailing
    ''' comma is trimmed, the list is split, and repeats are dropped as exact string matches, giving
    ''' "A,B,C".
    ''' </summary>
    Public Function GetSortFields() As String
        Dim ASortFields As String = ""
        Dim ASortField As String = ""
        Dim ASortFieldArray() As String = Nothing
        Dim ASortFieldList As New List(Of String)
        ASortFields = Me.GetSortFields(If(Me.TreeView.Nodes.Count > 0, Me.TreeView.Nodes(0), Nothing))
        If ASortFields.Length > 0 Then
            ASortFields = Strings.Left(ASortFields, ASortFields.Length - 1)
        End If
        If ASortFields <> "" Then
            ASortFieldArray = ASortFields.Split(",")
            For I As Integer = 0 To ASortFieldArray.Length - 1
                ASortField = ASortFieldArray(I)
                If ASortFieldList.IndexOf(ASortField) < 0 Then
                    ASortFieldList.Add(ASortField)
                End If
            Next
        End If
        ASortFields = String.Join(",", ASortFieldList.ToArray)
        Return ASortFields
    End Function
    ''' <summary>
    ''' With no sort fields this returns an empty string, so it can be appended to a query as is;
    ''' otherwise it yields " ORDER BY A,B,C" with a leading space.
    ''' </summary>
    Public Function GetOrderBy() As String
        Dim ASortFields As String = Me.GetSortFields
        If ASortFields <> "" Then
            ASortFields = " ORDER BY " & ASortFields
        End If
        Return ASortFields
    End Function
    Public Sub ClearOutputBreakNodes()
        If Me.OutputBreakNodes.Count > 0 Then
            ' The link labels go with their nodes, so none is left to click.
            For Each ANodeName As String In Me.OutputBreakNodes.Keys
                Me.RemoveLinkLabel(ANodeName)
            Next
            ' The dictionary is cleared only after the loop, since removing keys while enumerating
            ' Keys would break the enumeration.
            Me.OutputBreakNodes.Clear()
            Me.TreeView.Nodes.Clear()
        End If
    End Sub
    Public Function TreeViewContainsKey(ByVal ALevelName As String) As Boolean
        Return Me.TreeView.Nodes.Find(ALevelName, True).Length > 0
    End Function
    Public Function GetNodeLevel(ByVal ALevelName As String) As Integer
        ' The root is level 0, so in Month→Day, "Day" gives 1; an absent name gives -1.
        Return If(Me.TreeView.Nodes.Find(ALevelName, True).FirstOrDefault?.Level, -1)
    End Function
    ''' <summary>
    ''' Follows the first child down the chain, inserting each level at its depth plus the offset; a
    ''' node name missing from OutputBreakNodes makes Item throw.
    ''' </summary>
    Private Sub AddBreakLevel(ByRef ABreakLevels As BreakLevels, ByVal ATreeNode As TreeNode)
        Dim AOutputBreakNode As OutputBreakNode
        If IsNothing(ATreeNode) Then
            Exit Sub
        End If
        AOutputBreakNode = Me.OutputBreakNodes.Item(ATreeNode.Name)
        ABreakLevels.Insert(ATreeNode.Level + Me.FBreakLevelInitialCount, New BreakLevel(AOutputBreakNode.LevelName, AOutputBreakNode.KeyFields, AOutputBreakNode.TotalLevel))
        If ATreeNode.Nodes.Count > 0 Then
            Me.AddBreakLevel(ABreakLevels, ATreeNode.Nodes.Item(0))
        End If
    End Sub
    ''' <summary>
    ''' Semicolons in a level's sort fields become commas, and a trailing comma is added so the
    ''' pieces concatenate; the public overload trims the last one.
    ''' </summary>
    Private Function GetSortFields(ByVal ATreeNode As TreeNode) As String
        Dim ASortFields As String = ""
        If Not IsNothing(ATreeNode) Then
            If Me.OutputBreakNodes.Item(ATreeNode.Name).SortFields <> "" Then
                ASortFields = Me.OutputBreakNodes.Item(ATreeNode.Name).SortFields.Replace(";", ",") & ","
            End If
            If ATreeNode.Nodes.Count > 0 Then
                ASortFields &= Me.GetSortFields(ATreeNode.Nodes.Item(0))
            End If
        End If
        Return ASortFields
    End Function
    Private Sub AddLinkLabel(ByVal ALabelName As String, ByVal ALabelText As String)
        Dim ALabel As LinkLabel
        Me.FLabelTop += 22
        ALabel = New Windows.Forms.LinkLabel
        ALabel.AutoSize = True
        ALabel.Name = ALabelName
        ALabel.Text = ALabelText
        ALabel.Left = 15
        ALabel.Top = Me.FLabelTop
        Me.grpFiltros.Controls.Add(ALabel)
        ' A click on the label toggles that level in the tree.
        AddHandler ALabel.LinkClicked, AddressOf Me.LinkClicked
    End Sub
    Private Sub RemoveLinkLabel(ByVal ALabelName As String)
        Dim ATreeNodeArray() As TreeNode = Nothing
        ' The removed label's top is kept so every control lower down can be shifted up 22 pixels
        ' to close the gap.
        Dim ALabelTop As Integer = Me.grpFiltros.Controls(ALabelName).Top
        Me.grpFiltros.Controls.RemoveByKey(ALabelName)
        ' The labels below the removed one move up, so the next label goes below the last one.
        For Each AControl As Control In Me.grpFiltros.Controls
            If AControl.Top > ALabelTop Then AControl.Top -= 22
        Next
        Me.FLabelTop -= 22
        ' The matching tree node, if present, is deleted while its descendants are kept.
        ATreeNodeArray = Me.TreeView.Nodes.Find(ALabelName, True)
        If ATreeNodeArray.Length > 0 Then
            Me.DelItem(ALabelName, ATreeNodeArray(0))
        End If
    End Sub
    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        'Incluir nódo do treeview e label de totalização
        Me.ConfigTreeView(CType(sender, LinkLabel).Name, CType(sender, LinkLabel).Text)
    End Sub
    ''' <summary>
    ''' BeginUpdate and EndUpdate suppress redrawing during the change; ExpandAll afterwards keeps
    ''' the nested chain fully visible.
    ''' </summary>
    Private Sub ConfigTreeView(ByVal ANodeName As String, ByVal ANodeText As String)
        Dim ATreeNodeArray() As TreeNode = Nothing
        'Define o array de treenode, contendo os nodos supostamente existentes
        ATreeNodeArray = Me.TreeView.Nodes.Find(ANodeName, True)
        Me.TreeView.BeginUpdate()
        'Caso exista o nodo clicado, exclui o nodo, caso contrário inclui o nodo
        If ATreeNodeArray.Length > 0 Then
            Me.DelItem(ANodeName, ATreeNodeArray(0))
        Else
            Me.AddItem(ANodeName, ANodeText)
        End If
        Me.TreeView.EndUpdate()
        Me.TreeView.ExpandAll()
    End Sub
    ''' <summary>
    ''' When the tree is full, the click changes nothing.
    ''' </summary>
    Private Sub AddItem(ByVal ANodeName As String, ByVal ANodeText As String)
        'Verifica se existe espaço para incluir outro nodo no treeview
        If Me.NodesCount < MaxCapacity Then
            'Caso seja o primeiro nodo, inclui na raiz, caso contrário, adiciona para o último nodo da arvore
            If Me.TreeView.Nodes.Count = 0 Then
                Me.TreeView.Nodes.Add(ANodeName, ANodeText)
            Else
                Me.AddLastNode(ANodeName, ANodeText, Me.TreeView.Nodes(0))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Descends through first children to the leaf, so the new node becomes the deepest one and the
    ''' tree stays a single chain.
    ''' </summary>
    Private Sub AddLastNode(ByVal ANodeName As String, ByVal ANodeText As String, ByVal ATreeNode As TreeNode)
        If ATreeNode.Nodes.Count = 0 Then
            ATreeNode.Nodes.Add(ANodeName, ANodeText)
        Else
            Me.AddLastNode(ANodeName, ANodeText, ATreeNode.Nodes(0))
        End If
    End Sub
    ''' <summary>
    ''' The removed node's last child, which in the chain is its only child, is cloned with its
    ''' subtree and attached to the parent, or becomes the new root. Example: in A→B→C, deleting B
    ''' gives A→C; deleting A holds a clone of B→C, removes A, then adds the clone as the root.
    ''' </summary>
    Private Sub DelItem(ByVal ANodeName As String, ByVal ATreeNode As TreeNode)
        Dim ATreeNodeToAdd As TreeNode = Nothing
        If ATreeNode.LastNode IsNot Nothing Then
            If ATreeNode.Parent IsNot Nothing Then
                ATreeNode.Parent.Nodes.Add(ATreeNode.LastNode.Clone)
            Else
                ATreeNodeToAdd = ATreeNode.LastNode.Clone
            End If
        End If
        ATreeNode.Remove()
        If ATreeNodeToAdd IsNot Nothing Then
            Me.TreeView.Nodes.Add(ATreeNodeToAdd)
        End If
    End Sub
    ''' <summary>
    ''' Unlike ClearOutputBreakNodes, this empties the whole group box and places the next link
    ''' label again from its top.
    ''' </summary>
    Public Sub Clear()
        ' Resetting to 0 rather than to the group box's Top makes the next label start 22 pixels
        ' from the box's top edge.
        Me.FLabelTop = 0
        Me.OutputBreakNodes.Clear()
        Me.TreeView.Nodes.Clear()
        ' Removes every control in the group box, not only the link labels added here.
        Me.grpFiltros.Controls.Clear()
    End Sub
End Class
End Namespace
