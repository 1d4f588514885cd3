' Handles the File, Edit, Help and print menu commands of the explorer window, and loads, saves
' and shows an optimization problem held in m_ProblemDefn. LoadProblemFromFile reads a file into a
' new ProblemDefinition and checks it against the model through m_simIF, and DisplayProblem then
' fills the tree and the list editors from that object. The save routines write m_ProblemDefn with
' OptFile and clear its modified flag, and SaveOptFileChanges asks whether to save unsaved work
' before another file is loaded or the form closes. The clipboard handlers act on the active
' control of the active MDI child and treat a grid control differently from a plain text control.
Imports C1.Win.C1TrueDBGrid

Partial Public Class ExplorerForm
  Inherits System.Windows.Forms.Form

  '*************************************************************************************************
  ' Variable Declarations
  '*************************************************************************************************

  Protected Sub SaveOptFileChanges()
    ' Prompts only when a problem exists, is not empty and is marked modified. Answering No,
    ' cancelling the dialog or a failed write each leaves the modified flag set. A successful
    ' write clears it and adds the chosen path to the recent list. CurrentFile and the window
    ' title are not changed here.
    If Not m_ProblemDefn Is Nothing Then
      If Not m_ProblemDefn.IsEmpty Then
        If Not m_ProblemDefn.Modified Then Exit Sub
        Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        ' Only a Yes answer leads to the save dialog, which starts at the current file name.
        If MessageBox.Show(rm.GetString("STR_SAVE"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
          Dim sfDlg As New SaveFileDialog
          sfDlg.Filter = "opt files (*.opt)|*.opt|All files (*.*)|*.*"
          sfDlg.FileName = m_CurrentFile
          Dim result As DialogResult = sfDlg.ShowDialog()
          ' A dialog result other than Cancel or OK also ends the routine without writing.
          If result = DialogResult.Cancel Then
            Exit Sub
          ElseIf result = DialogResult.OK Then
            Try
              OptFile.WriteOptFile(sfDlg.FileName, m_ProblemDefn)
              m_ProblemDefn.ClearModifiedStatus()
              AddToRecentFileList(sfDlg.FileName)
            Catch ex As Exception
              MessageBox.Show(rm.GetString("STR_FILEWRITEERR") & vbNewLine & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' The current file and the recent list are set before the read, so both already point at
  ''' filePath even if reading fails.
  ''' </summary>
  Protected Sub LoadProblemFromFile(ByVal filePath As String)
    Dim rm As System.Resources.ResourceManager
    Try
      rm = New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
      CurrentFile = filePath
      AddToRecentFileList(filePath)
      m_ProblemDefn = New ProblemDefinition
      ' Each load starts a new undo history tied to UndoContextMenu.
      m_undoStack = New UndoObjectCollection(UndoContextMenu)
      Dim statusDisplay As LoadingFileForm.UpdateStatus
      If Not m_LoadFileForm Is Nothing Then
        statusDisplay = m_LoadFileForm.StatusDisplay
      End If

      ' IsXMLFormat picks the reader. Read errors in the XML branch are reported here and mark
      ' LoadFailed. Errors from the VB6 reader go to the outer Catch instead.
      If OptFile.IsXMLFormat(filePath) Then
        If Not statusDisplay Is Nothing Then statusDisplay(rm.GetString("STR_READING"))
        Try
          OptFile.ReadOptFile(filePath, m_ProblemDefn)
        Catch ex As Exception
          MessageBox.Show(rm.GetString("STR_FILEREADERR") & vbNewLine & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
          m_ProblemDefn.LoadFailed = True
        End Try
      Else
        Dim vb6OptFile As New VB6File
        If Not statusDisplay Is Nothing Then statusDisplay(rm.GetString("STR_READINGVB6"))
        ' DoEvents lets pending UI messages run during the load, so a StopFileLoad call made then
        ' sets LoadFailed, and the checks below honour it.
        System.Windows.Forms.Application.DoEvents()
        vb6OptFile.ReadVB6File(filePath, m_ProblemDefn)
      End If

      ' The model check runs only if the read succeeded. Init can itself set LoadFailed, which the
      ' next test catches.
      If Not m_ProblemDefn.LoadFailed Then
        If Not statusDisplay Is Nothing Then statusDisplay(rm.GetString("STR_CHECKINGMODEL"))
        System.Windows.Forms.Application.DoEvents()
        m_simIF.ProblemDefn = m_ProblemDefn
        m_simIF.Init()
        If m_ProblemDefn.LoadFailed Then
          ' Exit Sub still runs the Finally block, so the problem is left unmodified on this path
          ' as well.
          Exit Sub
        Else
          m_simIF.UpdateProblemFromModel()
          System.Windows.Forms.Application.DoEvents()
          ' ValidateProblem runs only for a problem flagged VB6OptFile, and only if nothing has
          ' failed up to this point.
          If Not m_ProblemDefn.LoadFailed AndAlso m_ProblemDefn.VB6OptFile Then
            m_ProblemDefn.ValidateProblem()
          End If
        End If
        OptQuestEx.ShowDebug = False
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    Finally
      ' Runs on every exit path, so a freshly loaded problem never starts out marked as modified.
      m_ProblemDefn.ClearModifiedStatus()
    End Try
  End Sub
  ''' <summary>
  ''' Sets the same LoadFailed flag that LoadProblemFromFile tests between its steps, so a load in
  ''' progress stops at its next check.
  ''' </summary>
  Public Sub StopFileLoad()
    m_ProblemDefn.LoadFailed = True
  End Sub

  Protected Sub DisplayProblem()
    Try
      'Put the problem data in the explorer
      m_ProblemDefn.SortVariablesByName()
      m_ProblemDefn.SortOutputVariablesByName()
      m_ProblemDefn.SortConstraintsByName()
      m_ProblemDefn.SortObjectivesByName()
      m_ProblemDefn.SortSuggestedSolutionsByName()
      m_ProblemDefn.InitSuggestedSolutions()
      ' The tree is hidden while it is rebuilt and filled, then shown again before the first
      ' explorer node is selected.
      TreeView1.Visible = False
      InitTree()
      InitEditors()
      LoadVariables()
      System.Windows.Forms.Application.DoEvents()
      LoadOutputVariables()
      System.Windows.Forms.Application.DoEvents()
      LoadConstraints()
      System.Windows.Forms.Application.DoEvents()
      LoadObjectives()
      System.Windows.Forms.Application.DoEvents()
      LoadSuggestedSolutions()
      System.Windows.Forms.Application.DoEvents()
      ' The options editor is found by its stored index in m_Explorer and given the problem's
      ' Options object.
      DirectCast(m_Explorer.Item(m_OptionsNodeIndex).NodeForm, OptionsForm).OptOptions = m_ProblemDefn.Options
      TreeView1.Visible = True
      ' Selects the node at index 0 of m_Explorer, so the explorer opens on that node after every
      ' load.
      SelectNodeInTree(m_Explorer.Item(0).Node)
      UpdateExplorer()
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Protected Sub LoadVariables()
    Try
      ' Each decision variable gets its own tree entry. Then every explorer node whose form is a
      ' VariableListForm is handed the whole list, which redraws its grid.
      For Each decisionVar As DecisionVariable In m_ProblemDefn.DecisionVars
        AddObjectToTree(decisionVar)
      Next
      ' Redraw the variable grid
      For Each explorerNode As ExplorerNode In m_Explorer
        If TypeOf explorerNode.NodeForm Is VariableListForm Then
          DirectCast(explorerNode.NodeForm, VariableListForm).Variables = m_ProblemDefn.DecisionVars
        End If
      Next  ' explorer node
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Protected Sub LoadOutputVariables()
    Try
      ' Works the same way as LoadVariables, but for output variables and OutputVariableListForm.
      For Each outputVar As OutputVariable In m_ProblemDefn.OutputVars
        AddObjectToTree(outputVar)
      Next
      ' Redraw the variable grid
      For Each explorerNode As ExplorerNode In m_Explorer
        If TypeOf explorerNode.NodeForm Is OutputVariableListForm Then
          DirectCast(explorerNode.NodeForm, OutputVariableListForm).OutputVariables = m_ProblemDefn.OutputVars
        End If
      Next  ' explorer node
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Protected Sub LoadConstraints()
    Try
      ' The constraint list form is given the whole problem first. Each constraint is then added
      ' both to the tree and to the list view.
      DirectCast(m_Explorer.Item(m_ConstraintsNodeIndex).NodeForm, ConstraintListForm).Problem = m_ProblemDefn
      For Each constraint As Constraint In m_ProblemDefn.Constraints
        AddObjectToTree(constraint)
        AddObjectToListView(constraint)
      Next  ' constraint
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Protected Sub LoadSuggestedSolutions()
    Try
      ' Suggested solutions follow the same pattern as constraints, using the form at
      ' m_SuggestionsNodeIndex.
      DirectCast(m_Explorer.Item(m_SuggestionsNodeIndex).NodeForm, SuggestedSolutionsForm).Problem = m_ProblemDefn
      For Each suggestedSoln As SuggestedSolution In m_ProblemDefn.SuggestedSolutions
        AddObjectToTree(suggestedSoln)
        AddObjectToListView(suggestedSoln)
      Next
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

  Protected Sub LoadObjectives()
    Try
      ' Objectives follow the same pattern, using the form at m_ObjectivesNodeIndex.
      DirectCast(m_Explorer.Item(m_ObjectivesNodeIndex).NodeForm, ObjectiveListForm).Problem = m_ProblemDefn
      For Each objective As Objective In m_ProblemDefn.Objectives
        AddObjectToTree(objective)
        AddObjectToListView(objective)
      Next  ' objective
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  '******************************************************************************************
  ' SaveOptFile routine
  '
  ' Purpose:  Save the current data for the model stored in ProblemDefn to .OPT file format.
  '
  Protected Sub SaveOptFile()
    ' SaveEditorChanges runs before any file is chosen or written, so whatever it commits becomes
    ' part of what is saved.
    SaveEditorChanges(False)
    Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
    ' A file still carrying the localized new-file name has never been saved, so it goes through
    ' Save As instead.
    If Me.m_CurrentFile = rm.GetString("STR_NEWFILENAME") Then
      SaveOptFileAs()
    Else
      Try
        OptFile.WriteOptFile(Me.m_CurrentFile, m_ProblemDefn)
        m_ProblemDefn.ClearModifiedStatus()
      Catch ex As Exception
        MessageBox.Show(rm.GetString("STR_FILEWRITEERR") & vbNewLine & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Unlike SaveOptFile, this always asks for a path, and the dialog starts at the new-file name
  ''' rather than the current file.
  ''' </summary>
  Protected Sub SaveOptFileAs()
    SaveEditorChanges(False)
    Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
    Dim sfDlg As New SaveFileDialog
    sfDlg.Filter = "opt files (*.opt)|*.opt|All files (*.*)|*.*"
    sfDlg.FileName = rm.GetString("STR_NEWFILENAME")
    Try
      If sfDlg.ShowDialog() = DialogResult.OK Then
        ' CurrentFile is set before the write. The recent list and the title below sit outside the
        ' inner Try, so they switch to the new path even when the write fails.
        CurrentFile = sfDlg.FileName
        Try
          System.Windows.Forms.Application.DoEvents()
          OptFile.WriteOptFile(CurrentFile, m_ProblemDefn)
          m_ProblemDefn.ClearModifiedStatus()
        Catch ex As Exception
          MessageBox.Show(rm.GetString("STR_FILEWRITEERR") & vbNewLine & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        AddToRecentFileList(CurrentFile)
        ' The title takes the form "ProductName  [path]", with two spaces before the bracket.
        Me.Text = System.Windows.Forms.Application.ProductName & "  [" & CurrentFile & "]"
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

#Region "MenuStrip"

  '***********************************************************************************
  ' MenuStrip Routines                  *
  '******************************************************************************************
  ' MenuOpen_Click routine
  '
  ' Purpose: This Sub opens a file.
  '
  Protected Sub MenuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
    SelectOptFile()
  End Sub

  Protected Sub MenuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSave.Click
    SaveOptFile()
  End Sub

  Protected Sub MenuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSaveAs.Click
    SaveOptFileAs()
  End Sub


  Protected Sub MenuNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuNew.Click
    NewOptFile()
  End Sub
  ''' <summary>
  ''' Closing goes through ExplorerForm_Closing, which may cancel it.
  ''' </summary>
  Protected Sub MenuCloseApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuClose.Click
    Me.Close()
  End Sub

  Protected Sub MenuRecentFile1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRecentFile1.Click
    ' The menu item's text is used directly as the file path.
    LoadRecentFile(MenuRecentFile1.Text)
  End Sub


  Protected Sub MenuRecentFile2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRecentFile2.Click
    LoadRecentFile(MenuRecentFile2.Text)
  End Sub

  Protected Sub MenuRecentFile3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRecentFile3.Click
    LoadRecentFile(MenuRecentFile3.Text)
  End Sub

  Protected Sub MenuRecentFile4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRecentFile4.Click
    LoadRecentFile(MenuRecentFile4.Text)
  End Sub
  ''' <summary>
  ''' A Cancel from SaveEditorChanges(True) stops the load. Otherwise the user is offered a save of
  ''' the current problem before LoadOptFile runs.
  ''' </summary>
  Protected Sub LoadRecentFile(ByVal filePath As String)
    If SaveEditorChanges(True) = Windows.Forms.DialogResult.Cancel Then
      Exit Sub
    Else
      SaveOptFileChanges()
      LoadOptFile(filePath)
    End If
  End Sub
  Protected Sub ExplorerForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    ' The settings object is created outside the Try, and an exception inside it is only reported,
    ' so the close still goes ahead.
    Dim configSettings As New ConfigSettings
    Try
      Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
      ' Closing is refused while an optimization is running, and also when SaveEditorChanges(True)
      ' returns Cancel.
      If Me.OptInProgress Then
        MessageBox.Show(rm.GetString("STR_EXITERROR"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        e.Cancel = True
        Exit Sub
      End If

      If SaveEditorChanges(True) = Windows.Forms.DialogResult.Cancel Then
        e.Cancel = True
        Exit Sub
      End If
      ' A maximized window stores only the flag. Other windows store their desktop bounds instead.
      If Me.WindowState = FormWindowState.Maximized Then
        configSettings.WindowMaximized = True
      Else
        configSettings.WindowBounds = Me.DesktopBounds
      End If
      ' Cancelling this prompt only skips the save. It does not stop the close.
      SaveOptFileChanges()

      ' The four recent-file entries are written to the config file together with the window
      ' settings.
      configSettings.RecentFile1 = RecentFileClass.RecentFile1
      configSettings.RecentFile2 = RecentFileClass.RecentFile2
      configSettings.RecentFile3 = RecentFileClass.RecentFile3
      configSettings.RecentFile4 = RecentFileClass.RecentFile4

      OptFile.WriteConfigFile(configSettings)

      'make sure we dispose the simulation interface
      If Not m_simIF Is Nothing Then m_simIF.Dispose()
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

  Private Sub Splitter1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.LocationChanged
    ResizeForms()
  End Sub

  Private Sub MenuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
    Dim aboutForm As New AboutForm
    aboutForm.ShowDialog()
  End Sub
  ''' <summary>
  ''' Clicking in the tree routes through the same SelectNodeInTree and UpdateExplorer pair used
  ''' after loading.
  ''' </summary>
  Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
    SelectNodeInTree(TreeView1.SelectedNode)
    UpdateExplorer()
  End Sub
  
  Private Sub MenuAddSuggSolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAddSuggSolution.Click
    AddNewSuggestedSolution()
  End Sub

  Private Sub MenuViewSuggSol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewSuggSol.Click
    SelectNodeInTree(m_Explorer.Item(m_SuggestionsNodeIndex).Node)
    UpdateExplorer()
  End Sub

  Private Sub MenuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPrint.Click
    PrintGrids()
  End Sub

  Private Sub PrintGrids()
    If m_ProblemDefn Is Nothing Then
      Exit Sub
    End If
    ' DoEvents runs before the active MDI child is read. The wait cursor is reset both on the
    ' no-child exit and at the end.
    System.Windows.Forms.Application.DoEvents()
    Dim myForm As Form = Me.ActiveMdiChild
    Me.Cursor = Cursors.WaitCursor
    If myForm Is Nothing Then
      Me.Cursor = Cursors.Default
      Exit Sub
    End If
    ' Each printable form type has its own Print method, so the child is cast to its exact type.
    ' Any other form gets an information message saying it cannot be printed.
    If TypeOf myForm Is VariableListForm Then
      DirectCast(myForm, VariableListForm).Print()
    ElseIf TypeOf myForm Is OutputVariableListForm Then
      DirectCast(myForm, OutputVariableListForm).Print()
    ElseIf TypeOf myForm Is ConstraintListForm Then
      DirectCast(myForm, ConstraintListForm).Print()
    ElseIf TypeOf myForm Is ObjectiveListForm Then
      DirectCast(myForm, ObjectiveListForm).Print()
    ElseIf TypeOf myForm Is SuggestedSolutionsForm Then
      DirectCast(myForm, SuggestedSolutionsForm).Print()
    ElseIf TypeOf myForm Is SolutionForm Then
      DirectCast(myForm, SolutionForm).Print()
    ElseIf TypeOf myForm Is PostOptimizationForm Then
      DirectCast(myForm, PostOptimizationForm).Print()
    ElseIf TypeOf myForm Is DisplayOneSolutionForm Then
      DirectCast(myForm, DisplayOneSolutionForm).Print()
    ElseIf TypeOf myForm Is AddReplicationsForm Then
      DirectCast(myForm, AddReplicationsForm).Print()
    ElseIf TypeOf myForm Is RankAndSelectForm Then
      DirectCast(myForm, RankAndSelectForm).Print()
    Else
      Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
      MessageBox.Show(rm.GetString("STR_NOPRINT"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
    Me.Cursor = Cursors.Default
  End Sub
#End Region

#Region "Copy/Paste/Cut/Undo"
  ''' <summary>
  ''' Cut copies first and then clears the source. A grid cell is cleared by pasting an empty
  ''' string, and any other control has its Text cleared.
  ''' </summary>
  Private Sub Cut() Handles MenuCut.Click
    Try
      Copy()
      Dim myForm As Form = Me.ActiveMdiChild
      ' If there is no active child or no active control, the resulting exception is reported
      ' through ShowException.
      If TypeOf myForm.ActiveControl Is C1TrueDBGrid Then
        GridPaste("")
      Else
        myForm.ActiveControl.Text = ""
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Private Sub Copy() Handles MenuCopy.Click
    Try
      Dim myForm As Form = Me.ActiveMdiChild
      If TypeOf myForm.ActiveControl Is C1TrueDBGrid Then
        GridCopy()
      Else
        Dim copyText As String = myForm.ActiveControl.Text
        ' Empty text is not copied, so the clipboard keeps its earlier contents.
        If copyText.Length > 0 Then
          Clipboard.SetDataObject(copyText)
        End If
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Private Sub GridCopy()
    Dim myForm As Form = Me.ActiveMdiChild
    Dim theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Try
      theGrid = DirectCast(myForm.ActiveControl, C1TrueDBGrid)
      ' Row or Col is negative when the grid has no current cell, and then nothing is copied.
      Dim theRow As Integer = theGrid.Row
      Dim theCol As Integer = theGrid.Col
      If theRow >= 0 AndAlso theCol >= 0 Then
        Clipboard.SetDataObject(theGrid.Columns(theCol).CellText(theRow))
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Private Sub Paste() Handles MenuPaste.Click
    Try
      Dim myForm As Form = Me.ActiveMdiChild
      Dim iData As IDataObject = Clipboard.GetDataObject()
      ' Pastes only when the clipboard holds text. Other formats are ignored.
      If iData.GetDataPresent(DataFormats.Text) Then
        Dim theText As String = CStr(iData.GetData(DataFormats.Text))
        If TypeOf myForm.ActiveControl Is C1TrueDBGrid Then
          GridPaste(theText)
        Else
          myForm.ActiveControl.Text = theText
        End If
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Private Sub GridPaste(ByVal theText As String)
    Dim myForm As Form = Me.ActiveMdiChild
    Dim theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Try
      theGrid = DirectCast(myForm.ActiveControl, C1TrueDBGrid)
      Dim theRow As Integer = theGrid.Row
      Dim theCol As Integer = theGrid.Col
      If theRow >= 0 AndAlso theCol >= 0 Then
        ' Sets the current cell's text through its column, then RefreshCol redraws that column.
        ' Negative Row or Col leaves the grid unchanged.
        theGrid.Columns(theCol).Text = theText
        theGrid.RefreshCol(theCol)
      End If
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

  Private Sub Undo()
    Try
      ' Pops with Pop(1) and hands the object to the Undo overload that takes an UndoObject.
      Dim undoObj As UndoObject = m_undoStack.Pop(1)
      Undo(undoObj)
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

#End Region
  Private Sub ShowHelp()
    Try
      OQHelp.ShowHelp(Me.ActiveMdiChild)
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub
  Private Sub MenuHelpContents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpContents.Click
    Try
      OQHelp.ShowContents(Me.ActiveMdiChild)
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handled is set to True so the help request is not passed on to the parent after ShowHelp has
  ''' dealt with it.
  ''' </summary>
  Private Sub ExplorerForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
    ShowHelp()
    hlpevent.Handled = True
  End Sub

  ''' <summary>
  ''' Does the same as Undo(), but any exception is not caught here.
  ''' </summary>
  Private Sub UndoItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoItem1.Click
    Dim undoObj As UndoObject = m_undoStack.Pop(1)
    Undo(undoObj)
  End Sub
End Class
