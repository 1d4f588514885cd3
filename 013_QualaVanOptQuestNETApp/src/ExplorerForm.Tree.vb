' Keeps a TreeView and the list m_Explorer in step, where each ExplorerNode pairs a tree node with
' the form shown for it. Result nodes are found through index fields such as m_SolutionsNodeIndex,
' m_PostOptNodeIndex, m_AdvOptNodeIndex and m_EFNodeIndex, where -1 means the node is absent. Each
' optimization run follows the same order: set the menus to the optimize state, swap or prepare
' the forms, call into m_opt, refresh the result forms, and restore the edit state in Finally.
' Model objects (decision variables, outputs, constraints, objectives and suggested solutions) are
' mirrored both as tree nodes under a group node, tagged with the object, and as rows in the
' matching list form. Most methods catch exceptions and show them through OptQuestEx.ShowException
' instead of passing them to the caller.
Option Strict On
Option Explicit On 
Imports System.Resources

Imports QualaVan.OptQuestNET
Imports com.qualavan.optquest

Partial Public Class ExplorerForm
    Inherits System.Windows.Forms.Form

    '=======================================================================
    '
    ' Protected variables
    '
    '=======================================================================

    'Protected m_SuggestionsNodeIndex As Integer
    'Protected m_OutputsNodeIndex As Integer
    'Protected m_ConstraintsNodeIndex As Integer
    'Protected m_ObjectivesNodeIndex As Integer
    'Protected m_OptionsNodeIndex As Integer
    'Protected m_SolutionsNodeIndex As Integer
    'Protected m_PostOptNodeIndex As Integer
    'Protected m_AdvOptNodeIndex As Integer
    'Protected m_EFNodeIndex As Integer

    ' ======================================================================
    '
    '                           Optimization support
    '
    ' ======================================================================
    Public Overloads Sub RunMoreIterations(ByVal numIterations As Integer)
        ' The old best-solution nodes must be removed before the run, because
        ' AddPostOptimizationNode afterwards always adds a new best-solutions node.
        Try
            ' Switch to the solution page, update the explorer,
            ' remove all the currently-defined best solutions
            SelectNodeInTree(m_Explorer.Item(m_SolutionsNodeIndex).Node)
            UpdateExplorer()
            RemoveBestSolutionsNodes()

            ' Menus stay in the optimize state only for the length of the run. The Finally block
            ' puts them back into the edit state whether the run succeeds or throws.
            EnableMenusAndToolbar(ExplorerState.EXP_OPTIMIZE)
            m_opt.RunMoreIterations(numIterations)
            ' The best-solutions node is added only when RunMoreIterations returns normally. If it
            ' throws, control jumps to the Catch and no node is added.
            AddPostOptimizationNode(m_opt)

        Catch ex As Exception
            ' The exception is shown to the user and not rethrown, so callers never see a failed
            ' run as an exception.
            OptQuestEx.ShowException(ex)
        Finally
            EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the solutions node's form for a fresh additional-replications form, runs the extra
    ''' replications through m_opt, and then tells both the replications form and the best-solutions
    ''' form that the run is over. The solutions and post-optimization indices are used without a -1
    ''' check, so both nodes are expected to exist already.
    ''' </summary>
    Public Overloads Sub RunMoreReplications(ByVal numReplications As Integer, ByVal numSolutions As Integer)
        Try
            EnableMenusAndToolbar(ExplorerState.EXP_OPTIMIZE)

            ' OptQuest closes the solution form, so do we.
            m_Explorer.Item(m_SolutionsNodeIndex).NodeForm.Close()

            ' Save the existing iteration progress displays and disable graphing
            m_opt.DisplaySubroutine = Nothing
            ' The display, status and rank-and-select callbacks on m_opt are set to Nothing, so
            ' the forms used before this run stop receiving progress calls from it.
            m_opt.StatusSubroutine = Nothing
            m_opt.RankAndSelectDisplaySubroutine = Nothing

            ' Create a new replications form and add it to the explorer
            m_opt.ReplicationSolutionCount = numSolutions
            ' The new form replaces the closed one in the same explorer entry, so the tree node
            ' and its index stay the same. FormDisplayed goes back to False because this form has
            ' not been shown yet.
            m_Explorer.Item(m_SolutionsNodeIndex).NodeForm = CreationAdditionalReplicationsForm(m_opt)
            m_Explorer.Item(m_SolutionsNodeIndex).FormDisplayed = False

            ' Switch to the solution page, update the explorer
            SelectNodeInTree(m_Explorer.Item(m_SolutionsNodeIndex).Node)
            UpdateExplorer()

            ' Disable the option to add more solutions
            CType(m_Explorer.Item(m_PostOptNodeIndex).NodeForm, PostOptimizationForm).DisableMoreSolutions()

            ' Run the additional replications
            m_opt.RunMoreReplications(numReplications, numSolutions)
            CType(m_Explorer.Item(m_SolutionsNodeIndex).NodeForm, AddReplicationsForm).ReplicationsComplete()
            CType(m_Explorer.Item(m_PostOptNodeIndex).NodeForm, PostOptimizationForm).RefreshBestSolutions()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as RunMoreReplications, but stores a RankAndSelectForm and clears the
    ''' replication display callback instead of the rank-and-select one. IZone, probability,
    ''' maxReplications and numSolutions are passed to m_opt.RunRankAndSelect unchanged.
    ''' </summary>
    Public Overloads Sub RunRankAndSelect(ByVal IZone As Double, ByVal probability As Double, ByVal maxReplications As Integer, ByVal numSolutions As Integer)
        Try
            EnableMenusAndToolbar(ExplorerState.EXP_OPTIMIZE)

            ' OptQuest closes the solution form, so do we.
            m_Explorer.Item(m_SolutionsNodeIndex).NodeForm.Close()

            ' Save the existing iteration progress displays and disable graphing
            m_opt.DisplaySubroutine = Nothing
            m_opt.StatusSubroutine = Nothing
            m_opt.ReplicationDisplaySubroutine = Nothing

            ' Create a new rank and select form and add it to the explorer
            m_opt.RankSelectSolutionCount = numSolutions
            m_Explorer.Item(m_SolutionsNodeIndex).NodeForm = CreateRankSelectForm(m_opt)
            m_Explorer.Item(m_SolutionsNodeIndex).FormDisplayed = False

            ' Switch to the solution page, update the explorer
            SelectNodeInTree(m_Explorer.Item(m_SolutionsNodeIndex).Node)
            UpdateExplorer()

            ' Disable the option to add more solutions
            CType(m_Explorer.Item(m_PostOptNodeIndex).NodeForm, PostOptimizationForm).DisableMoreSolutions()

            ' Run the rank and select
            m_opt.RunRankAndSelect(IZone, probability, maxReplications, numSolutions)
            CType(m_Explorer.Item(m_SolutionsNodeIndex).NodeForm, RankAndSelectForm).RankAndSelectComplete()
            CType(m_Explorer.Item(m_PostOptNodeIndex).NodeForm, PostOptimizationForm).RefreshBestSolutions()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
        End Try
    End Sub


    ' ======================================================================
    '
    '                           Tree management
    '
    ' ======================================================================
    Protected Sub RemoveSolutions()
        ' Clears all optimization results but keeps the solutions entry itself.
        ' AddOptimizationNode depends on this, because right after calling this method it reuses
        ' that entry with a new form.
        Try
            If m_Explorer.Count = 0 Then Exit Sub

            If m_SolutionsNodeIndex = -1 Then Exit Sub

            ' Close any best-solutions forms
            RemoveBestSolutionsNodes()

            ' Remove the efficient frontier & one solution nodes
            Dim node As ExplorerNode
            ' Only an index above zero has its form closed and cleared. The entry and its tree
            ' node stay in both the tree and m_Explorer.
            If m_SolutionsNodeIndex > 0 Then
                node = m_Explorer.Item(m_SolutionsNodeIndex)
                node.NodeForm.Close()
                node.NodeForm = Nothing
            End If

            ' The efficient-frontier node is removed completely, unlike the solutions node.
            ' Resetting m_EFNodeIndex to -1 lets AddEfficientFrontiernNode build a new one later.
            If (m_EFNodeIndex <> -1) Then
                node = m_Explorer.Item(m_EFNodeIndex)
                node.NodeForm.Close()
                node.Node.Tag = Nothing
                node.Node.Remove()
                m_Explorer.RemoveAt(m_EFNodeIndex)
                m_EFNodeIndex = -1
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every one-solution detail node, then the post-optimization node and the
    ''' advanced-optimization node. Each removed entry is closed, untagged, removed from the tree
    ''' and removed from m_Explorer. m_EFNodeIndex is shifted down whenever an entry before it is
    ''' removed.
    ''' </summary>
    Protected Sub RemoveBestSolutionsNodes()
        Try
            If m_Explorer.Count = 0 Then Exit Sub

            ' Remove the solution detail nodes. This cannot be done
            ' in forward order because the node indices change as 
            ' nodes are removed.
            Dim node As ExplorerNode
            Dim i As Integer

            ' Example: with entries [A, B(detail), C(detail), EF] at indices 0 to 3, the loop runs
            ' from 3 down to 0. It removes C at index 2 and then B at index 1, and m_EFNodeIndex
            ' goes from 3 to 2 to 1, still pointing at EF.
            For i = m_Explorer.Count - 1 To 0 Step -1
                node = m_Explorer.Item(i)
                If TypeOf node.NodeForm Is DisplayOneSolutionForm Then
                    node.NodeForm.Close()
                    node.Node.Tag = Nothing
                    node.Node.Remove()
                    m_Explorer.RemoveAt(i)
                    ' RemoveAt shifts every later entry down by one, so the stored
                    ' efficient-frontier index must shift with them.
                    If m_EFNodeIndex > i Then m_EFNodeIndex -= 1
                End If
            Next

            ' Remove the post-optimization node
            If (m_PostOptNodeIndex <> -1) Then
                ' The post-optimization entry is found by the type of its form. m_PostOptNodeIndex
                ' only decides whether the search runs at all.
                For i = m_Explorer.Count - 1 To 0 Step -1
                    node = m_Explorer.Item(i)
                    If TypeOf node.NodeForm Is PostOptimizationForm Then
                        node.NodeForm.Close()
                        node.Node.Tag = Nothing
                        node.Node.Remove()
                        m_Explorer.RemoveAt(i)
                        If m_EFNodeIndex > i Then m_EFNodeIndex -= 1
                    End If
                Next

                ' Reset to -1 so the next AddPostOptimizationNode records a new index.
                m_PostOptNodeIndex = -1
            End If

            If (m_AdvOptNodeIndex <> -1) Then
                For i = m_Explorer.Count - 1 To 0 Step -1
                    node = m_Explorer.Item(i)
                    ' As with the post-optimization node, the advanced entry is matched by form
                    ' type, and m_AdvOptNodeIndex is only checked against -1 and then reset.
                    If TypeOf node.NodeForm Is AdvancedOptimizationForm Then
                        node.NodeForm.Close()
                        node.Node.Tag = Nothing
                        node.Node.Remove()
                        m_Explorer.RemoveAt(i)
                        If m_EFNodeIndex > i Then m_EFNodeIndex -= 1
                    End If
                Next

                m_AdvOptNodeIndex = -1
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' On the first call, creates the solutions group node at the top level of the tree. On later
    ''' calls, it clears the old results through RemoveSolutions and gives the existing entry a new
    ''' SolutionForm. Either way, the form is wired to the problem and the optimizer, then shown and
    ''' selected.
    ''' </summary>
    Protected Sub AddOptimizationNode()
        Try
            ' Add the node if it doesn't exist, replace the existing form if it does.
            Dim node As ExplorerNode
            If m_SolutionsNodeIndex = -1 Then
                ' The node label is read from the resource set named by MyStrings in this form's
                ' assembly. The other Add methods here use the same lookup.
                Dim resMgr As New ResourceManager(MyStrings, Me.GetType.Assembly)
                Dim t As New TreeNode(resMgr.GetString("STR_OPTIMIZATIONNODE"))
                TreeView1.Nodes.Add(t)

                node = New ExplorerNode
                node.Node = t
                node.NodeForm = CreateSolutionForm()
                ' The value returned by Add is stored as the entry's index, and later code uses it
                ' with m_Explorer.Item.
                m_SolutionsNodeIndex = m_Explorer.Add(node)
            Else
                RemoveSolutions()

                node = m_Explorer.Item(m_SolutionsNodeIndex)
                node.NodeForm = CreateSolutionForm()
            End If
            ' OptProblem and Opt are set before Show, so the form already has both when it first
            ' appears.
            CType(node.NodeForm, SolutionForm).OptProblem = m_ProblemDefn
            CType(node.NodeForm, SolutionForm).Opt = m_opt
            node.NodeForm.Show()
            node.FormDisplayed = True
            ResizeForms()
            SelectNodeInTree(node.Node)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps at most one efficient-frontier node. If one already exists, that node is selected and
    ''' nothing is created. A newly created node is added at the top level and is not selected.
    ''' </summary>
    Protected Sub AddEfficientFrontiernNode()
        Try
            Dim resMgr As New ResourceManager(MyStrings, Me.GetType.Assembly)

            If m_EFNodeIndex > -1 Then
                SelectNodeInTree(m_Explorer.Item(m_EFNodeIndex).Node)
                Return
            End If

            Dim t As New TreeNode(resMgr.GetString("STR_EFFICIENTFRONTIER"))
            t.Tag = Nothing
            TreeView1.Nodes.Add(t)

            Dim node As New ExplorerNode
            node.Node = t
            node.NodeForm = CreateEfficientFrontierForm(m_opt)
            ' SetDisplays is called on the new form before the entry is stored in m_Explorer.
            CType(node.NodeForm, EfficientFrontierForm).SetDisplays()
            node.FormDisplayed = False
            m_EFNodeIndex = m_Explorer.Add(node)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    '-------------- CreateSolutionForm ----------------------------------
    '   
    '   Function for creating the Solution Form. Derived explorers may
    '   override it to create a form inherited from SolutionForm.
    '
    '--------------------------------------------------------------------
    Protected Overridable Function CreateSolutionForm() As SolutionForm
        Return New SolutionForm(Me)
    End Function
    ''' <summary>
    ''' Each Create factory below is Overridable, so a derived explorer can return a subclass.
    ''' Callers cast the result back to the declared form type, which any override still returns.
    ''' </summary>
    Protected Overridable Function CreationAdditionalReplicationsForm(ByVal opt As Optimization) As AddReplicationsForm
        Return New AddReplicationsForm(Me, opt)
    End Function
    Protected Overridable Function CreateRankSelectForm(ByVal opt As Optimization) As RankAndSelectForm
        Return New RankAndSelectForm(Me, opt)
    End Function
    ''' <summary>
    ''' solution is the rank passed to AddOneSolutionDetailNode, and it also becomes the new tree
    ''' node's Tag there.
    ''' </summary>
    Protected Overridable Function CreateOneSolutionForm(ByVal solution As Integer, ByVal opt As Optimization) As DisplayOneSolutionForm
        Return New DisplayOneSolutionForm(Me, m_ProblemDefn, solution, opt)
    End Function
    Protected Overridable Function CreatePostOptimizationForm(ByVal opt As Optimization) As PostOptimizationForm
        Return New PostOptimizationForm(Me, m_ProblemDefn, opt)
    End Function
    Protected Overridable Function CreateAdvancedOptimizationForm(ByVal opt As Optimization) As AdvancedOptimizationForm
        Return New AdvancedOptimizationForm(Me, m_ProblemDefn, opt)
    End Function
    Protected Overridable Function CreateEfficientFrontierForm(ByVal opt As Optimization) As EfficientFrontierForm
        Return New EfficientFrontierForm(Me, m_ProblemDefn, opt)
    End Function
    ''' <summary>
    ''' Adds the best-solutions node at the top level of the tree, and selects it. One-solution
    ''' detail nodes are later nested under this node by AddOneSolutionDetailNode.
    ''' </summary>
    Protected Sub AddPostOptimizationNode(ByVal opt As Optimization)
        Try
            Dim resMgr As New ResourceManager(MyStrings, Me.GetType.Assembly)

            Dim previousNode As TreeNode = m_Explorer.Item(m_SolutionsNodeIndex).Node
            Dim t As New TreeNode(resMgr.GetString("STR_BESTSOLUTIONS"))
            t.Tag = Nothing
            TreeView1.Nodes.Add(t)

            Dim node As New ExplorerNode
            node.Node = t
            node.NodeForm = CreatePostOptimizationForm(opt)
            node.FormDisplayed = False
            m_PostOptNodeIndex = m_Explorer.Add(node)

            SelectNodeInTree(t)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless SimulationIF reports support for additional replications. Keeps at most
    ''' one advanced-optimization node, and selects the existing node instead of adding a second.
    ''' </summary>
    Public Sub AddAdvancedOptimizationNode()
        Try
            If Not SimulationIF.SupportsAdditionalReplications Then Return

            Dim resMgr As New ResourceManager(MyStrings, Me.GetType.Assembly)

            If m_AdvOptNodeIndex > -1 Then
                SelectNodeInTree(m_Explorer.Item(m_AdvOptNodeIndex).Node)
                Return
            End If

            Dim t As New TreeNode(resMgr.GetString("STR_ADVOPTIMIZATION"))
            t.Tag = Nothing
            TreeView1.Nodes.Add(t)

            Dim node As New ExplorerNode
            node.Node = t
            node.NodeForm = CreateAdvancedOptimizationForm(m_opt)
            node.FormDisplayed = False
            m_AdvOptNodeIndex = m_Explorer.Add(node)

            SelectNodeInTree(t)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Detail nodes are children of the best-solutions node, and each is tagged with its solution
    ''' number. A request for a number that already has a child just selects that child. For
    ''' example, if opt.GetNthBestSolution(solution) came from iteration 37, the label is the
    ''' STR_ONESOLUTION text followed by " 37".
    ''' </summary>
    Public Sub AddOneSolutionDetailNode(ByVal solution As Integer, ByVal opt As Optimization)
        Try
            Dim resMgr As New ResourceManager(MyStrings, Me.GetType.Assembly)
            Dim previousNode As TreeNode = m_Explorer.Item(m_PostOptNodeIndex).Node
            Dim tempNode As TreeNode

            For Each tempNode In previousNode.Nodes
                ' Every child of the best-solutions node is added by this method with an Integer
                ' Tag, so CInt converts each tag back to its number.
                If CInt(tempNode.Tag) = solution Then
                    SelectNodeInTree(tempNode)
                    Return
                End If
            Next

            Dim displaySoln As COptQuestSolution = opt.GetNthBestSolution(solution)
            Dim nodeName As String = resMgr.GetString("STR_ONESOLUTION") & " " & displaySoln.GetIteration.ToString
            Dim t As New TreeNode(nodeName)
            t.Tag = solution
            previousNode.Nodes.Add(t)
            previousNode.Expand()

            Dim node As New ExplorerNode
            node.Node = t
            node.NodeForm = CreateOneSolutionForm(solution, opt)
            node.FormDisplayed = False
            ' No index is stored for detail entries. RemoveBestSolutionsNodes finds them later by
            ' their DisplayOneSolutionForm type.
            m_Explorer.Add(node)

            SelectNodeInTree(node.Node)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Searches only the direct children of the object's group node, and compares Tag by reference,
    ''' not by name. For an object of a type GetParentNode does not map, parentNode is Nothing, so
    ''' the resulting exception is shown and Nothing is returned.
    ''' </summary>
    Protected Function FindNodeInTree(ByVal obj As Object) As TreeNode
        Try
            Dim parentNode As TreeNode = GetParentNode(obj)
            Dim tempNode As TreeNode

            For Each tempNode In parentNode.Nodes
                If tempNode.Tag Is obj Then Return tempNode
            Next
            Return Nothing

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
        Return Nothing
    End Function

    '-------------- GetParentNode ----------------------------------
    '   
    '   Figure out which group node holds the passed object
    '
    '--------------------------------------------------------------------
    Protected Overridable Function GetParentNode(ByVal obj As Object) As TreeNode
        ' Checks run in order, and the first match wins. A DecisionVariableCollection shares the
        ' variables group with single variables. Options and suggested solutions each have their
        ' own group. Any other type gives Nothing.
        If TypeOf obj Is DecisionVariable Then Return m_Explorer.Item(m_VariablesNodeIndex).Node
        If TypeOf obj Is DecisionVariableCollection Then Return m_Explorer.Item(m_VariablesNodeIndex).Node
        If TypeOf obj Is OutputVariable Then Return m_Explorer.Item(m_OutputsNodeIndex).Node
        If TypeOf obj Is Constraint Then Return m_Explorer.Item(m_ConstraintsNodeIndex).Node
        If TypeOf obj Is Objective Then Return m_Explorer.Item(m_ObjectivesNodeIndex).Node
        If TypeOf obj Is Options Then Return m_Explorer.Item(m_OptionsNodeIndex).Node
        If TypeOf obj Is SuggestedSolution Then Return m_Explorer.Item(m_SuggestionsNodeIndex).Node
        Return Nothing
    End Function

    '-------------- GetListViewContaining ----------------------------------
    '   
    '   Find the explorer node that contains the passed object
    '
    '--------------------------------------------------------------------
    Protected Overridable Function GetListViewContaining(ByVal obj As Object) As Form
        ' Finds the form by matching the group tree node by reference against each entry in
        ' m_Explorer, and returns Nothing when no entry holds that node.
        Dim parentNode As TreeNode = GetParentNode(obj)
        Dim ExplorerNode As ExplorerNode

        For Each ExplorerNode In m_Explorer
            If ExplorerNode.Node Is parentNode Then Return ExplorerNode.NodeForm
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses the node text by type: NodeLabel for variables and outputs, and Name for
    ''' constraints, objectives and suggested solutions. A decision variable whose AllowInclude is
    ''' False gets no tree node at all. The new node is tagged with obj, so FindNodeInTree can find
    ''' it again by reference.
    ''' </summary>
    Protected Sub AddObjectToTree(ByVal obj As Object)
        Dim s As String = ""

        Try
            If TypeOf obj Is DecisionVariable Then
                With CType(obj, DecisionVariable)
                    If .AllowInclude Then
                        s = .NodeLabel
                    Else
                        Return
                    End If
                End With
            ElseIf TypeOf obj Is OutputVariable Then
                s = CType(obj, OutputVariable).NodeLabel
            ElseIf TypeOf obj Is Constraint Then
                s = CType(obj, Constraint).Name
            ElseIf TypeOf obj Is Objective Then
                s = CType(obj, Objective).Name
            ElseIf TypeOf obj Is SuggestedSolution Then
                s = CType(obj, SuggestedSolution).Name
            End If

            Dim node As New TreeNode(s)
            node.Tag = obj
            Dim groupNode As TreeNode = GetParentNode(obj)
            AddNodeAlphabetically(node, groupNode.Nodes)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Variables and outputs are sent to every form of the matching list type found in m_Explorer.
    ''' Constraints, objectives and suggested solutions go only to the form that owns their group
    ''' node, and nothing happens if there is no such form.
    ''' </summary>
    Protected Sub AddObjectToListView(ByVal obj As Object)
        Try
            If TypeOf obj Is DecisionVariable Then
                Dim ExplorerNode As ExplorerNode
                For Each ExplorerNode In m_Explorer
                    If TypeOf ExplorerNode.NodeForm Is VariableListForm Then
                        CType(ExplorerNode.NodeForm, VariableListForm).AddVariableToList(CType(obj, DecisionVariable))
                    End If
                Next

            ElseIf TypeOf obj Is OutputVariable Then
                Dim ExplorerNode As ExplorerNode
                For Each ExplorerNode In m_Explorer
                    If TypeOf ExplorerNode.NodeForm Is OutputVariableListForm Then
                        CType(ExplorerNode.NodeForm, OutputVariableListForm).AddOutputVariableToList(CType(obj, OutputVariable))
                    End If
                Next

            ElseIf TypeOf obj Is Constraint Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, ConstraintListForm).AddConstraintToList(CType(obj, Constraint))

            ElseIf TypeOf obj Is Objective Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, ObjectiveListForm).AddObjectiveToList(CType(obj, Objective))

            ElseIf TypeOf obj Is SuggestedSolution Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, SuggestedSolutionsForm).AddSolutionToList(CType(obj, SuggestedSolution))

            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Acts only on constraints, objectives and suggested solutions, and returns early for any
    ''' other type. When the node's text no longer matches the object's name, the text is changed
    ''' and the node may be moved within its group.
    ''' </summary>
    Protected Sub UpdateObjectInTree(ByVal obj As Object)
        If obj Is Nothing Then Return

        Try
            Dim name As String

            If TypeOf obj Is Constraint Then
                name = CType(obj, Constraint).Name
            ElseIf TypeOf obj Is Objective Then
                name = CType(obj, Objective).Name
            ElseIf TypeOf obj Is SuggestedSolution Then
                name = CType(obj, SuggestedSolution).Name
            Else
                Return
            End If

            Dim selectedNode As TreeNode = FindNodeInTree(obj)
            If Not (selectedNode Is Nothing) Then
                If String.Compare(selectedNode.Text, name) <> 0 Then

                    ' The name has changed.
                    selectedNode.Text = name

                    ' Sort the changed node correctly into the tree.
                    ' First we must find out which sub-node we are in
                    Dim groupNode As TreeNode = GetParentNode(obj)
                    Dim oldPosition As Integer = groupNode.Nodes.IndexOf(selectedNode)

                    ' Now find order correctly. First, determine which
                    ' node we should be before
                    Dim i As Integer
                    ' The first other node whose text sorts after the new name decides the move.
                    ' If the renamed node already sits before that node, it stays where it is.
                    ' Otherwise it is moved to that index. Example: in [Apple, Cherry, Date],
                    ' renaming Date to "Aardvark" gives a first larger node at index 0, which is
                    ' before the old position 2, so the node moves to index 0.
                    For i = 0 To groupNode.Nodes.Count - 1
                        If i <> oldPosition Then
                            If String.Compare(selectedNode.Text, groupNode.Nodes.Item(i).Text) < 0 Then

                                ' Node is in the correct place
                                If oldPosition < i Then Return

                                ' Node is before the current entry in the list.
                                ' First delete the node from the tree
                                m_deletingTreeNode = True
                                ' m_deletingTreeNode is set for the remove and reinsert. The
                                ' Finally block clears it again, so the flag cannot stay set after
                                ' an exception.
                                groupNode.Nodes.Remove(selectedNode)

                                ' Insert the node in the correct spot.
                                groupNode.Nodes.Insert(i, selectedNode)
                                m_deletingTreeNode = False
                                Return

                            End If
                        End If
                    Next

                    ' The last node must go at the end of the list
                    ' First delete the node from the tree
                    m_deletingTreeNode = True
                    ' Reached when no other node sorts after the new name, so the renamed node is
                    ' moved to the end of its group.
                    groupNode.Nodes.Remove(selectedNode)

                    ' Insert the node in the correct spot.
                    groupNode.Nodes.Add(selectedNode)
                    m_deletingTreeNode = False
                End If
            Else
                Dim s As String = "Node " & name & " not found"
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)

        Finally
            m_deletingTreeNode = False
        End Try
    End Sub
    ''' <summary>
    ''' Decision variables are updated in every VariableListForm. An OutputVariable matches its own
    ''' empty branch, so no list is updated for it. The other three types go to the single form that
    ''' owns their group.
    ''' </summary>
    Protected Sub UpdateObjectInListView(ByVal obj As Object)
        If obj Is Nothing Then Return

        Try
            If TypeOf obj Is DecisionVariable Then
                Dim ExplorerNode As ExplorerNode
                For Each ExplorerNode In m_Explorer
                    If TypeOf ExplorerNode.NodeForm Is VariableListForm Then
                        CType(ExplorerNode.NodeForm, VariableListForm).UpdateVariableInList(CType(obj, DecisionVariable))
                    End If
                Next

            ElseIf TypeOf obj Is OutputVariable Then

            ElseIf TypeOf obj Is Constraint Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, ConstraintListForm).UpdateConstraintInList(CType(obj, Constraint))

            ElseIf TypeOf obj Is Objective Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, ObjectiveListForm).UpdateObjectiveInList(CType(obj, Objective))

            ElseIf TypeOf obj Is SuggestedSolution Then
                Dim form As Form = GetListViewContaining(obj)
                If form Is Nothing Then Return
                CType(form, SuggestedSolutionsForm).UpdateSolutionInList(CType(obj, SuggestedSolution))

            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The flag is raised before the type checks. A Return from inside the Try still runs the
    ''' Finally block, so the flag is always cleared again. Decision variables and outputs are never
    ''' removed from the tree here.
    ''' </summary>
    Protected Sub DeleteObjectFromTree(ByVal obj As Object)
        Try
            m_deletingTreeNode = True

            If TypeOf obj Is DecisionVariable Then
                Return
            ElseIf TypeOf obj Is OutputVariable Then
                Return
            End If

            Dim node As TreeNode = FindNodeInTree(obj)
            If Not (node Is Nothing) Then
                node.Tag = Nothing
                node.Remove()
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)

        Finally
            m_deletingTreeNode = False
        End Try
    End Sub
    Protected Sub DeleteObjectFromListView(ByVal obj As Object)
        Try
            Dim form As Form = GetListViewContaining(obj)
            If form Is Nothing Then Return

            If TypeOf obj Is DecisionVariable Then
                Return
            ElseIf TypeOf obj Is OutputVariable Then
                Return
            ElseIf TypeOf obj Is Constraint Then
                CType(form, ConstraintListForm).DeleteConstraint(CType(obj, Constraint))
            ElseIf TypeOf obj Is Objective Then
                CType(form, ObjectiveListForm).DeleteObjective(CType(obj, Objective))
            ElseIf TypeOf obj Is SuggestedSolution Then
                CType(form, SuggestedSolutionsForm).DeleteSuggestedSolution(CType(obj, SuggestedSolution))
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' m_CurrentNode records which node carries the gray highlight. Selecting that same node again
    ''' returns at once. Otherwise the previous node is painted white before the new one is selected
    ''' and painted light gray.
    ''' </summary>
    Protected Sub SelectNodeInTree(ByVal node As TreeNode)
        Try
            If node Is Nothing Then Return
            If m_CurrentNode Is node Then Return

            If Not (m_CurrentNode Is Nothing) Then m_CurrentNode.BackColor = Color.White
            m_CurrentNode = node
            TreeView1.SelectedNode = m_CurrentNode
            TreeView1.SelectedNode.BackColor = Color.LightGray

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts newNode before the first node whose text sorts after it, using String.Compare, which
    ''' is culture-aware and case-sensitive. A node with the same text as an existing node goes
    ''' after it. Example: adding "Charlie" to [Beta, Delta] inserts it at index 1. The method
    ''' returns right after the insert, so the For Each loop never continues over the changed
    ''' collection.
    ''' </summary>
    Protected Sub AddNodeAlphabetically(ByVal newNode As TreeNode, ByVal subTree As TreeNodeCollection)
        Try
            Dim currNode As TreeNode
            For Each currNode In subTree
                If String.Compare(newNode.Text, currNode.Text) < 0 Then
                    subTree.Insert(currNode.Index, newNode)
                    Return
                End If
            Next
            subTree.Add(newNode)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

End Class
