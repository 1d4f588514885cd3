''' <summary>
''' Specialises ExplorerForm so that each factory override here returns the Arena-prefixed
''' counterpart of the editor or list form it asks for, and lays out the explorer tree by the
''' categories carried on the simulation objects. GetParentNode decides where a variable hangs.
''' Decision variables go under a category node below the variables root. Outputs go under a
''' category node and then a data-type node below the outputs root. Each node it creates is also
''' registered in m_Explorer together with a list form. FindSubNode is the label lookup these steps
''' share. The two AddArrayElement methods turn one element of an array template into its own
''' variable, reuse an equal element that already exists, and then hand the result to the inherited
''' tree and list-view methods.
''' </summary>
Public Class ArenaExplorerForm
    Inherits ExplorerForm

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
    End Sub
#End Region

    ''' <summary>
    ''' Windows Forms expects its UI thread to be single-threaded apartment, hence STAThread.
    ''' Passing the class name to Application.Run uses the Visual Basic default form instance, so
    ''' the running window is that shared instance.
    ''' </summary>
    <STAThread()> Public Shared Overloads Sub Main()
        System.Windows.Forms.Application.Run(ArenaExplorerForm)
    End Sub

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaExplorerFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' The empty category here contrasts with GetParentNode, which builds per-category list forms
    ''' by passing the category name.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateVariableListForm() As VariableListForm
        Get
            Return New ArenaVariableListForm(Me, "")
        End Get
    End Property

    ''' <summary>
    ''' Both strings are empty here. GetParentNode fills the first with a category, and the second
    ''' with a data type, for the list forms of its sub-nodes.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateOutputVariableListForm() As OutputVariableListForm
        Get
            Return New ArenaOutputVariableListForm(Me, "", "")
        End Get
    End Property

    Protected Overrides ReadOnly Property CreateConstraintForm() As ConstraintForm
        Get
            Return New ArenaConstraintForm(Me)
        End Get
    End Property

    Protected Overrides Function CreateObjectiveForm() As ObjectiveEditor
        Return New ArenaObjectiveEditor(Me)
    End Function

    'Return an ArenaVariableForm.
    Protected Overrides Function CreateVariableForm() As VariableForm
        Return New ArenaVariableForm(Me)
    End Function

    Protected Overrides Function CreateSolutionForm() As SolutionForm
        Return New ArenaSolutionForm(Me)
    End Function

    ''' <summary>
    ''' Solution and post-optimization forms receive m_ProblemDefn itself, the same problem
    ''' definition object the AddArrayElement methods change.
    ''' </summary>
    Protected Overrides Function CreateOneSolutionForm(ByVal solution As Integer, ByVal opt As Optimization) As DisplayOneSolutionForm
        Return New ArenaDisplayOneSolutionForm(Me, m_ProblemDefn, solution, opt)
    End Function

    Protected Overrides Function CreatePostOptimizationForm(ByVal opt As Optimization) As PostOptimizationForm
        Return New ArenaPostOptimizationForm(Me, m_ProblemDefn, opt)
    End Function

    Protected Overrides Function CreateOptionsForm() As OptionsForm
        Return New ArenaOptionsForm(Me)
    End Function

    Protected Overrides Function CreateSolutionEditor() As SolutionEditorForm
        Return New ArenaSolutionEditorForm(Me)
    End Function

    ''' <summary>
    ''' Returns the tree node under which obj belongs and creates category nodes on demand. Each
    ''' created node is wrapped in an ExplorerNode with its own list form and added to m_Explorer.
    ''' Types not handled here fall back to the base implementation. On an exception the message is
    ''' shown and Nothing is returned, because node is assigned only in the output-variable branch.
    ''' </summary>
    Protected Overrides Function GetParentNode(ByVal obj As Object) As TreeNode
        Dim node As TreeNode

        Try
            If TypeOf (obj) Is DecisionVariable Then
                'If object is of type DecisionVariable, return its Category
                Dim tree As TreeNodeCollection = m_Explorer.Item(m_VariablesNodeIndex).Node.Nodes
                Dim sub_category As System.Windows.Forms.TreeNode
                ' The category text is both the node label and the key FindSubNode matches on, so
                ' two categories that differ only in case get separate nodes.
                Dim category As String = CType(obj, DecisionVariable).SimulationVar.Category
                sub_category = Me.FindSubNode(category, tree)
                If Not (sub_category Is Nothing) Then
                    Return sub_category
                Else
                    'Create a sub-node for this category
                    sub_category = New System.Windows.Forms.TreeNode(category)
                    ' The Tag holds the variable that first caused this category node to be
                    ' created, not the category itself.
                    sub_category.Tag = obj
                    Dim new_node As ExplorerNode = New ExplorerNode
                    new_node.Node = sub_category
                    ' The list form for this node receives the same category string used for the
                    ' label.
                    new_node.NodeForm = New ArenaVariableListForm(Me, category)
                    m_Explorer.Add(new_node)

                    AddNodeAlphabetically(sub_category, tree)
                    Return sub_category
                End If
            ElseIf TypeOf (obj) Is DecisionVariableCollection Then
                ' If a Variable group, return Category if all the group element have the same category
                ' or the variable root if one element has a different category
                Dim var_group As DecisionVariableCollection = CType(obj, DecisionVariableCollection)
                Dim tree As TreeNodeCollection
                ' The first element sets the expected category. An empty group makes this index
                ' throw, which the Catch turns into a shown error and a Nothing result.
                Dim category As String = var_group(0).SimulationVar.Category
                Dim der_var As DecisionVariable
                Dim sub_category As TreeNode

                For Each der_var In var_group
                    If Not String.Equals(category, der_var.SimulationVar.Category) Then
                        ' A group with mixed categories cannot sit under one category, so it goes
                        ' on the variables root. For example, elements in "Resources" and "Queues"
                        ' return the root node itself.
                        Return Me.m_Explorer.Item(m_VariablesNodeIndex).Node
                    End If
                Next

                tree = Me.m_Explorer.Item(m_VariablesNodeIndex).Node.Nodes
                ' Unlike the single-variable branch, this only looks the node up. If no variable
                ' of that category has created its node yet, the result is Nothing.
                sub_category = Me.FindSubNode(category, tree)
                Return sub_category
            ElseIf TypeOf (obj) Is OutputVariable Then
                'If object is of type OutputVariable(for Arena 'SimulationOutput'), add it to the tree
                Dim sim_output As SimulationOutput = CType(obj, OutputVariable).SimulationOutput
                ' Outputs get two levels: Category below the outputs root, then DataType below
                ' that. For example, an output with Category "Entity 1" and DataType "Time" ends
                ' up under the outputs root, then "Entity 1", then "Time", and either node is
                ' created if it is missing.
                Dim tree As TreeNodeCollection = Me.m_Explorer.Item(Me.m_OutputsNodeIndex).Node.Nodes
                Dim sub_category As System.Windows.Forms.TreeNode
                sub_category = Me.FindSubNode(sim_output.Category, tree)
                If sub_category Is Nothing Then
                    ' If the response type is not present create a new node
                    sub_category = New System.Windows.Forms.TreeNode(sim_output.Category)
                    sub_category.Tag = obj

                    Dim new_node As ExplorerNode = New ExplorerNode
                    new_node.Node = sub_category
                    new_node.NodeForm = New ArenaOutputVariableListForm(Me, sim_output.Category, "")
                    m_Explorer.Add(new_node)

                    'Add the Category name alphabetically
                    AddNodeAlphabetically(sub_category, tree)
                End If

                'Sub-Categorize by Data Type
                tree = sub_category.Nodes
                ' tree now points at the category node's children, so the data-type search and any
                ' insert happen one level down. The same data-type label under two categories
                ' therefore yields two separate nodes.
                sub_category = FindSubNode(sim_output.DataType, tree)

                If sub_category Is Nothing Then
                    'If the subcategory is not present, create a new node
                    sub_category = New System.Windows.Forms.TreeNode(sim_output.DataType)
                    sub_category.Tag = obj

                    Dim new_node As ExplorerNode = New ExplorerNode
                    new_node.Node = sub_category
                    ' This list form receives both the category and the data type, while the one
                    ' created for the category node above receives only the category.
                    new_node.NodeForm = New ArenaOutputVariableListForm(Me, sim_output.Category, sim_output.DataType)
                    m_Explorer.Add(new_node)

                    'Add the Parent Category name alphabetically
                    AddNodeAlphabetically(sub_category, tree)
                End If

                ' Only this branch assigns node; the other handled branches return directly.
                node = sub_category
            Else
                Return MyBase.GetParentNode(obj)
            End If
        Catch exc As Exception
            OptQuestEx.ShowException(exc)
        End Try

        Return node
    End Function

    '   Return subnode of a tree node collection having the nodeLabel. If not found 
    '   return Nothing
    Protected Function FindSubNode(ByVal nodeLabel As String, ByVal subTree As TreeNodeCollection) As TreeNode
        ' Scans only the direct children, with the ordinal, case-sensitive String.Equals. The
        ' first match wins, so a later node with a duplicate label is never found. An empty
        ' collection gives Nothing.
        Try
            For Each node As TreeNode In subTree
                If String.Equals(nodeLabel, node.Text) Then
                    Return node
                End If
            Next

            Return Nothing
        Catch exc As Exception
            OptQuestEx.ShowException(exc)
        End Try

        Return Nothing
    End Function

    'Adds an element of the array variable to the treeview
    Public Overloads Sub AddArrayElementVariable(ByVal theVar As DecisionVariable, ByVal index1 As Integer, ByVal index2 As Integer)
        ' Builds one concrete element (index1, index2) from an array template: the template is
        ' copied, indexed and named, then checked against the existing array elements. If an equal
        ' element exists, the copy is passed to DeleteVariable and the existing element is shown
        ' instead. Repeated calls with the same indices therefore add nothing new to the tree.
        Dim newVar As DecisionVariable
        Dim isNew As Boolean = True
        Dim tmpVar As DecisionVariable
        Try
            newVar = Me.m_ProblemDefn.CopyVariable(theVar)
            ' The current time in ticks serves as the copy's VarID.
            newVar.VarID = DateTime.Now.Ticks
            newVar.SimulationVar.Dim1 = index1
            newVar.SimulationVar.Dim2 = index2
            newVar.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAYELEMENT
            ' Runs after the indices and element type are set, so it sees their final values. The
            ' display name read next comes from the same SimulationVar.
            newVar.SimulationVar.CalculateSymbolNumber()
            newVar.Name = newVar.SimulationVar.DisplayName
            newVar.Included = True
            'Verify that the new variable that was added was not already present
            For Each tmpVar In m_ProblemDefn.DecisionVars
                ' The copy is skipped by reference, so it can never count as its own duplicate.
                If tmpVar IsNot newVar Then
                    ' Only other array elements are compared. Whole arrays and single variables
                    ' are never treated as duplicates of an element.
                    If tmpVar.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAYELEMENT Then
                        If tmpVar.SimulationVar.Equals(newVar.SimulationVar) Then
                            'If already present, delete the new element
                            m_ProblemDefn.DeleteVariable(newVar)
                            newVar = tmpVar
                            isNew = False
                            Exit For
                        End If
                    End If
                End If
            Next
            'If not present, add it to the tree view
            If isNew Then
                AddObjectToTree(newVar)
            End If
            ' Runs for both new and reused elements, so the list view shows the element the
            ' indices refer to either way.
            AddObjectToListView(newVar)
        Catch exc As System.Exception
            OptQuestEx.ShowException(exc)
        End Try
    End Sub

    'Adds an element of the array Output to the treeview
    Public Overloads Sub AddArrayElementOutputVariable(ByVal theVar As OutputVariable, ByVal index1 As Integer, ByVal index2 As Integer)
        ' Follows the same steps as AddArrayElementVariable, but for output variables: no VarID is
        ' assigned and no symbol number is recalculated. Duplicates are found with
        ' SimulationOutput.Equals among the other array elements.
        Dim newVar As OutputVariable
        Dim isNew As Boolean = True
        Dim tmpVar As OutputVariable
        Try
            newVar = Me.m_ProblemDefn.CopyOutputVariable(theVar)
            newVar.SimulationOutput.Dim1 = index1
            newVar.SimulationOutput.Dim2 = index2
            newVar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAYELEMENT
            newVar.Name = newVar.SimulationOutput.DisplayName
            newVar.Included = True
            'Verify that the new variable that was added was not already present
            For Each tmpVar In m_ProblemDefn.OutputVars
                If tmpVar IsNot newVar Then
                    ' Only other array elements are compared with the
                    ' copy.
                    If tmpVar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAYELEMENT Then
                        If tmpVar.SimulationOutput.Equals(newVar.SimulationOutput) Then
                            'If already present, delete the new element
                            m_ProblemDefn.DeleteOutputVariable(newVar)
                            isNew = False
                            newVar = tmpVar
                            Exit For
                        End If
                    End If
                End If
            Next
            'If not present, add it to the tree view
            If isNew Then
                AddObjectToTree(newVar)
            End If
            AddObjectToListView(newVar)
        Catch exc As System.Exception
            OptQuestEx.ShowException(exc)
        End Try
    End Sub

End Class
