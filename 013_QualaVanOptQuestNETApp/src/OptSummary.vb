Imports System.IO

''' <summary>
''' Summary of one optimization run for the solution log: start and end time, iterations,
''' replications, how it ended and the best solution.
''' </summary>
Public Class OptSummary

    ''' <summary>
    ''' The run is read at print time, so the iteration count, replications and termination text
    ''' reflect the run as it stands when PrintSummary is called.
    ''' </summary>
    Private m_Opt As Optimization
    Private m_Start As DateTime
    Private m_End As DateTime

    Public Sub New(ByVal opt As Optimization)
        m_Opt = opt
    End Sub

    ''' <summary>
    ''' Call this before the run and SetOptEndTime after it; a time that was never set prints as the
    ''' DateTime default, and the elapsed time is computed from that default.
    ''' </summary>
    Public Sub SetOptStartTime()
        m_Start = DateTime.Now
    End Sub

    Public Sub SetOptEndTime()
        m_End = DateTime.Now
    End Sub

    Public Sub PrintSummary(ByVal writer As TextWriter)
        writer.WriteLine("Optimization started: " & m_Start.ToString())
        writer.WriteLine("Optimization ended: " & m_End.ToString())
        ' Subtracting the two times gives a TimeSpan. For example, a start at 10:00:00 and an end
        ' at 10:02:30.5 print as 00:02:30.5000000.
        writer.WriteLine("Elapsed time: " & (m_End - m_Start).ToString())
        writer.WriteLine("Completed iterations: " & m_Opt.GetNumberofCompletedIterations().ToString())
        writer.WriteLine("Total replications: " & m_Opt.TotalReplicationsRun.ToString())
        writer.WriteLine("Termination: " & m_Opt.TerminationText)
        ' The best solution is requested only after at least one iteration has completed.
        If m_Opt.GetNumberofCompletedIterations() > 0 Then
            Dim best As com.qualavan.optquest.COptQuestSolution = m_Opt.GetBestSolution()
            writer.WriteLine("Best solution: iteration " & best.GetIteration().ToString() & ", objective " & best.GetObjectiveValue().ToString() & If(best.IsFeasible(), "", " (infeasible)"))
        End If
        writer.Flush()
    End Sub

End Class
