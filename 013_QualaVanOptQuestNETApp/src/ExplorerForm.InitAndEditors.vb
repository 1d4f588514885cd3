Imports C1.Win.C1TrueDBGrid
Imports QualaVan.OptQuestNET
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Resources
Imports System.IO

Partial Public Class ExplorerForm
    Inherits System.Windows.Forms.Form

#Region " Explorer Form Properties "

    Public ReadOnly Property OptProblem() As ProblemDefinition
        Get
            Return m_ProblemDefn
        End Get
    End Property

    ' The resource string based on the localized language. This property will
    ' need to be overridden by derived classes to return the resource string.
    ' This must be done because the compiler uses the namespace of the class
    ' that the code resides (in this case - All code in Explorer is in ExplorerForm).
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ExplorerFormStrings"
        End Get
    End Property

    ' The form for editing variable list(s) created by the inherited class
    Protected Overridable ReadOnly Property CreateVariableListForm() As VariableListForm
        Get
            Return New VariableListForm(Me)
        End Get
    End Property

    ' The form for display output variable(s) created by the inherited class
    Protected Overridable ReadOnly Property CreateOutputVariableListForm() As OutputVariableListForm
        Get
            Return New OutputVariableListForm(Me)
        End Get
    End Property

    ' The form for editing constraint(s) created by the inherited class
    Protected Overridable ReadOnly Property CreateConstraintForm() As ConstraintForm
        Get
            Return New ConstraintForm(Me)
        End Get
    End Property

    ' The form for editing objective(s) created by the inherited class
    Protected Overridable Function CreateObjectiveForm() As ObjectiveEditor
        Return New ObjectiveEditor(Me)
    End Function

    ' The form for editing option(s) created by the inherited class
    Protected Overridable Function CreateOptionsForm() As OptionsForm
        Return New OptionsForm(Me)
    End Function

    ' The form for editing a solution
    Protected Overridable Function CreateSolutionEditor() As SolutionEditorForm
        Return New SolutionEditorForm(Me)
    End Function
#End Region


    'PROPERTY: CurrentFile
    '   This returns value read from a file
    Public Property CurrentFile() As String
        Get
            Return m_CurrentFile
        End Get
        Set(ByVal Value As String)
            m_CurrentFile = Value
        End Set
    End Property

    'PROPERTY :in which size of child is stored and other functions use to set size
    Public ReadOnly Property ChildSize() As System.Drawing.Size
        Get
            Return m_childSize
        End Get
    End Property

    'PROPERTY :in which information of optimization is maintind and it checks whether its running or not 
    Public ReadOnly Property OptInProgress() As Boolean 'Property for checking the running of Optimization Process
        Get
            ' No optimizer object yet means no optimization is running.
            Dim b As Boolean
            If (m_opt Is Nothing) Then

                b = False

            Else

                b = m_opt.OptimizationRunning

            End If
            Return b
        End Get
    End Property

    ' This function should be overridden to return the form that will be
    ' associated with selecting the DecisionVariables section in the Explorer
    ' tree. The default behavior is to create a VariableListForm.
    Protected Overridable Function CreateVariableForm() As VariableForm
        ' Default single-variable editor, built once by InitEditors and shown by way of the tree.
        Return New VariableForm(Me)
    End Function

    ' Initializes the form when it is loaded.
    Protected Sub ExplorerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Try

            ' When another process with this one's name is running, the user is told and End stops
            ' the whole process at once, so no later step of Load runs and no closing events are
            ' raised.
            If Me.ApplicationIsRunning Then
                Dim r As New ResourceManager(Me.MyStrings, Me.GetType.Assembly)
                MessageBox.Show(r.GetString("STR_APPRUNNING"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If

            InitForm()

            ' Set the recent file list
            Dim settings As New ConfigSettings
            OptFile.ReadConfigFile(settings)
            ' Added oldest first, so the entry saved as RecentFile1 is added last and ends up as
            ' the most recent, keeping the saved order.
            RecentFileClass.Add(settings.RecentFile4)
            RecentFileClass.Add(settings.RecentFile3)
            RecentFileClass.Add(settings.RecentFile2)
            RecentFileClass.Add(settings.RecentFile1)

            ' set the window size
            If settings.WindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Dim r As System.Drawing.Rectangle = settings.WindowBounds
                ' A saved rectangle with zero width is taken as no saved size, and the designer
                ' bounds are kept.
                If r.Width > 0 Then
                    Me.DesktopBounds = settings.WindowBounds
                End If
            End If
            DisplayRecentFileList()

            ' Open the Help file
            OQHelp.Init()

            ' ResizeForms never makes a child narrower than this width, however small the window
            ' gets.
            m_minChildWidth = 460

            ' establish a connection to the simulation engine
            m_simIF = New SimulationIF(m_ProblemDefn)
            ' Must connect before the start-up form is built, because DemoVersion is read from
            ' m_simIF just below.
            m_simIF.Connect()

            ' Send the startup information; the child size comes from a layout of the window first
            Me.OnResize(EventArgs.Empty)
            m_StartUpForm = New StartUpForm(Me)
            m_StartUpForm.DemoVersion = Me.m_simIF.DemoVersion
            m_StartUpForm.Show()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Matches by process name only, so any other process with the same executable name counts as a
    ''' running copy. If listing processes throws, the error is shown and the function returns
    ''' False, the default for Boolean, so startup goes on.
    ''' </summary>
    Protected Function ApplicationIsRunning() As Boolean
        Try
            Dim p As Process = Process.GetCurrentProcess()
            Dim processes As Process() = Process.GetProcessesByName(p.ProcessName)
            For Each p1 As Process In processes
                If p1.Id <> p.Id Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

    ' Override to initialize the form. This is called when the form loads and
    ' initializes the menus and toolbar, so the derived class calls this and
    ' then adds any additional initialization and/or processing.
    Protected Overridable Sub InitForm()

        Try
            Dim r As New ResourceManager(Me.MyStrings, Me.GetType.Assembly)

            ' Set the form text and initialize the default UI parameters
            Me.Text = System.Windows.Forms.Application.ProductName
            ' Hide the old style treeview.
            Me.TreeView1.Visible = False

            InitMenus()
            InitToolbar()


        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ' Initializes everything in the tree
    Protected Sub InitTree()
        Try
            TreeView1.Nodes.Clear()
            ' Empties the node list and resets every section index to -1. Sections that InitTree
            ' does not build (solutions, post-optimization, advanced optimization, EF) stay at -1
            ' until some other code adds them.
            While m_Explorer.Count > 0
                m_Explorer.RemoveAt(0)
            End While

            m_VariablesNodeIndex = -1
            m_SuggestionsNodeIndex = -1
            m_OutputsNodeIndex = -1
            m_ConstraintsNodeIndex = -1
            m_ObjectivesNodeIndex = -1
            m_OptionsNodeIndex = -1
            m_SolutionsNodeIndex = -1
            m_PostOptNodeIndex = -1
            m_AdvOptNodeIndex = -1
            m_EFNodeIndex = -1

            Dim r As New ResourceManager(Me.MyStrings, Me.GetType.Assembly)
            Dim node As New TreeNode(r.GetString("STR_VARIABLENODE"))
            TreeView1.Nodes.Add(node)
            Dim eNode As New ExplorerNode
            eNode.Node = node
            eNode.NodeForm = CreateVariableListForm()
            ' The index returned by Add is kept so each section's form can be found again in
            ' m_Explorer. Tree order and m_Explorer order are the same.
            m_VariablesNodeIndex = m_Explorer.Add(eNode)

            node = New TreeNode(r.GetString("STR_OUTPUTNODE"))
            TreeView1.Nodes.Add(node)
            eNode = New ExplorerNode
            eNode.Node = node
            eNode.NodeForm = CreateOutputVariableListForm()
            m_OutputsNodeIndex = m_Explorer.Add(eNode)

            node = New TreeNode(r.GetString("STR_CONSTRAINTNODE"))
            TreeView1.Nodes.Add(node)
            eNode = New ExplorerNode
            eNode.Node = node
            ' Constraint, objective and suggested-solution list forms are made directly, so a
            ' derived class cannot replace them the way it can the variable, output and options
            ' forms.
            eNode.NodeForm = New ConstraintListForm(Me)
            m_ConstraintsNodeIndex = m_Explorer.Add(eNode)

            node = New TreeNode(r.GetString("STR_OBJNODE"))
            TreeView1.Nodes.Add(node)
            eNode = New ExplorerNode
            eNode.Node = node
            eNode.NodeForm = New ObjectiveListForm(Me)
            m_ObjectivesNodeIndex = m_Explorer.Add(eNode)

            node = New TreeNode(r.GetString("STR_SUGGSOLNODE"))
            TreeView1.Nodes.Add(node)
            eNode = New ExplorerNode
            eNode.Node = node
            eNode.NodeForm = New SuggestedSolutionsForm(Me)
            m_SuggestionsNodeIndex = m_Explorer.Add(eNode)

            node = New TreeNode(r.GetString("STR_OPTIONSNODE"))
            TreeView1.Nodes.Add(node)
            eNode = New ExplorerNode
            eNode.Node = node
            eNode.NodeForm = CreateOptionsForm()
            m_OptionsNodeIndex = m_Explorer.Add(eNode)

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ' Initializes the editors
    Protected Sub InitEditors()

        Try

            ' Each editor comes from an overridable factory, so derived classes choose the editor
            ' types.
            m_VariableEditor = Me.CreateVariableForm()
            m_ConstraintEditor = Me.CreateConstraintForm
            m_ObjectiveEditor = Me.CreateObjectiveForm()
            m_SolutionEditor = Me.CreateSolutionEditor

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ' Initialize exploere form menus
    Protected Overridable Sub InitMenus()

        Try

            Dim r As New ResourceManager(Me.MyStrings, Me.GetType.Assembly)

            MenuVeiwDecVars.Text = r.GetString("STR_VIEWVARS")
            MenuViewOutVars.Text = r.GetString("STR_VIEWOUTVARS")
            MenuViewConstraints.Text = r.GetString("STR_VIEWCONSTRAINTS")
            MenuViewObjectives.Text = r.GetString("STR_VIEWOBJECTIVES")
            MenuViewOptions.Text = r.GetString("STR_VIEWOPTIONS")
            MenuViewSolutions.Text = r.GetString("STR_VIEWSOLUTIONS")

            ' Initialize the Menu state
            EnableMenusAndToolbar(ExplorerState.EXP_INITIALIZING)

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub

    ' Initialize exploer form toolbar
    Protected Overridable Sub InitToolbar()
        ' The refine button is shown if either feature is supported, and hidden only when the
        ' simulation supports neither.
        If (SimulationIF.SupportsAdditionalReplications = False) And (SimulationIF.SupportsRankSelect = False) Then
            AdvOptButton.Visible = False
        End If


        Try

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ' Enable/Disable menu items based on current state
    Protected Sub EnableMenusAndToolbar(ByVal state As ExplorerState)

        ' Each state sets only the items its loops touch. A sub-item that is not reached keeps
        ' whatever state it had before, for example View sub-items while optimizing, or File
        ' sub-items other than Save, Save As and Print while initializing.
        Select Case state
            ' Before a problem is loaded: the File and Help menus, and the New, Open and Help
            ' buttons. Save, Save As and Print stay off because there is nothing to save or print.
            Case ExplorerState.EXP_INITIALIZING
                Dim itm As MenuItem
                For Each itm In MainMenu.MenuItems
                    If itm Is MenuFile Then
                        itm.Enabled = True
                        ' Enable some menu items under File
                        Dim fItem As MenuItem
                        For Each fItem In itm.MenuItems
                            If (fItem Is MenuSave) OrElse (fItem Is MenuSaveAs) OrElse (fItem Is MenuPrint) Then
                                fItem.Enabled = False
                            End If
                        Next
                    ElseIf itm Is MenuHelp Then
                        itm.Enabled = True
                    Else
                        itm.Enabled = False
                    End If

                Next

                Dim tb As ToolBarButton
                For Each tb In ToolBarMain.Buttons
                    If (tb Is NewButton) _
                            OrElse (tb Is OpenButton) _
                            OrElse (tb Is HelpBarButton) Then
                        tb.Enabled = True
                    Else
                        tb.Enabled = False
                    End If
                Next

            ' Everything is off while the base simulation loads, so no command can run against a
            ' half-loaded problem.
            Case ExplorerState.EXP_BASESIMLOADING

                Dim itm As MenuItem
                For Each itm In MainMenu.MenuItems
                    itm.Enabled = False
                Next

                Dim tb As ToolBarButton
                For Each tb In ToolBarMain.Buttons
                    tb.Enabled = False
                Next

            ' Everything is on except Stop and the refine commands (MenuStartAdvOpt and
            ' AdvOptButton). Those stay off until EnableRefineSolutionsMenuAndToolbar turns them
            ' on.
            Case ExplorerState.EXP_BASESIMLOADED

                Dim itm As MenuItem
                For Each itm In MainMenu.MenuItems
                    If itm Is MenuFile Then
                        itm.Enabled = True
                        Dim fItem As MenuItem
                        ' Enable some menu items under File
                        For Each fItem In itm.MenuItems
                            fItem.Enabled = True
                        Next
                    ElseIf itm Is MenuRun Then
                        itm.Enabled = True
                        Dim fItem As MenuItem
                        ' Disable some menu items under Optimize
                        For Each fItem In itm.MenuItems
                            If fItem Is MenuStopOpt Then
                                fItem.Enabled = False
                            ElseIf fItem Is MenuStartAdvOpt Then

                                fItem.Enabled = False
                            Else
                                fItem.Enabled = True
                            End If
                        Next
                    Else
                        itm.Enabled = True
                    End If
                Next

                Dim tb As ToolBarButton
                For Each tb In ToolBarMain.Buttons
                    If tb Is StopOptButton Then
                        tb.Enabled = False    ' "Stop" needs to be disabled        
                    ElseIf tb Is AdvOptButton Then
                        tb.Enabled = False
                    ElseIf tb Is UndoButton Then
                        ' The Undo button's state is never changed here, so it keeps what it had
                        ' before.
                        Continue For
                    Else
                        tb.Enabled = True
                    End If
                Next

            ' While optimizing, only Stop, the View and Help menus, and the Help button stay
            ' usable.
            Case ExplorerState.EXP_OPTIMIZING
                Dim itm As MenuItem
                For Each itm In MainMenu.MenuItems
                    If itm Is MenuRun Then
                        itm.Enabled = True
                        ' Enable some menu items under "Run"
                        Dim fItem As MenuItem
                        For Each fItem In itm.MenuItems
                            If fItem Is MenuStopOpt Then
                                fItem.Enabled = True
                            Else
                                fItem.Enabled = False
                            End If
                        Next
                    Else
                        If (itm Is MenuHelp) _
                               OrElse (itm Is MenuView) Then
                            itm.Enabled = True
                        Else
                            itm.Enabled = False
                        End If
                    End If
                Next

                Dim tb As ToolBarButton
                For Each tb In ToolBarMain.Buttons
                    If (tb Is StopOptButton) _
                            OrElse (tb Is HelpBarButton) Then
                        tb.Enabled = True
                    Else
                        tb.Enabled = False
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Switching to EXP_BASESIMLOADED always turns these two off again, so this must be called
    ''' after that switch to make them usable.
    ''' </summary>
    Public Sub EnableRefineSolutionsMenuAndToolbar(ByVal value As Boolean)
        MenuStartAdvOpt.Enabled = value
        AdvOptButton.Enabled = value
    End Sub

    ' Shows the recent file list in the menu and hides the unused entries
    Protected Sub DisplayRecentFileList()
        ' Shows entries 1 to min(count, 4) and hides the rest. With a count of 2, entries 1 and 2
        ' are shown and 3 and 4 are hidden. With 0, all four are hidden. With 4 or more, the
        ' hiding loop does not run.
        Dim lastFile As Integer = RecentFileClass.FileCount

        For i As Integer = 1 To (CType(Math.Min(lastFile, 4), Integer))
            Select Case i

                Case 1
                    MenuRecentFile1.Visible = True
                    MenuRecentFile1.Text = RecentFileClass.RecentFile1

                Case 2
                    MenuRecentFile2.Visible = True
                    MenuRecentFile2.Text = RecentFileClass.RecentFile2

                Case 3
                    MenuRecentFile3.Visible = True
                    MenuRecentFile3.Text = RecentFileClass.RecentFile3

                Case 4
                    MenuRecentFile4.Visible = True
                    MenuRecentFile4.Text = RecentFileClass.RecentFile4

            End Select
        Next
        For i As Integer = lastFile + 1 To 4
            Select Case i
                Case 1
                    MenuRecentFile1.Visible = False
                Case 2
                    MenuRecentFile2.Visible = False
                Case 3
                    MenuRecentFile3.Visible = False
                Case 4
                    MenuRecentFile4.Visible = False

            End Select

        Next

    End Sub

    ' If a file has been saved, opened, created, then this should be called. This will make
    ' the file name passed in the most recent file
    Protected Sub AddToRecentFileList(ByVal filePath As String)
        RecentFileClass.Add(filePath)
        ' Redrawn straight away so the menu matches the new order.
        DisplayRecentFileList()
    End Sub

    ' Handles the resizing of the mdi child forms as the parent window is
    ' resized
    Protected Sub ExplorerForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeForms()
    End Sub

    ' Resize the MdiChildren forms
    Protected Overridable Sub ResizeForms()
        ' Resize can be raised while m_Explorer is still Nothing. Then nothing is resized and
        ' m_childSize keeps its old value.
        If m_Explorer Is Nothing Then
            Exit Sub
        End If

        ' If the window is being minimized don't resize the child forms
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If

        m_childSize = Me.ClientSize

        Dim actualWidth As Integer
        ' Width right of the splitter, less a 5-pixel margin. Client 1000, splitter at X 200 and 4
        ' wide gives 1000 - 200 - 4 - 5 = 791. Anything below m_minChildWidth is raised to it.
        actualWidth = m_childSize.Width - Me.Splitter1.Location.X - Me.Splitter1.Width - 5
        m_childSize.Width = Math.Max(actualWidth, m_minChildWidth)

        ' Height less the toolbar and 5 pixels, for example 700 - 28 - 5 = 667.
        m_childSize.Height = m_childSize.Height - Me.ToolBarMain.Height - 5
        Dim node As ExplorerNode
        ' Only the types listed below are resized, and the first matching branch wins. A new
        ' NodeForm type needs its own branch, or it keeps its old size.
        For Each node In m_Explorer

            If Not (node.NodeForm Is Nothing) Then

                ' Since NodeForm is of type MdiChildForm, we need to cast these to the
                ' types we created so they can call the ResizeForm method
                If TypeOf node.NodeForm Is VariableListForm Then
                    CType(node.NodeForm, VariableListForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is SuggestedSolutionsForm Then
                    CType(node.NodeForm, SuggestedSolutionsForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is OutputVariableListForm Then
                    CType(node.NodeForm, OutputVariableListForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is ConstraintListForm Then
                    CType(node.NodeForm, ConstraintListForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is ObjectiveListForm Then
                    CType(node.NodeForm, ObjectiveListForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is OptionsForm Then
                    CType(node.NodeForm, OptionsForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is SolutionForm Then
                    CType(node.NodeForm, SolutionForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is PostOptimizationForm Then
                    CType(node.NodeForm, PostOptimizationForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is AdvancedOptimizationForm Then
                    CType(node.NodeForm, AdvancedOptimizationForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is DisplayOneSolutionForm Then
                    CType(node.NodeForm, DisplayOneSolutionForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is AddReplicationsForm Then
                    CType(node.NodeForm, AddReplicationsForm).ResizeForm(m_childSize)

                ElseIf TypeOf node.NodeForm Is RankAndSelectForm Then
                    CType(node.NodeForm, RankAndSelectForm).ResizeForm(m_childSize)

                End If

            End If

        Next

        If Not (m_StartUpForm Is Nothing) Then
            m_StartUpForm.ResizeForm(m_childSize)
        End If

        If Not (m_LoadFileForm Is Nothing) Then
            m_LoadFileForm.ResizeForm(m_childSize)
        End If

        ' Resize the editors if they exist
        If Not (m_VariableEditor Is Nothing) Then
            m_VariableEditor.ResizeForm(m_childSize)
        End If

        If Not (m_ConstraintEditor Is Nothing) Then
            m_ConstraintEditor.ResizeForm(m_childSize)
        End If

        If Not (m_ObjectiveEditor Is Nothing) Then
            m_ObjectiveEditor.ResizeForm(m_childSize)
        End If

        If Not (m_SolutionEditor Is Nothing) Then
            m_SolutionEditor.ResizeForm(m_childSize)
        End If

    End Sub

    ' Everything needed to edit a variable should be set up here, including selecting 
    ' the variable node in the tree control
    Public Sub EditVariable(ByVal var As DecisionVariable)
        Try
            Dim n As TreeNode = FindNodeInTree(var)
            SelectNodeInTree(n)
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ' Everything needed to edit a variable list should be set up here, including selecting 
    ' the variable node in the tree control and displaying the Variable Editor
    Public Sub EditVariableList(ByVal varList As DecisionVariableCollection)
        ' Select the node in the tree and set it as the current node
        Dim n As TreeNode = FindNodeInTree(varList.Item(0))
        SelectNodeInTree(n)
        m_VariableEditor.EditVariableList(varList)
        m_VariableEditor.Show()
        ' EndEdit uses these two fields to know which objects to write back to the tree and list
        ' view.
        m_currentEditor = m_VariableEditor ' Done to pass the form I want
        m_currentEditorObject = varList   ' Done to pass the type of list to work with
    End Sub

    Public Sub EndEdit()
        Try
            ' If we were editing something then save it in the tree
            If Not m_currentEditorObject Is Nothing Then
                If TypeOf m_currentEditorObject Is DecisionVariableCollection Then
                    For Each v As DecisionVariable In CType(m_currentEditorObject, DecisionVariableCollection)
                        UpdateObjectInTree(v)
                        UpdateObjectInListView(v)
                    Next
                Else

                    UpdateObjectInTree(m_currentEditorObject)
                    UpdateObjectInListView(m_currentEditorObject)
                End If

                SelectNodeInTree(GetParentNode(m_currentEditorObject))
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

 
    Public Sub EndDisplayOneSolution()
        Try
            ' Relies on m_PostOptNodeIndex having been set when that node was added. Any failure
            ' is reported by the Catch.
            SelectNodeInTree(m_Explorer(m_PostOptNodeIndex).Node)
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

#Region " Constraint Commands "
    Public Sub AddNewConstraint()
        ' The constraint is added to the problem definition first, then to the tree and list view,
        ' and only then selected for editing. NewConstraint is set before the editor sees it.
        ' Unlike AddNewSuggestedSolution, errors here are not caught.
        Dim c As Constraint = m_ProblemDefn.AddConstraint()
        c.NewConstraint = True
        Me.AddObjectToTree(c)
        Me.AddObjectToListView(c)
        Me.EditConstraint(c)
    End Sub

    Public Sub EditConstraint(ByVal con As Constraint)
        Try
            Dim n As TreeNode = FindNodeInTree(con)
            Me.SelectNodeInTree(n)
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Public Sub DeleteConstraint(ByVal con As Constraint)
        Try
            ' The parent node is taken while the constraint is still in the tree and problem
            ' definition. The undo entry is pushed before the constraint leaves the problem
            ' definition.
            m_CurrentNode = GetParentNode(con)
            DeleteObjectFromTree(con)
            DeleteObjectFromListView(con)
            m_undoStack.Push(con, UndoObject.UndoActionType.UNDODELETE)
            m_ProblemDefn.DeleteConstraint(con)
            UpdateExplorer()
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub
#End Region

#Region " Objective Commands "

    Public Sub AddNewObjective()
        Dim obj As Objective = m_ProblemDefn.AddObjective()
        obj.NewObjective = True
        Me.AddObjectToTree(obj)
        Me.AddObjectToListView(obj)
        Me.EditObjective(obj)
    End Sub

    Public Sub EditObjective(ByVal obj As Objective)
        Try
            Dim n As TreeNode = FindNodeInTree(obj)
            SelectNodeInTree(n)
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Public Sub DeleteObjective(ByVal obj As Objective)
        Try
            ' Delete the item from the tree & listview
            m_CurrentNode = GetParentNode(obj)
            DeleteObjectFromTree(obj)
            DeleteObjectFromListView(obj)
            m_undoStack.Push(obj, UndoObject.UndoActionType.UNDODELETE)
            m_ProblemDefn.DeleteObjective(obj)
            UpdateExplorer()
        Catch e As Exception
            OptQuestEx.ShowException(e)

        End Try
    End Sub
#End Region

#Region " SuggestedSolution Commands "

    Public Sub AddNewSuggestedSolution()

        Try
            Dim sol As SuggestedSolution = m_ProblemDefn.AddSuggestedSolution()
            sol.NewSolution = True
            AddObjectToTree(sol)
            AddObjectToListView(sol)
            EditSuggestedSolution(sol)

        Catch e As Exception
            OptQuestEx.ShowException(e)

        End Try
    End Sub

    ''' <summary>
    ''' The solution is only shown in the tree and list view. It is not added to m_ProblemDefn here,
    ''' NewSolution is not set, and no editor is opened.
    ''' </summary>
    Public Sub AddSuggestedSolutionFromOptimization(ByVal solution As SuggestedSolution)
        Try

            AddObjectToTree(solution)
            AddObjectToListView(solution)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub EditSuggestedSolution(ByVal sol As SuggestedSolution)
        Try
            Dim n As TreeNode = Me.FindNodeInTree(sol)
            Me.SelectNodeInTree(n)


        Catch e As Exception
            OptQuestEx.ShowException(e)

        End Try
    End Sub

    Public Sub DeleteSuggestedSolution(ByVal solution As SuggestedSolution)

        Try
            ' Same order as DeleteConstraint, so the parent node is found before removal.
            m_CurrentNode = GetParentNode(solution)
            Me.DeleteObjectFromTree(solution)
            Me.DeleteObjectFromListView(solution)
            m_undoStack.Push(solution, UndoObject.UndoActionType.UNDODELETE)
            m_ProblemDefn.DeleteSuggestedSolution(solution)
            UpdateExplorer()

        Catch e As Exception
            OptQuestEx.ShowException(e)

        End Try

    End Sub

#End Region

End Class
