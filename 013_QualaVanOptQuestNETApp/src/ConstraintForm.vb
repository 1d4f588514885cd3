' Defines a Windows Forms MDI child window for editing a Constraint that belongs to a
' ProblemDefinition, with name and description fields, a tree view, an expression text box and a
' bank of operator and math-function buttons. The constructor builds the controls with
' m_ignoreTextChangeEvent raised, then attaches the form to the ExplorerForm passed in as its MDI
' parent. The constraint and problem being edited are held in protected fields, so any code
' working with this form reads the same shared state.
Imports QualaVan.OptQuestInterop
Imports System.Windows.Forms
Imports QualaVan.Serialization
Partial Public Class ConstraintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VARIABLENODE and OUTPUTSNODE must stay distinct values, or comparisons against them could
    ''' not tell the two node kinds apart.
    ''' </summary>
    Protected Const VARIABLENODE As Integer = 0
    Protected Const OUTPUTSNODE As Integer = 1

    ''' <summary>
    ''' The constructor leaves m_constraint and m_problem as Nothing, so they must be assigned
    ''' before any code reads them.
    ''' </summary>
    Protected m_constraint As Constraint
    Protected m_problem As ProblemDefinition

    ' This states that we should ignore events from the text change etc.
    Protected m_ignoreTextChangeEvent As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New()

        ' InitializeComponent assigns control properties such as Text, which raises change events.
        ' The flag is raised first so handlers that check it can skip events fired while the form
        ' is still being built.
        m_ignoreTextChangeEvent = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The flag is lowered once the controls exist, so later edits by the user are handled
        ' normally.
        m_ignoreTextChangeEvent = False

        'Add any initialization after the InitializeComponent() call

        Me.MdiParent = parent

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. When disposing is False,
        ' other managed objects may already have been finalized.
        If disposing Then
            ' components stays Nothing if the designer created nothing that needs container
            ' disposal, so it is checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ExpLbl As System.Windows.Forms.Label
    Friend WithEvents DescrLbl As System.Windows.Forms.Label
    Friend WithEvents NameText As System.Windows.Forms.TextBox
    Friend WithEvents NameLbl As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents DescrText As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ErrProvider can flag a control with an error icon beside it, without blocking input.
    ''' </summary>
    Friend WithEvents ErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SumAllBtn As System.Windows.Forms.Button
    Friend WithEvents ExprTxt As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BtnCheckExp As System.Windows.Forms.Button
    Friend WithEvents MaximizeBtn As System.Windows.Forms.RadioButton
    Friend WithEvents MinimizeBtn As System.Windows.Forms.RadioButton
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnDtoR As System.Windows.Forms.Button
    Friend WithEvents BtnRtoD As System.Windows.Forms.Button
    ''' <summary>
    ''' BtnGE, BtnEq and BtnLE cover the three relations a constraint expression can state.
    ''' </summary>
    Friend WithEvents BtnGE As System.Windows.Forms.Button
    Friend WithEvents BtnEq As System.Windows.Forms.Button
    Friend WithEvents BtnLE As System.Windows.Forms.Button
    Friend WithEvents BtnAtan2 As System.Windows.Forms.Button
    Friend WithEvents BtnAtan As System.Windows.Forms.Button
    Friend WithEvents BtnAcos As System.Windows.Forms.Button
    Friend WithEvents BtnAsin As System.Windows.Forms.Button
    Friend WithEvents BtnTanh As System.Windows.Forms.Button
    Friend WithEvents BtnCosh As System.Windows.Forms.Button
    Friend WithEvents BtnSinh As System.Windows.Forms.Button
    Friend WithEvents BtnTan As System.Windows.Forms.Button
    Friend WithEvents BtnCos As System.Windows.Forms.Button
    Friend WithEvents BtnSin As System.Windows.Forms.Button
    Friend WithEvents BtnCeil As System.Windows.Forms.Button
    Friend WithEvents BtnE As System.Windows.Forms.Button
    Friend WithEvents BtnFloor As System.Windows.Forms.Button
    Friend WithEvents BtnMod As System.Windows.Forms.Button
    Friend WithEvents BtnRand As System.Windows.Forms.Button
    Friend WithEvents BtnPi As System.Windows.Forms.Button
    Friend WithEvents BtnMax As System.Windows.Forms.Button
    Friend WithEvents BtnAbs As System.Windows.Forms.Button
    Friend WithEvents BtnExp As System.Windows.Forms.Button
    Friend WithEvents BtnPow As System.Windows.Forms.Button
    Friend WithEvents BtnMin As System.Windows.Forms.Button
    Friend WithEvents BtnLog10 As System.Windows.Forms.Button
    Friend WithEvents BtnLog As System.Windows.Forms.Button
    Friend WithEvents BtnSqrt As System.Windows.Forms.Button
    Friend WithEvents BtnDiv As System.Windows.Forms.Button
    Friend WithEvents BtnMult As System.Windows.Forms.Button
    Friend WithEvents BtnMinus As System.Windows.Forms.Button
    Friend WithEvents BtnPlus As System.Windows.Forms.Button
#End Region

End Class
