' Lets the user pick how to refine the results of an optimization: no refinement, extra
' replications of the best solutions, or rank and select. On load, all inputs are disabled and
' defaults are filled in from the optimization's completed iteration count, its maximum
' replications and its two best objective values, and the form then takes its size from the MDI
' parent. Checking a radio button enables only that mode's inputs and switches the parent's refine
' menu and toolbar on or off. The run button reads the inputs and passes them to the parent's
' RunMoreReplications or RunRankAndSelect.
Imports QualaVan.OptQuestNet

Public Class AdvancedOptimizationForm

    ''' <summary>
    ''' The Load, radio and run handlers all cast MdiParent to ExplorerForm, so the parent given
    ''' here must stay the MDI parent.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal opt As Optimization)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        MdiParent = parent
        m_opt = opt
        _problem = problem

    End Sub

    ''' <summary>
    ''' Supplies the completed iteration count, the maximum replications and the best solutions used
    ''' for the defaults.
    ''' </summary>
    Protected m_opt As Optimization
    Private _problem As ProblemDefinition
    Protected m_GridData As System.Data.DataTable
    ''' <summary>
    ''' Caps the default solution counts, e.g. 40 completed iterations give 25 and 10 give 10.
    ''' </summary>
    Private Const NUMROWS As Integer = 25
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.AdvancedOptimizationFormStrings"
        End Get
    End Property
    Public Sub ResizeForm(ByVal size As System.Drawing.Size)
        Me.Size = size
    End Sub
    ''' <summary>
    ''' The base version only disables the inputs, so nothing is editable until a radio button
    ''' enables it.
    ''' </summary>
    Protected Overridable Sub InitForm()
        Try
            DisableControls()
        Catch ex As System.Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    Protected Sub SetDefaults()
        Try
            Dim n As Integer = System.Math.Min(NUMROWS, m_opt.GetNumberofCompletedIterations)
            NumRepSolutions.Value = n
            ' RunAdvanced reads the number before the first "%" in this text, so the items must
            ' keep that form.
            ComboProb.SelectedIndex = 2
            NumRSSolCount.Value = n
            NumRSReps.Value = m_opt.GetMaximumReplications + 10
            Dim z As Double = DefaultIndifferenceZone()
            ' Small zones get six decimals so they don't show as zero, e.g. 0.00001 becomes
            ' "0.000010", where F2 would give "0.00".
            If z < 1 Then
                IZone.Value = z.ToString("F6")
            Else
                IZone.Value = z.ToString("F2")
            End If


        Catch ex As System.Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Objectives 100 and 95 give 0.5; two equal values of 100 give 1; equal values that are zero
    ''' or negative fall back to 0.00001. If an error is shown, the function ends without a Return
    ''' and gives 0.
    ''' </summary>
    Protected Function DefaultIndifferenceZone() As Double
        Try
            'get the best and the second-best solution
            Dim sol1 As com.qualavan.optquest.COptQuestSolution = m_opt.GetNthBestSolution(1)
            Dim sol2 As com.qualavan.optquest.COptQuestSolution = m_opt.GetNthBestSolution(2)
            'get their objective values
            Dim o1 As Double = sol1.GetObjectiveValue
            Dim o2 As Double = sol2.GetObjectiveValue
            'set the default indifference zone as a tenth of the difference 
            '  between the best solutions, else a hundredth of the best value
            Dim z As Double = Math.Abs(o1 - o2) * 0.1
            If z > 0 Then Return z
            z = o1 * 0.01
            If z > 0 Then Return z
            Return 0.00001
        Catch ex As System.Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function
    Protected Sub DisableControls()
        NumMaxReps.Enabled = False
        NumRepSolutions.Enabled = False
        NumRSReps.Enabled = False
        NumRSSolCount.Enabled = False
        IZone.Enabled = False
        ComboProb.Enabled = False
        BtnRunAdv.Enabled = False
    End Sub


    Private Sub AdvancedOptimizationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
        SetDefaults()
        ' ChildSize from the parent sets the form's size once defaults are in place.
        Dim parent As ExplorerForm = Me.MdiParent
        ResizeForm(parent.ChildSize)
    End Sub


    Private Sub Radio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioReplications.CheckedChanged, RadioRankSelect.CheckedChanged, RadioNone.CheckedChanged
        Try
            Dim MDIparent As ExplorerForm = Me.MdiParent
            ' Skips the update while MdiParent is not yet set, for example if the event fires
            ' before the constructor assigns it.
            If MDIparent Is Nothing Then Return
            ' Disables everything first so that only the checked mode's inputs end up enabled.
            DisableControls()
            If RadioNone.Checked Then
                MDIparent.EnableRefineSolutionsMenuAndToolbar(False)
            ElseIf RadioReplications.Checked Then
                'basic replications:
                NumMaxReps.Enabled = True
                NumRepSolutions.Enabled = True
                BtnRunAdv.Enabled = True
                MDIparent.EnableRefineSolutionsMenuAndToolbar(True)
            ElseIf RadioRankSelect.Checked Then
                'advanced: rank and select:
                NumRSReps.Enabled = True
                NumRSSolCount.Enabled = True
                IZone.Enabled = True
                ComboProb.Enabled = True
                BtnRunAdv.Enabled = True
                MDIparent.EnableRefineSolutionsMenuAndToolbar(True)
            End If
        Catch ex As System.Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


    Private Sub BtnRunAdv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRunAdv.Click
        RunAdvanced()
    End Sub
    Public Sub RunAdvanced()
        Try
            If RadioReplications.Checked Then
                ' Disables the form while the parent runs the replications; the Finally block
                ' enables it again even when an error is shown.
                Me.Enabled = False
                CType(Me.MdiParent, ExplorerForm).RunMoreReplications(NumMaxReps.Text, NumRepSolutions.Text)

            ElseIf RadioRankSelect.Checked Then
                ' Commas are turned into periods so that "0,5" and "0.5" both parse as 0.5 under
                ' the invariant culture.
                Dim indifZone As Double = Double.Parse(IZone.Text.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture)
                ' "95%" gives "95" and so p = 0.95; text with no "%" makes Substring throw, and
                ' the general handler shows that error.
                Dim probStr As String = ComboProb.Text.Substring(0, ComboProb.Text.IndexOf("%"))
                Dim p As Double = Double.Parse(probStr, System.Globalization.CultureInfo.InvariantCulture) / 100
                ' Disabled only after parsing succeeds, so a parse error leaves the inputs
                ' editable.
                Me.Enabled = False
                CType(Me.MdiParent, ExplorerForm).RunRankAndSelect(indifZone, p, NumRSReps.Text, NumRSSolCount.Text)

            End If
        Catch ex As com.qualavan.optquest.COptQuestException
            OptQuestEx.ShowOQExException(ex)
        Catch ex As System.Exception
            OptQuestEx.ShowException(ex)
        Finally
            Me.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Only digits and backspace get through, so these boxes hold whole counts.
    ''' </summary>
    Private Sub NumMaxReps_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumMaxReps.KeyPress
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub NumRepSolutions_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumRepSolutions.KeyPress
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub NumRSReps_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumRSReps.KeyPress
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub NumRSSolCount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumRSSolCount.KeyPress
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts both "." and "," because RunAdvanced turns either into a decimal point.
    ''' </summary>
    Private Sub IZone_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IZone.KeyPress
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse e.KeyChar = ","c OrElse e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub
End Class
