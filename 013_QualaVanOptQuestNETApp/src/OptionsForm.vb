' Lets the user edit an Options object in an MDI child form. On load, the object's values are
' copied into the controls, localized captions are loaded, and the form is sized to the parent's
' ChildSize. CheckOptions validates when the form is activated and when the replication or
' log-path fields lose focus; it sets Options.Valid and marks faulty controls through the error
' provider. Clicking optimize copies the controls back into the same object, disables the inputs,
' and calls the parent ExplorerForm to run the optimization. OptOptions should be set before the
' form loads, or the load reports an exception instead of filling the controls.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Resources
Imports System.Reflection
Imports C1.Win.C1Input

Partial Public Class OptionsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The parent must be an ExplorerForm, because load, activation and optimize cast MdiParent
    ''' back to that type and call into it.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.MdiParent = parent
    End Sub

#Region " Properties"
    ' Overriding these properties in the right order 
    ' allow to access the different resources for English/ French/ Japanese
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            ' Resources are looked up in the assembly of the actual runtime type, so a subclass in
            ' another assembly finds its strings there.
            Return "QualaVan.OptQuestNETApp.OptionsFormStrings"
        End Get
    End Property

    Public Property Iterations() As Integer
        Get
            Return Convert.ToInt32(NumIterations.Value)
        End Get
        Set(ByVal Value As Integer)
            NumIterations.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Options is a reference type (it is tested with IsNot Nothing), so SaveOptions and
    ''' CheckOptions change the caller's object in place.
    ''' </summary>
    Private _options As Options
    Public Property OptOptions() As Options
        Get
            Return _options
        End Get
        Set(ByVal Value As Options)
            _options = Value
        End Set
    End Property
#End Region

#Region "Initialization Methods"

    Private Sub OptionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The controls are filled from the options first, then the captions are loaded, and
        ' finally the form is sized to the parent's child size.
        EditOptions()
        InitForm()
        Dim expParent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ResizeForm(expParent.ChildSize)
    End Sub

    Protected Overridable Sub InitForm()
        Try
            ' If loading fails, the exception is shown and any captions not yet assigned keep
            ' their designer text.
            Dim rm As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
            ChkNumIterations.Text = rm.GetString("STR_NUMITERATIONS")
            GroupPrecision.Text = rm.GetString("STR_REPSPERITERATION")

            RadioFixedReps.Text = rm.GetString("STR_FIXEDREPLICATIONS")
            RadioVaryReps.Text = rm.GetString("STR_VARYREPLICATIONS")
            LblMinReps.Text = rm.GetString("STR_MINREPLICATIONS")
            LblMaxReps.Text = rm.GetString("STR_MAXREPLICATIONS")
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ResizeForm(ByVal size As System.Drawing.Size)
        Me.Size = size
    End Sub

#End Region

#Region "OptionsForm specific methods"
    Protected Sub EditOptions()
        Try
            ChkAutomaticStop.Checked = _options.AutoStop
            ChkManualStop.Checked = _options.ManualStop
            ChkNumIterations.Checked = _options.IterationCountStop
            NumIterations.Value = _options.NumIterations
            ' The iteration spinner is editable only while its stop condition is checked, the same
            ' rule ChkNumIterations_CheckedChanged applies.
            NumIterations.Enabled = ChkNumIterations.Checked
            ChkSuggestedSols.Checked = _options.RunSuggestedSolutions
            NumTolerance.Value = _options.Tolerance
            TextSolutionsFile.Text = _options.SolutionLogFilePath

            ' Only the fields of the stored error-control mode are loaded; the spinners of the
            ' other mode keep their designer values.
            If (_options.ErrorControl = Options.ErrorControlType.VARYREPLICATIONS) Then
                RadioVaryReps.Checked = True
                NumMinReps.Value = _options.NumMinimumReplications
                NumMaxReps.Value = _options.NumMaximumReplications
                ' The confidence value is stored as a fraction and shown as a percent, so 0.05
                ' appears as 5. SaveOptions divides it by 100 again.
                NumCIPct.Value = CDec(_options.ConfidenctErrorPct * 100)
            Else
                RadioFixedReps.Checked = True
                NumFixedReps.Value = _options.NumFixedReplications
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Sub CheckOptions()
        Try
            Dim rm As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)

            ' Old marks are cleared first so that fixed problems lose their icon. Valid starts
            ' True, and any failed check below turns it False.
            ErrProvider.SetError(ChkManualStop, "")
            ErrProvider.SetError(NumMaxReps, "")
            ErrProvider.SetError(LblLogFile, "")
            _options.Valid = True

            ' Check stopping conditions
            If Not (ChkNumIterations.Checked OrElse ChkAutomaticStop.Checked OrElse ChkManualStop.Checked OrElse ChkSuggestedSols.Checked) Then
                ' At least one of the four stop conditions must be checked. The error is anchored
                ' on ChkManualStop, which is why the checkbox handlers clear that control's error.
                ErrProvider.SetError(ChkManualStop, rm.GetString("STR_STOPERROR"))
                _options.Valid = False
            End If

            If RadioVaryReps.Checked = True Then
                ' Equal values also fail: a minimum of 5 with a maximum of 5 is flagged. This
                ' check runs only in varying-replications mode.
                If NumMinReps.Value >= NumMaxReps.Value Then
                    ErrProvider.SetError(NumMaxReps, rm.GetString("STR_MAXREPSERROR"))
                    _options.Valid = False
                End If
            End If

            ' Only the folder is checked, not the file. For example, C:\logs\run.log passes
            ' whenever C:\logs exists.
            If Not Directory.Exists(Path.GetDirectoryName(TextSolutionsFile.Text)) Then
                ErrProvider.SetError(LblLogFile, rm.GetString("STR_DIRERROR"))
                _options.Valid = False
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            ' Any exception counts as invalid. The guard covers the case where _options is
            ' Nothing, in which the earlier assignment already threw.
            If _options IsNot Nothing Then _options.Valid = False
        End Try
    End Sub

    Public Overridable Sub SaveOptions()
        If _options Is Nothing Then Return
        ' Validation sets Valid and marks the controls, but the values below are written whether
        ' or not it passed.
        CheckOptions()
        _options.NumIterations = Iterations
        _options.IterationCountStop = ChkNumIterations.Checked
        _options.ManualStop = ChkManualStop.Checked
        _options.AutoStop = ChkAutomaticStop.Checked
        _options.RunSuggestedSolutions = ChkSuggestedSols.Checked
        _options.Tolerance = CDbl(NumTolerance.Value)
        _options.SolutionLogFilePath = TextSolutionsFile.Text

        ' When the simulation lacks error control, the mode is forced to NONE and the fixed
        ' replication count is still saved, whichever radio button is selected.
        If Not SimulationIF.SupportsErrorControl Then
            _options.ErrorControl = Options.ErrorControlType.NONE
            _options.NumFixedReplications = Convert.ToInt32(NumFixedReps.Value)
        ElseIf RadioVaryReps.Checked = True Then
            _options.ErrorControl = Options.ErrorControlType.VARYREPLICATIONS
            _options.NumMinimumReplications = Convert.ToInt32(NumMinReps.Value)
            _options.NumMaximumReplications = Convert.ToInt32(NumMaxReps.Value)
            ' The percent is converted back to a fraction, so 5 becomes 0.05.
            _options.ConfidenctErrorPct = Convert.ToDouble(NumCIPct.Value / 100)
        Else
            _options.ErrorControl = Options.ErrorControlType.FIXEDREPLICATIONS
            _options.NumFixedReplications = Convert.ToInt32(NumFixedReps.Value)
        End If
    End Sub
#End Region

#Region " Box Checked Changed Events "
    Private Sub Replications_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only the spinners of the selected replication mode stay editable.
        NumFixedReps.Enabled = RadioFixedReps.Checked
        NumMinReps.Enabled = RadioVaryReps.Checked
        NumMaxReps.Enabled = RadioVaryReps.Checked
        NumCIPct.Enabled = RadioVaryReps.Checked
    End Sub

    Private Sub ChkNumIterations_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkNumIterations.CheckedChanged
        NumIterations.Enabled = ChkNumIterations.Checked
        If ChkNumIterations.Checked Then
            ' Any checked stop condition satisfies the rule in CheckOptions, so the stop error
            ' clears at once. Unchecking does not re-flag it until the next validation.
            ErrProvider.SetError(ChkManualStop, "")
        End If
    End Sub

    Private Sub BtnBrowse_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Dim fDlg As New SaveFileDialog()
        fDlg.Filter = "log files (*.log)|*.log|All files (*.*)|*.*"
        fDlg.FileName = TextSolutionsFile.Text
        ' Errors from the dialog are shown, and Finally disposes the dialog in every case.
        Try
            fDlg.InitialDirectory = TextSolutionsFile.Text
            If fDlg.ShowDialog() = DialogResult.OK Then
                TextSolutionsFile.Text = fDlg.FileName
                ' Picking a path clears the directory error without waiting for the next
                ' validation.
                ErrProvider.SetError(LblLogFile, "")
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            fDlg.Dispose()
        End Try
    End Sub

    Private Sub BtnOptimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOptimize.Click
        Try
            SaveOptions()
            ' The inputs are disabled for the duration of the RunOptimization call. Finally
            ' re-enables them even if saving or the run throws.
            EnableControls(False)

            Dim expParent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
            expParent.RunOptimization()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Disabling a group box also disables the controls inside it, so this covers every editable
    ''' input on the form.
    ''' </summary>
    Private Sub EnableControls(ByVal enable As Boolean)
        GroupStopOpts.Enabled = enable
        GroupTolerance.Enabled = enable
        GroupPrecision.Enabled = enable
        TextSolutionsFile.Enabled = enable
        BtnBrowse.Enabled = enable
        BtnOptimize.Enabled = enable
    End Sub

    Private Sub NumMinReps_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumMinReps.Leave
        ' Leaving either replication spinner or the log path revalidates the whole form.
        CheckOptions()
    End Sub

    Private Sub NumMaxReps_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumMaxReps.Leave
        CheckOptions()
    End Sub

    Private Sub TextSolutionsFile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextSolutionsFile.Leave
        CheckOptions()
    End Sub

    Private Sub ChkSuggestedSols_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSuggestedSols.CheckedChanged
        ' While this box is checked, the other three stop boxes are disabled but keep their
        ' checked state. The iteration spinner is enabled only if its box is both enabled and
        ' checked.
        ChkAutomaticStop.Enabled = Not ChkSuggestedSols.Checked
        ChkManualStop.Enabled = Not ChkSuggestedSols.Checked
        ChkNumIterations.Enabled = Not ChkSuggestedSols.Checked
        NumIterations.Enabled = ChkNumIterations.Enabled AndAlso ChkNumIterations.Checked
        If (ChkSuggestedSols.Checked) Then
            ErrProvider.SetError(ChkManualStop, "")
        End If
    End Sub

    Private Sub OptionsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'We need here to get the exporer form from the MDI parent
        'Otherwise the wrong instance of the ExplorerForm is returned with the New.
        'The current instance of the ExplorerForm is its MDI parent
        Dim expParent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)

        ' The count is read on every activation, so it follows the current problem. Zero unchecks
        ' and disables the option; 3 gives the label text ending in "(3)".
        Dim numSuggestedSolns As Integer = expParent.OptProblem.NumUserSolutions
        Select Case numSuggestedSolns
            Case 0
                ChkSuggestedSols.Checked = False
                ChkSuggestedSols.Enabled = False
            Case Else

                ChkSuggestedSols.Enabled = True
                ChkSuggestedSols.Text = "Run only suggested solutions (" + numSuggestedSolns.ToString() + ")"
        End Select
        CheckOptions()
        Me.Refresh()
    End Sub

    Private Sub ChkAutomaticStop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAutomaticStop.CheckedChanged
        ' A checked automatic stop satisfies the stop rule, so its error clears at once.
        If (ChkAutomaticStop.Checked) Then
            ErrProvider.SetError(ChkManualStop, "")
        End If
    End Sub

    Private Sub ChkManualStop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkManualStop.CheckedChanged
        ' A checked manual stop satisfies the stop rule, so its error clears at once.
        If (ChkManualStop.Checked) Then
            ErrProvider.SetError(ChkManualStop, "")
        End If
    End Sub

#End Region

End Class
