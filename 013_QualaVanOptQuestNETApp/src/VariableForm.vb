' Edits one optimization decision variable in an MDI child window: its name, description, type
' chosen by radio buttons, lower and upper bounds, suggested value and step size. Each property
' reads or writes its control directly, so the controls themselves hold the form's state. The
' value getters first commit any typed text into the numeric control before reading it. The
' *Modified checks instead parse the raw text and compare it with the m_orig* fields, so those
' fields must hold the loaded values before any check is trusted.
Imports System.Math
Imports QualaVan.OptQuestNET

Partial Public Class VariableForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected m_var As DecisionVariable
    ''' <summary>
    ''' Backing store for TypeModified; only that property reads or writes it here.
    ''' </summary>
    Protected m_typeModified As Boolean
    ''' <summary>
    ''' Baselines for LowerBoundModified and UpperBoundModified; they stay 0.0 until assigned.
    ''' </summary>
    Protected m_origLowBound, m_origUpperBound As Double
    Protected m_origSuggValue As Double
    Protected m_origStep As Double
    Protected m_varList As DecisionVariableCollection
    ''' <summary>
    ''' Set True before InitializeComponent runs, so the flag is already raised while the designer
    ''' creates and fills the controls.
    ''' </summary>
    Protected m_ignoreTextChangeEvent As Boolean


    ''' <summary>
    ''' The given ExplorerForm becomes the MDI parent, so this window opens inside the explorer
    ''' rather than as a top-level form.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        m_ignoreTextChangeEvent = True
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.MdiParent = parent

        ' No variable or collection is attached at construction; both stay Nothing until assigned
        ' elsewhere.
        Me.m_var = Nothing
        Me.m_varList = Nothing
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose; on the finalizer path only
        ' the base class cleans up.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents NameLbl As System.Windows.Forms.Label
    Friend WithEvents DescrLbl As System.Windows.Forms.Label
    Friend WithEvents DescrText As System.Windows.Forms.TextBox
    Friend WithEvents TypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ContinuousRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DiscreteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents IntegerRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BinaryRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PermutationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ValueGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LBoundLbl As System.Windows.Forms.Label
    Friend WithEvents UBoundLbl As System.Windows.Forms.Label
    Friend WithEvents ErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents StepSizeLbl As System.Windows.Forms.Label
    Friend WithEvents SuggLbl As System.Windows.Forms.Label
    Friend WithEvents NumericLowBound As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents NumericSugg As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents NumericHighBound As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents NumericStep As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents DesignRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NameListText As System.Windows.Forms.TextBox
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
#End Region

    ''' <summary>
    ''' Reads and writes the name text box with no trimming or validation, so an empty name passes
    ''' through unchanged.
    ''' </summary>
    Public Property VarName() As String
        Get
            Return NameListText.Text
        End Get
        Set(ByVal value As String)
            NameListText.Text = value
        End Set
    End Property

    ''' <summary>
    ''' TextBox.Modified turns True on user edits and is reset when Text is assigned in code, so
    ''' setting Description clears it.
    ''' </summary>
    Protected ReadOnly Property DescriptionModified() As Boolean
        Get
            Return DescrText.Modified
        End Get
    End Property

    Protected Property Description() As String
        Get
            Return DescrText.Text
        End Get
        Set(ByVal value As String)
            DescrText.Text = value
        End Set
    End Property

    Private Property TypeModified() As Boolean
        Get
            Return m_typeModified
        End Get
        Set(ByVal value As Boolean)
            m_typeModified = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the first checked radio in the listed order and falls back to continuous
    ''' when none is checked; the setter leaves all radios unchanged for a value outside the six
    ''' cases.
    ''' </summary>
    Private Property [Type]() As DecisionVariable.VariableType
        Get
            If ContinuousRadio.Checked Then
                Return DecisionVariable.VariableType.VARCONTINUOUS
            ElseIf DiscreteRadio.Checked Then
                Return DecisionVariable.VariableType.VARDISCRETE
            ElseIf DesignRadio.Checked Then
                Return DecisionVariable.VariableType.VARDESIGN
            ElseIf IntegerRadio.Checked Then
                Return DecisionVariable.VariableType.VARINTEGER
            ElseIf BinaryRadio.Checked Then
                Return DecisionVariable.VariableType.VARBINARY
            ElseIf PermutationRadio.Checked Then
                Return DecisionVariable.VariableType.VARPERMUTATION
            Else
                Return DecisionVariable.VariableType.VARCONTINUOUS
            End If
        End Get
        Set(ByVal value As DecisionVariable.VariableType)
            Select Case value
                Case DecisionVariable.VariableType.VARCONTINUOUS
                    ContinuousRadio.Checked = True
                Case DecisionVariable.VariableType.VARDISCRETE
                    DiscreteRadio.Checked = True
                Case DecisionVariable.VariableType.VARDESIGN
                    DesignRadio.Checked = True
                Case DecisionVariable.VariableType.VARINTEGER
                    IntegerRadio.Checked = True
                Case DecisionVariable.VariableType.VARBINARY
                    BinaryRadio.Checked = True
                Case DecisionVariable.VariableType.VARPERMUTATION
                    PermutationRadio.Checked = True
            End Select
        End Set
    End Property

    Private ReadOnly Property LowerBoundModified() As Boolean
        Get
            ' Double.Parse uses the current culture and throws on empty or non-numeric text. The
            ' comparison is exact: with a baseline of 1.5, the text "1.50" parses to 1.5 and
            ' counts as unmodified.
            Dim current As Double = Double.Parse(NumericLowBound.Text)
            If current = m_origLowBound Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Property LowerBound() As Double
        Get
            ' Commits typed but uncommitted text into Value first, so the returned number matches
            ' what the user sees.
            NumericLowBound.UpdateValueWithCurrentText()
            Return CDbl(NumericLowBound.Value)
        End Get
        Set(ByVal value As Double)
            NumericLowBound.Value = value
        End Set
    End Property

    Private ReadOnly Property IntegerLowerBound() As Integer
        Get
            ' Math.Round rounds halves to even, so 2.5 gives 2 and 3.5 gives 4; CInt throws
            ' OverflowException outside the Integer range.
            Return CInt(Round(LowerBound))
        End Get
    End Property

    Private ReadOnly Property SuggestedValueModified() As Boolean
        Get
            ' Same exact text-to-baseline comparison as LowerBoundModified, against
            ' m_origSuggValue; it throws on unparsable text.
            Dim current As Double = Double.Parse(NumericSugg.Text)
            If current = m_origSuggValue Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Property SuggestedValue() As Double
        Get
            NumericSugg.UpdateValueWithCurrentText()
            Return CDbl(NumericSugg.Value)
        End Get
        Set(ByVal value As Double)
            NumericSugg.Value = value
        End Set
    End Property

    Private ReadOnly Property IntegerSuggestedValue() As Integer
        Get
            ' Uses the same half-to-even rounding and overflow rule as IntegerLowerBound.
            Return CInt(Round(Me.SuggestedValue))
        End Get
    End Property

    Private ReadOnly Property UpperBoundModified() As Boolean
        Get
            ' Compares the parsed upper-bound text with m_origUpperBound exactly; an empty box
            ' throws instead of returning a result.
            Dim current As Double = Double.Parse(NumericHighBound.Text)
            If current = m_origUpperBound Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Property UpperBound() As Double
        Get
            NumericHighBound.UpdateValueWithCurrentText()
            Return CDbl(NumericHighBound.Value)
        End Get
        Set(ByVal value As Double)
            NumericHighBound.Value = value
        End Set
    End Property

    Private ReadOnly Property IntegerUpperBound() As Integer
        Get
            ' An upper bound of 7.5 rounds to 8, and 6.5 rounds to 6.
            Return CInt(Round(UpperBound))
        End Get
    End Property

    Private ReadOnly Property DiscreteSetpSizeModified() As Boolean
        Get
            ' Compares the parsed step text with m_origStep, using the same culture and exception
            ' behaviour as the other checks.
            Dim current As Double = Double.Parse(NumericStep.Text)
            If current = m_origStep Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Property DiscreteStepSize() As Double
        Get
            NumericStep.UpdateValueWithCurrentText()
            ' The text is committed before reading, as in the other value getters, so the returned
            ' step is the number currently typed.
            Return CDbl(NumericStep.Value)
        End Get
        Set(ByVal value As Double)
            NumericStep.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a fixed dotted name; because it is Overridable, derived forms can supply a different
    ''' string set.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.DecisionVariableStrings"
        End Get
    End Property

End Class
