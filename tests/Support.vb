Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on one long-lived STA thread, the program's UI thread, so the program's own
''' DoEvents loops receive the stand-in server's replies there.
''' </summary>
Friend Module Ui
    Private ReadOnly _work As New BlockingCollection(Of Action)
    Private _thread As Thread

    Sub Run(action As Action)
        If _thread Is Nothing Then
            _thread = New Thread(Sub()
                                     For Each a As Action In _work.GetConsumingEnumerable
                                         a()
                                     Next
                                 End Sub) With {.IsBackground = True}
            _thread.SetApartmentState(ApartmentState.STA)
            _thread.Start()
        End If
        Dim err As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim
        _work.Add(Sub()
                      Try
                          action()
                      Catch ex As Exception
                          err = ExceptionDispatchInfo.Capture(ex)
                      Finally
                          Dialogs.Stop()
                          done.Set()
                      End Try
                  End Sub)
        If Not done.Wait(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("The UI thread did not finish in time")
        err?.Throw()
    End Sub

    ''' <summary>Pumps messages until the condition holds (at most 10 seconds).</summary>
    Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(10)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
        End While
        Assert.True(condition(), "condition not reached")
    End Sub
End Module

''' <summary>
''' Answers the program's message boxes while a test runs, recording their texts: each box gets
''' the next queued answer, else Yes/OK.
''' </summary>
Friend Module Dialogs
    Friend ReadOnly Shown As New List(Of String)
    Friend ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents _timer As System.Windows.Forms.Timer

    Sub Start(ParamArray answers() As DialogResult)
        Shown.Clear()
        Dialogs.Answers.Clear()
        For Each a As DialogResult In answers
            Dialogs.Answers.Enqueue(a)
        Next
        If _timer Is Nothing Then _timer = New System.Windows.Forms.Timer With {.Interval = 100}
        _timer.Start()
    End Sub

    Sub [Stop]()
        If _timer IsNot Nothing Then _timer.Stop()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.GetType.Name <> "MessageBoxForm" OrElse Not f.Visible Then Continue For
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            Shown.Add(CStr(f.GetType.GetField("msgbox_text", flags).GetValue(f)))
            Dim buttons() As Button = CType(f.GetType.GetField("buttons", flags).GetValue(f), Button())
            Dim wanted As DialogResult = If(Answers.Count > 0, Answers.Dequeue, DialogResult.Yes)
            Dim b As Button = If(buttons.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.Text.Replace("&", "") = wanted.ToString),
                                 buttons.First(Function(x) x IsNot Nothing))
            b.PerformClick()
        Next
    End Sub
End Module

''' <summary>
''' A server that stops answering, for the next request only: it swallows that request's replies
''' and, after the last of them, hands the program's own callback a timeout, or the given error,
''' in their place. Later requests reach the program as usual.
''' </summary>
Friend Class SilentServer
    Implements ISocketCallBack
    Private ReadOnly _errnum As Integer
    Private ReadOnly _errdesc As String

    Private Sub New(errnum As Integer, errdesc As String)
        _errnum = errnum
        _errdesc = errdesc
    End Sub

    ''' <summary>The next request times out (errdesc Nothing) or ends in the server error.</summary>
    Shared Sub Arm(Optional errnum As Integer = 0, Optional errdesc As String = Nothing)
        TELTANORGlobal.RegisterSocketCallBack(New SilentServer(errnum, errdesc))
    End Sub

    Public Sub SCB_ProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Implements ISocketCallBack.SCB_ProcessCommand
        If MH.strStatus <> "03" AndAlso MH.strStatus <> "04" Then Return
        TELTANORGlobal.RegisterSocketCallBack(_SCB)
        If _errdesc Is Nothing Then _SCB.SCB_ServerTimeout(sender) Else _SCB.SCB_ErrorInfo(sender, _errnum, _errdesc)
    End Sub

    Public Sub SCB_ServerTimeout(sender As Object) Implements ISocketCallBack.SCB_ServerTimeout
    End Sub

    Public Sub SCB_ErrorInfo(sender As Object, ByRef errnum As Integer, errdesc As String) Implements ISocketCallBack.SCB_ErrorInfo
    End Sub
End Class
