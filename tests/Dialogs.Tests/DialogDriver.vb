<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the forms that a test opens, as a user would: a timer, which ticks inside each modal
''' loop, hands the newest form that has finished its Shown handler (its cursor set back to the
''' default) to the next step, when the step is for that kind of form. Steps record; they don't
''' assert. After 20 seconds it closes every open form, so a wrong test fails instead of hanging.
''' </summary>
Friend NotInheritable Class DialogDriver
    Implements IDisposable

    Private ReadOnly tmr As New Timer With {.Interval = 50}
    Private ReadOnly stp As New Queue(Of Tuple(Of Type, Action(Of Form)))
    Private ReadOnly don As New List(Of Form)
    Private ReadOnly sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()

    Public Sub New()
        AddHandler tmr.Tick, AddressOf Tick
        tmr.Start()
    End Sub

    Public Function [On](Of T As Form)(act As Action(Of T)) As DialogDriver
        stp.Enqueue(Tuple.Create(Of Type, Action(Of Form))(GetType(T), Sub(f) act(CType(f, T))))
        Return Me
    End Function

    ''' <summary>The steps not yet taken.</summary>
    Public ReadOnly Property Left As Integer
        Get
            Return stp.Count
        End Get
    End Property

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        If sw.Elapsed.TotalSeconds > 20 Then open.ForEach(Sub(f) f.Close())
        If stp.Count = 0 Then Return
        Dim frm As Form = open.LastOrDefault(Function(f) Not don.Contains(f))
        If frm Is Nothing OrElse Not frm.Visible OrElse frm.Cursor <> Cursors.Default Then Return
        If Not stp.Peek().Item1.IsInstanceOfType(frm) Then Return
        don.Add(frm)
        ' Posted, not run here: Mono's timer does not tick again until this handler returns, and a step
        ' may open dialogs that later steps answer.
        frm.BeginInvoke(stp.Dequeue().Item2, frm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Dispose()
    End Sub
End Class
