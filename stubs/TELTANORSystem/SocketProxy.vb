' Stand-in for the framework's client socket to the application server. The server itself is the
' in-process AppServer (AppServer*.vb); its replies reach the registered ISocketCallBack later, in
' order, on the thread that sent the command, when that thread pumps messages (Application.DoEvents).
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Namespace TELTANORSystem.TELTANORNetBase

    ''' <summary>What the program registers to receive the server's replies.</summary>
    Public Interface ISocketCallBack
        Sub SCB_ProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        Sub SCB_ServerTimeout(sender As Object)
        Sub SCB_ErrorInfo(sender As Object, ByRef errnum As Integer, errdesc As String)
    End Interface

    Public Interface IServerTimerCallBack
        Sub STCB_Tick(sender As Object, secondsWaiting As Integer)
    End Interface

    Public Interface IClientServerStatusCallBack
        Sub SSCB_StatusChanged(sender As Object, connected As Boolean)
    End Interface

    ''' <summary>Runs work later, in order, on the posting thread, when that thread pumps messages.</summary>
    Friend Module Pump
        <ThreadStatic> Private _ctl As Control
        Sub Post(work As MethodInvoker)
            If _ctl Is Nothing Then
                _ctl = New Control
                _ctl.CreateControl()
            End If
            _ctl.BeginInvoke(work)
        End Sub
    End Module

    Public Class TELTANORSocketProxy

        Public Structure MessageHeaderNET
            Public strCmd As String
            Public strOption As String
            Public strStatus As String
            Public strRec_Size As String
            Public strNum_Recs As String
        End Structure

        Public Enum ServerRequestStatus
            Started
            Receiving
            Complete
            Failed
        End Enum

        Public Property TaskInfo As ServerTaskInfo
        Public Property CommandInfo As ServerCommandInfo
        Public Property ServerDataType As String = "QDBI"

        ''' <summary>Hands the command to the server and returns at once; the replies are posted to this thread.</summary>
        Public Sub SendCommand(task As ServerTaskInfo, cmd As ServerCommandInfo)
            Dim replies As List(Of AppServer.Reply) = AppServer.Execute(task, cmd)
            For Each r As AppServer.Reply In replies
                Dim reply As AppServer.Reply = r
                Pump.Post(Sub() Deliver(reply))
            Next
        End Sub

        Public Sub SendCommand(cmd As ServerCommandInfo)
            SendCommand(cmd.TaskInfo, cmd)
        End Sub

        Private Sub Deliver(r As AppServer.Reply)
            Dim cb As ISocketCallBack = TELTANORGlobal.SocketCallBack
            If cb Is Nothing Then Return
            Dim mh As New MessageHeaderNET With {.strCmd = r.Cmd, .strOption = r.Opt, .strStatus = r.Status,
                .strRec_Size = CStr(r.RecSize), .strNum_Recs = CStr(r.NumRecs)}
            Dim st As ServerRequestStatus
            Select Case r.Status
                Case "01" : st = ServerRequestStatus.Started
                Case "02" : st = ServerRequestStatus.Receiving
                Case "03" : st = ServerRequestStatus.Complete
                Case Else : st = ServerRequestStatus.Failed
            End Select
            cb.SCB_ProcessCommand(Me, mh, r.Info, st)
        End Sub

    End Class

End Namespace
