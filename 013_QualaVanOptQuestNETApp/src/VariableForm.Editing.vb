Imports C1.Win.C1Input

Partial Public Class VariableForm
	Inherits System.Windows.Forms.Form

#Region " member variables "
#End Region
#Region " controls "
#End Region
#Region " public "
	'used when we are editing a single var
	Public Sub EditVariable(ByVal var As DecisionVariable)
		Try
			Me.BtnOK.Enabled = False
			Me.TypeModified = False

			' Loading values fires TextChanged. While this flag is set, those events neither
			' enable OK nor push undo. Finally clears it even if loading fails.
			m_ignoreTextChangeEvent = True 'this is so when we load the form they won't count as user changes

			m_varList = Nothing
			m_var = var
			Me.VarName = var.Name
			Me.Description = var.Description
			Me.Type = var.Type
			Me.LowerBound = var.LowerBound
			m_origLowBound = var.LowerBound
			Me.SuggestedValue = var.SuggestedValue
			m_origSuggValue = var.SuggestedValue
			Me.UpperBound = var.UpperBound
			m_origUpperBound = var.UpperBound
			Me.DiscreteStepSize = var.DiscreteStepSize
			m_origStep = var.DiscreteStepSize

			SetSimulationSpecificFields()
			FormHasErrors()
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		Finally
			m_ignoreTextChangeEvent = False
		End Try
	End Sub

	'pass in a list of variables to edit
	Public Sub EditVariableList(ByVal varList As DecisionVariableCollection)
		Try
			Me.BtnOK.Enabled = False
			m_ignoreTextChangeEvent = True 'this is so when we load the form they won't count as user changes

			Me.TypeModified = False

			m_varList = varList
			m_var = Nothing
			Me.VarName = varList.Item(0).Name
			' The display joins all names, e.g. "x1, x2, x3". An empty list throws on Item(0), and
			' the Catch below reports it.
			For ix As Integer = 1 To varList.Count - 1
				Me.VarName &= ", " & varList.Item(ix).Name
			Next
			' All fields shown come from the first variable.
			m_var = varList.Item(0) 'set this to the first variable? can't think of anything better to do
			Me.Description = m_var.Description
			Me.Type = m_var.Type
			Me.LowerBound = m_var.LowerBound
			m_origLowBound = m_var.LowerBound
			Me.SuggestedValue = m_var.SuggestedValue
			m_origSuggValue = m_var.SuggestedValue
			Me.UpperBound = m_var.UpperBound
			m_origUpperBound = m_var.UpperBound
			Me.DiscreteStepSize = m_var.DiscreteStepSize
			m_origStep = m_var.DiscreteStepSize

			Me.SetSimulationSpecificFields()
			Me.FormHasErrors()
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		Finally
			m_ignoreTextChangeEvent = False
		End Try
	End Sub
#End Region
#Region " protected "
	Protected Overridable Sub SetSimulationSpecificFields()
		If Not (m_varList Is Nothing) Then
			' var list (common case), hide the variable name and let the textbox
			' for variable names stretch from start of dialog to OK button
			NameLbl.Visible = False
			' The name list is widened by the label's width and moved to the label's position, once.
			If Not NameListText.Location.Equals(NameLbl.Location) Then
				NameListText.Width += NameLbl.Width
				NameListText.Location = New Point(NameLbl.Location.X, NameLbl.Location.Y)
			End If
		End If
	End Sub

	Public Function FormHasErrors() As Boolean
		Me.CheckBounds()

		If GroupBoxHasErrors(Me.ValueGroup) Then
			Return True
		End If

		Return False
	End Function

	Private Function GroupBoxHasErrors(ByVal group As GroupBox) As Boolean
		Dim ctrl As Control
		For Each ctrl In New ArrayList(group.Controls)
			If (Me.ErrProvider.GetError(ctrl).Length > 0) Then
				' Focus goes to the first control in ValueGroup that has an error, so validating
				' also moves the cursor. Controls outside that group are not checked.
				Me.ActiveControl = ctrl
				ctrl.Focus()
				Return True
			End If
		Next
		Return False
	End Function

	Private Sub CheckBounds()
		Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)

		If UpperBound >= LowerBound Then
			Me.ErrProvider.SetError(NumericLowBound, "")
		Else
			Me.ErrProvider.SetError(NumericLowBound, rm.GetString("STR_BADLB"))
		End If

		Me.ErrProvider.SetError(NumericSugg, "")
		If (SuggestedValue < LowerBound) Or (SuggestedValue > UpperBound) Then
			Me.ErrProvider.SetError(NumericSugg, rm.GetString("STR_BADSUGG"))
		End If
		If DiscreteRadio.Checked Then
			'also need to check that the suggested value has an allowed value.
			Dim val As New OQDouble((SuggestedValue - LowerBound) Mod DiscreteStepSize)
			If val.EQ(0.0) Then
				' The early returns keep any range error already set on NumericSugg, so both
				' checks apply together.
				Return
			ElseIf DiscreteStepSize < 1 Then
				' A step below 1 rarely divides exactly in binary floating point, so the check is
				' repeated on values scaled by 1000. With lower 0, step 0.1 and suggested 0.3, the
				' first Mod gives about 0.1, but 300 Mod 100 gives 0.
				val = New OQDouble(((SuggestedValue * 1000) - (LowerBound * 1000)) Mod (DiscreteStepSize * 1000))
				If val.EQ(0.0) Then
					Return
				End If
			End If

			Me.ErrProvider.SetError(NumericSugg, rm.GetString("STR_BADSUGG2"))
			Return
		End If


	End Sub

	Protected Overridable Sub SaveVariable()
		'if we are editing a single var (m_var != null), fill the variable values
		'if we are editing a list of vars, fill the values for all of them
		Try
			If (m_varList Is Nothing) Then
				FillVariable(m_var)
			Else
				For Each var As DecisionVariable In m_varList
					' FillVariable catches its own errors, so one failing variable doesn't stop
					' the rest being filled.
					FillVariable(var)
				Next
			End If
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try
	End Sub

	Protected Sub FillVariable(ByVal var As DecisionVariable)
		'fill the values of the input variable var based on what is on the form
		'set an error on the variable if the form has errors
		'if any of the values on the form are changed, include the variable
		'so if a small mod is made (typing in a description), the variable gets included...
		Dim hasChanged As Boolean = False
		Try
			' Validity comes from the shared form, so in list mode every variable gets the same
			' Valid value. This call can also move focus.
			var.Valid = Not FormHasErrors()
			' Only fields flagged as modified are written. In list mode each variable keeps its
			' own values for fields the user left alone.
			If Me.DescriptionModified Then
				var.Description = Me.Description
				hasChanged = True
			End If

			If Me.TypeModified Then
				var.Type = Me.Type
				hasChanged = True
			End If

			If Me.LowerBoundModified Then
				var.LowerBound = Me.LowerBound
				hasChanged = True
			End If

			If Me.SuggestedValueModified Then
				var.SuggestedValue = Me.SuggestedValue
				hasChanged = True
			End If

			If Me.UpperBoundModified Then
				var.UpperBound = Me.UpperBound
				hasChanged = True
			End If

			If Me.DiscreteSetpSizeModified Then
				var.DiscreteStepSize = Me.DiscreteStepSize
				hasChanged = True
			End If

			' Inclusion is only ever turned on here, never cleared. It needs an actual change and
			' AllowInclude.
			var.Included = var.Included Or ((hasChanged) And (var.AllowInclude))
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try
	End Sub
#End Region
#Region " private "
	Private Sub NumericLowBound_Leave1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericLowBound.Leave
		CheckBounds()
	End Sub

	Private Sub NumericHighBound_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericHighBound.Leave
		CheckBounds()
	End Sub

	Private Sub NumericSugg_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericSugg.Leave
		CheckBounds()
	End Sub

	Private Sub NumericStep_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericStep.Leave
		CheckBounds()
	End Sub

	Private Sub Radio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
	ContinuousRadio.CheckedChanged, _
	DiscreteRadio.CheckedChanged, _
	IntegerRadio.CheckedChanged, _
	BinaryRadio.CheckedChanged, _
	PermutationRadio.CheckedChanged

		Me.TypeModified = True
		' The undo snapshot is taken before SetDataTypes and EnableControls overwrite values.
		' Bounds are checked only after EnableControls has forced the bounds for the new type.
		Me.AddToUndoStack()
		Me.SetDataTypes()
		Me.EnableControls()
		Me.CheckBounds()

		If (BinaryRadio.Checked) Then
			' This runs after CheckBounds, so this value is checked on the next Leave or save.
			Me.NumericSugg.Value = 1.0
		End If
	End Sub

	Private Sub EnableControls()
		Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)

		Try
			'Re-enable NumericSugg control. The disable code for the Binary and related disables weren't reversed
			'when moving to other types. The rest of the code either didn't seem to care about the Enabled status,
			'or reenabled itself. Or it should have.
			NumericSugg.Enabled = True
			If ContinuousRadio.Checked Then
				NumericLowBound.Enabled = True
				LBoundLbl.Enabled = True
				NumericHighBound.Enabled = True
				UBoundLbl.Enabled = True
				NumericStep.Visible = False
				StepSizeLbl.Visible = False
			ElseIf (DiscreteRadio.Checked) Then
				NumericLowBound.Enabled = True
				LBoundLbl.Enabled = True
				NumericHighBound.Enabled = True
				UBoundLbl.Enabled = True
				' Show and enable the step control for discrete variables.
				NumericStep.Visible = True
				NumericStep.Enabled = True
				StepSizeLbl.Visible = True
				StepSizeLbl.Enabled = True
				' A 0 step would break the Mod test in CheckBounds.
				If NumericStep.Value = 0 Then
					NumericStep.Value = 1
				End If

			ElseIf (DesignRadio.Checked) Then
				NumericLowBound.Enabled = True
				LBoundLbl.Enabled = True
				NumericHighBound.Enabled = True
				UBoundLbl.Enabled = True
				NumericStep.Visible = False
				StepSizeLbl.Visible = False
			ElseIf (IntegerRadio.Checked) Then
				NumericLowBound.Enabled = True
				LBoundLbl.Enabled = True
				NumericHighBound.Enabled = True
				UBoundLbl.Enabled = True
				NumericStep.Visible = True
				NumericStep.Enabled = False
				' Integer variables always use step 1, and the control is disabled so it can't be
				' edited.
				NumericStep.Value = 1.0
				StepSizeLbl.Visible = True
				StepSizeLbl.Enabled = False
			ElseIf (BinaryRadio.Checked) Then
				NumericLowBound.Enabled = False
				' Binary and permutation types force bounds 0 to 1 and lock them.
				NumericLowBound.Value = 0
				LBoundLbl.Enabled = False
				NumericHighBound.Enabled = False
				NumericHighBound.Value = 1
				UBoundLbl.Enabled = False
				NumericStep.Visible = False
				StepSizeLbl.Visible = False
			ElseIf (PermutationRadio.Checked) Then
				NumericLowBound.Enabled = False
				NumericLowBound.Value = 0
				LBoundLbl.Enabled = False
				NumericHighBound.Enabled = False
				NumericHighBound.Value = 1
				UBoundLbl.Enabled = False
				NumericStep.Visible = False
				StepSizeLbl.Visible = False
			End If
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try

		Me.Refresh()
	End Sub

	Private Sub SetDataTypes()
		Try
			If (ContinuousRadio.Checked) OrElse (DiscreteRadio.Checked) Then
				' The value is written back from the typed property before DataType changes. The
				' integer branch uses the Integer* properties instead.
				NumericLowBound.Value = LowerBound
				NumericLowBound.DataType = GetType(Decimal)
				NumericLowBound.FormatType = CType(0, FormatTypeEnum)
				NumericSugg.Value = SuggestedValue
				NumericSugg.DataType = GetType(Decimal)
				NumericSugg.FormatType = CType(0, FormatTypeEnum)
				NumericHighBound.Value = UpperBound
				NumericHighBound.DataType = GetType(Decimal)
				NumericHighBound.FormatType = CType(0, FormatTypeEnum)
			Else
				NumericLowBound.Value = IntegerLowerBound
				NumericLowBound.DataType = GetType(Integer)
				NumericLowBound.FormatType = CType(10, FormatTypeEnum)
				NumericSugg.Value = IntegerSuggestedValue
				NumericSugg.DataType = GetType(Integer)
				NumericSugg.FormatType = CType(10, FormatTypeEnum)
				NumericHighBound.Value = IntegerUpperBound
				NumericHighBound.DataType = GetType(Integer)
				NumericHighBound.FormatType = CType(10, FormatTypeEnum)
			End If
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try
	End Sub

	Public Sub ResizeForm(ByVal size As Size)
		Me.Size = size
	End Sub

	Private Sub VariableForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		InitForm()

		'set the size of the child form to be the appropriate size
		Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
		Me.ResizeForm(parent.ChildSize)
	End Sub

	Protected Overridable Sub InitForm()
	End Sub

	'When someone edits the form, call this
	Private Sub MyTextChangedEvent(ByVal sender As Object, ByVal e As EventArgs) Handles _
	NumericLowBound.TextChanged, _
	NumericSugg.TextChanged, _
	NumericHighBound.TextChanged, _
	NumericStep.TextChanged, _
	DescrText.TextChanged

		AddToUndoStack()
	End Sub

	Protected Sub AddToUndoStack()
		'don't keep track of undo if the user isn't in control
		Try
			If Not (m_ignoreTextChangeEvent) Then
				BtnOK.Enabled = True

				Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
				'Add the data to the undo stack
				If m_varList Is Nothing Then
					parent.UpdateUndoStack(m_var, UndoObject.UndoActionType.UNDOMODIFY)
				Else
					parent.UpdateUndoStack(m_varList, UndoObject.UndoActionType.UNDOMODIFY)
				End If
				' Only the first user edit after a load pushes an undo snapshot, taken before the
				' change is saved. Later edits are ignored until EditVariable or EditVariableList
				' resets the flag.
				m_ignoreTextChangeEvent = True
			End If
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try
	End Sub

	Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
		SaveVariable()
		BtnOK.Enabled = False
		Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
		parent.EndEdit()
	End Sub

	Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
		' Cancel writes nothing to the variables. Any undo snapshot already pushed stays on the
		' stack.
		BtnOK.Enabled = False
		Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
		parent.EndEdit()
	End Sub

	Public Function SaveEditorChanges() As DialogResult
		Try
			' An enabled OK button serves as the unsaved-changes flag.
			If Not BtnOK.Enabled Then
				'no changes to save
				Return System.Windows.Forms.DialogResult.No
			End If

			Dim rm As New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)

			Dim ret As DialogResult = System.Windows.Forms.MessageBox.Show(rm.GetString("STR_CONFIRMSAVE"), Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, _
			MessageBoxDefaultButton.Button1)
			If (ret = System.Windows.Forms.DialogResult.Yes) Then
				Me.SaveVariable()
			End If

			' Yes has already saved. No and Cancel are passed back so the caller can decide
			' whether to close.
			Return ret
		Catch ex As Exception
			OptQuestEx.ShowException(ex)
		End Try
		' Reached only after an exception. Nothing converts to DialogResult.None.
		Return Nothing
	End Function

#End Region


End Class
