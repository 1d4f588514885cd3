' A dialog for choosing one element (a row, plus a column for two-dimensional arrays) of either a
' decision variable's or an output's simulation array. The constructor decides which of the two
' objects drives the form. Load copies that object's name, limits and current element into the
' spinners, and hides the column spinner for one-dimensional arrays. OK re-checks the typed text
' against those limits before closing with DialogResult.OK. The caller then reads Dimension1 and
' Dimension2.
Option Strict On
Option Explicit On 

Partial Public Class ArenaSelectArrayElementForm

    ''' <summary>
    ''' Any object that is not a DecisionVariable is cast to OutputVariable, so exactly one of the
    ''' two fields is set; every later branch tests _var to choose between them.
    ''' </summary>
    Public Sub New(ByVal obj As Object)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If TypeOf obj Is DecisionVariable Then
            _var = CType(obj, DecisionVariable)
            _outvar = Nothing
        Else
            _var = Nothing
            _outvar = CType(obj, OutputVariable)
        End If
    End Sub

#Region " Private varables "

    Private _var As DecisionVariable
    Private _outvar As OutputVariable

#End Region

#Region " Private methods "

    ''' <summary>
    ''' The resource base name that both Load and the OK handler use to build a ResourceManager over
    ''' this assembly.
    ''' </summary>
    Protected ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaSelectArrayElementFormStrings"
        End Get
    End Property

    Private Sub ArenaSelectArrayElementForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rm As System.Resources.ResourceManager
        rm = New System.Resources.ResourceManager(MyStrings, Me.GetType.Assembly())

        Try
            If _var IsNot Nothing Then
                Me.Text = rm.GetString("STR_CONTROLTITLE")
                LblPrompt.Text = rm.GetString("STR_SPECIFYCONTROL")
                LblName.Text = _var.Name
                ' The range is set before Value because NumericUpDown rejects a Value outside
                ' Minimum..Maximum.
                NumDim1.Minimum = CDec(_var.SimulationVar.Dim1LowerLimit)
                NumDim1.Maximum = CDec(_var.SimulationVar.Dim1UpperLimit)
                ' An ARRAY element type starts the spinner at 1; any other type shows its stored
                ' element. For example, with limits 1..10 and a stored Dim1 of 4, a non-ARRAY type
                ' shows 4.
                If _var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY Then
                    NumDim1.Value = CDec(1)
                Else
                    NumDim1.Value = CDec(_var.SimulationVar.Dim1)
                End If
                ' With one dimension the column controls are hidden, so OK skips the column check
                ' and Dimension2 reports -1.
                If _var.SimulationVar.NumDimensions = 1 Then
                    LblDim2.Visible = False
                    NumDim2.Visible = False
                Else
                    NumDim2.Minimum = CDec(_var.SimulationVar.Dim2LowerLimit)
                    NumDim2.Maximum = CDec(_var.SimulationVar.Dim2UpperLimit)
                    If _var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY Then
                        NumDim2.Value = 1
                    Else
                        NumDim2.Value = CDec(_var.SimulationVar.Dim2)
                    End If
                End If
            Else
                ' The output branch repeats the variable logic, reading limits and element from
                ' SimulationOutput instead.
                Me.Text = rm.GetString("STR_RESPONSETITLE")
                LblPrompt.Text = rm.GetString("STR_SPECIFYRESPONSE")
                LblName.Text = _outvar.Name
                NumDim1.Minimum = CDec(_outvar.SimulationOutput.Dim1LowerLimit)
                NumDim1.Maximum = CDec(_outvar.SimulationOutput.Dim1UpperLimit)
                If _outvar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                    NumDim1.Value = CDec(1)
                Else
                    NumDim1.Value = CDec(_outvar.SimulationOutput.Dim1)
                End If
                If _outvar.SimulationOutput.NumDimensions = 1 Then
                    LblDim2.Visible = False
                    NumDim2.Visible = False
                Else
                    NumDim2.Minimum = CDec(_outvar.SimulationOutput.Dim2LowerLimit)
                    NumDim2.Maximum = CDec(_outvar.SimulationOutput.Dim2UpperLimit)
                    If _outvar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                        NumDim2.Value = 1
                    Else
                        NumDim2.Value = CDec(_outvar.SimulationOutput.Dim2)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, such as a stored element outside its limits, is reported here and
            ' leaves the form partly filled.
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


#End Region

#Region " Public properties "

    Public Property Dimension1() As Integer
        Get
            Return Convert.ToInt32(NumDim1.Value)
        End Get
        Set(ByVal Value As Integer)
            NumDim1.Value = CDec(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 for one-dimensional arrays. It checks the same object the constructor chose, not
    ''' the visibility of the control.
    ''' </summary>
    Public Property Dimension2() As Integer
        Get
            If _var Is Nothing Then
                If _outvar.SimulationOutput.NumDimensions = 1 Then
                    Return -1
                End If
            Else
                If _var.SimulationVar.NumDimensions = 1 Then
                    Return -1
                End If
            End If
            Return Convert.ToInt32(NumDim2.Value)
        End Get
        Set(ByVal Value As Integer)
            NumDim2.Value = CDec(Value)
        End Set
    End Property

#End Region

#Region " Event handlers "

    ''' <summary>
    ''' The typed Text is parsed, not Value, so that out-of-range input still in the edit box is
    ''' caught. For example, with limits 1..5, typing 9 shows STR_ROWERR and the dialog stays open.
    ''' Empty text makes Int32.Parse throw, which is reported through ShowException.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        Dim rm As System.Resources.ResourceManager
        rm = New System.Resources.ResourceManager(MyStrings, Me.GetType.Assembly())

        Dim d, d2 As Integer
        Try
            d = System.Int32.Parse(NumDim1.Text)
            If CDec(d) > NumDim1.Maximum OrElse CDec(d) < NumDim1.Minimum Then
                MessageBox.Show(rm.GetString("STR_ROWERR"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
            ' The column is checked only when a second dimension exists.
            If NumDim2.Visible Then
                d2 = System.Int32.Parse(NumDim2.Text)
                If CDec(d2) > NumDim2.Maximum OrElse CDec(d2) < NumDim2.Minimum Then
                    MessageBox.Show(rm.GetString("STR_COLERR"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Return
                End If
            End If
            ' Setting DialogResult ends a modal ShowDialog. The form object stays available, so
            ' the caller can still read the Dimension properties.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only digits and Backspace get through, so a minus sign or decimal point cannot be typed.
    ''' </summary>
    Private Sub NumDim1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumDim1.KeyPress
        If Char.IsDigit(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same digit-and-Backspace filter as the row spinner. Pasted text bypasses KeyPress, so the
    ''' parse and range check in OK remain needed.
    ''' </summary>
    Private Sub NumDim2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumDim2.KeyPress
        If Char.IsDigit(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

#End Region

End Class
