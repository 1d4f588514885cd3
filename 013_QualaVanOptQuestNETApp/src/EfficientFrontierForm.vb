''' <summary>
''' The efficient frontier of a problem with a varying-bounds constraint: for each bound the
''' optimization has stepped through, the best objective found.
''' </summary>
Public Class EfficientFrontierForm
    Inherits System.Windows.Forms.Form

    Public Delegate Sub UpdateEF()
    Public Delegate Sub UpdateEFByIteration()

    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents FrontierGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Protected m_Problem As ProblemDefinition
    Protected m_Opt As Optimization
    Protected m_GridData As DataTable

    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal opt As Optimization)
        InitializeComponent()
        MdiParent = parent
        m_Problem = problem
        m_Opt = opt
        ' The explorer's ResizeForms has no case for this form, so it takes the size of the work area here
        ' and covers the node forms shown before it.
        For Each c As Control In parent.Controls
            If TypeOf c Is MdiClient Then Me.Size = c.ClientSize
        Next
    End Sub

    Private Sub InitializeComponent()
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.FrontierGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.LabelTitle.Location = New System.Drawing.Point(8, 8)
        Me.LabelTitle.Size = New System.Drawing.Size(560, 20)
        Me.LabelTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.FrontierGrid.Location = New System.Drawing.Point(8, 32)
        Me.FrontierGrid.Size = New System.Drawing.Size(560, 300)
        Me.FrontierGrid.AllowUpdate = False
        Me.ClientSize = New System.Drawing.Size(580, 352)
        Me.Controls.Add(Me.FrontierGrid)
        Me.Controls.Add(Me.LabelTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ExplorerFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' Makes the form the optimization's frontier display.
    ''' </summary>
    Public Sub SetDisplays()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        LabelTitle.Text = rm.GetString("STR_EFFICIENTFRONTIER")
        m_GridData = New DataTable("Frontier")
        m_GridData.Columns.Add(rm.GetString("STR_ITERATION"), GetType(Integer))
        m_GridData.Columns.Add(rm.GetString("STR_OBJECTIVE"), GetType(Double))
        m_GridData.Columns.Add(rm.GetString("STR_FEASIBLE"), GetType(Boolean))
        FrontierGrid.DataSource = m_GridData
        m_Opt.UpdateEF = AddressOf RefreshFrontier
    End Sub

    ''' <summary>
    ''' Adds the best solution at the bound just finished.
    ''' </summary>
    Public Sub RefreshFrontier()
        Try
            Dim best As com.qualavan.optquest.COptQuestSolution = m_Opt.GetBestSolution()
            m_GridData.Rows.Add(best.GetIteration(), best.GetObjectiveValue(), best.IsFeasible())
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub
End Class
