' Helpers for the tests: answer the modal windows a job opens (from a timer on the same thread),
' and a private working folder for each test class.
Public Module TestSupport

    ''' <summary>Runs body; each window that opens meanwhile gets the next answer, in order.</summary>
    Public Sub Answering(body As Action, ParamArray answers() As Action(Of Form))
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.Visible AndAlso Not seen.Contains(f) AndAlso pending.Count > 0 Then
                                       seen.Add(f)
                                       ' Run the answer after this tick, so that a window it opens can be answered too.
                                       Dim answer = pending.Dequeue()
                                       f.BeginInvoke(Sub() answer(f))
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            body()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ''' <summary>Clicks the first button (in any nested container) whose text starts with the given text.</summary>
    Public Sub Click(f As Form, text As String)
        Dim b = FindAll(Of ButtonBase)(f).First(Function(x) x.Text.Replace("&", "").StartsWith(text, StringComparison.OrdinalIgnoreCase))
        DirectCast(b, IButtonControl).PerformClick()
    End Sub

    Public Function FindAll(Of T As Control)(root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    Public Function NewFolder(name As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "fp-tests", name & "-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Module
