Imports System.Collections.Generic
Imports System.Windows.Forms

' Answers the message boxes and closes the other modal windows (print preview) that the program opens
' while a test runs (a timer of the test's thread ticks inside their modal loop), so that a prompt or
' an error box can't hang the test.
Public Module Dialogs

    ''' <summary>Runs the action, answering each modal window with the answer; gives the captions of the windows.</summary>
    Public Function Answering(ByVal answer As DialogResult, ByVal action As Action) As List(Of String)
        Dim captions As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Using timer As New Timer()
            timer.Interval = 50
            ' The answer is posted, not given inside the tick: a window that opens while another closes
            ' (Mono's preview shows its "no printer" box when it paints) would hold the tick, and the
            ' timer doesn't tick again inside its own handler.
            AddHandler timer.Tick, Sub()
                                       Dim boxes As New List(Of Form)
                                       For Each f As Form In Application.OpenForms
                                           If f.Modal AndAlso f.Visible AndAlso answered.Add(f) Then boxes.Add(f)
                                       Next
                                       For Each box As Form In boxes
                                           captions.Add(box.Text)
                                           box.BeginInvoke(New Action(Sub() box.DialogResult = answer))
                                       Next
                                   End Sub
            timer.Start()
            action()
            timer.Stop()
        End Using
        Return captions
    End Function

End Module
