Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' Adapts the socket callback interface to events, like MyXDSCallBack does for XDS. In
''' CACHE_RECORDS mode it keeps the text of each data message in Records.
''' </summary>
Public Class MySocketCallBack
    Implements ISocketCallBack

    ''' <summary>
    ''' CACHE_RECORDS makes SCB_ProcessCommand add the text of each data message (status 02) to
    ''' Records; NO_CACHING leaves Records untouched.
    ''' </summary>
    Public Enum CACHING_MODE
        NO_CACHING
        CACHE_RECORDS
    End Enum

    Public Event NotifyProcessCommand(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
    Public Event NotifyReceiveComplete(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
    Public Event NotifyServerTimeout(ByVal sender As Object)
    ''' <summary>
    ''' errnum is passed ByRef to the event, so a value a handler assigns to it flows back through
    ''' SCB_ErrorInfo's own ByRef parameter to its caller.
    ''' </summary>
    Public Event NotifyErrorInfo(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)

    Public Property Caching As CACHING_MODE = CACHING_MODE.NO_CACHING
    Public Property SuppressStatus As Boolean
    ''' <summary>
    ''' Starts as a one-element array holding Nothing, which SCB_ProcessCommand reads as empty: the
    ''' first cached text fills slot 0 instead of growing the array.
    ''' </summary>
    Public Property Records As String() = New String(0) {}

    ''' <summary>Leaves Records as one element holding Nothing.</summary>
    Public Sub ResetRecords()
        Records = New String(0) {}
    End Sub

    Public Sub SCB_ProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Implements ISocketCallBack.SCB_ProcessCommand
        If Caching = CACHING_MODE.CACHE_RECORDS AndAlso MH.strStatus = "02" Then
            ' A Nothing in slot 0 means the array is fresh, so the text overwrites it; otherwise
            ' the array grows by one and the text goes in the new last slot. Example: {Nothing}
            ' becomes {"A"} after "A", then {"A","B"} after "B".
            If Records(0) IsNot Nothing Then ReDim Preserve Records(Records.Length)
            Records(Records.Length - 1) = strInfo
        End If
        ' The event is raised for every message and after caching, so a handler of a 02 message
        ' already finds its text in Records.
        RaiseEvent NotifyProcessCommand(sender, MH, strInfo, ServerReqStatus)
        ' Status 03 or 04 ends a reply. The trimmed info goes to the main form's status line
        ' unless SuppressStatus is set or the info is blank, and then NotifyReceiveComplete fires.
        If MH.strStatus = "03" OrElse MH.strStatus = "04" Then
            If Not SuppressStatus AndAlso Trim(strInfo) <> "" Then _mainForm.DisplayStatus(Trim(strInfo))
            RaiseEvent NotifyReceiveComplete(sender, MH, strInfo, ServerReqStatus)
        End If
    End Sub

    Public Sub SCB_ServerTimeout(sender As Object) Implements ISocketCallBack.SCB_ServerTimeout
        RaiseEvent NotifyServerTimeout(sender)
    End Sub

    Public Sub SCB_ErrorInfo(sender As Object, ByRef errnum As Integer, errdesc As String) Implements ISocketCallBack.SCB_ErrorInfo
        RaiseEvent NotifyErrorInfo(sender, errnum, errdesc)
    End Sub
End Class

''' <summary>Raises the server timer's ticks as an event.</summary>
Public Class MyServerTimerCallBack
    Implements IServerTimerCallBack

    Public Event Tick(ByVal sender As Object, ByVal secondsWaiting As Integer)

    Public Sub STCB_Tick(sender As Object, secondsWaiting As Integer) Implements IServerTimerCallBack.STCB_Tick
        RaiseEvent Tick(sender, secondsWaiting)
    End Sub
End Class

''' <summary>Raises changes of the connection to the server as an event.</summary>
Public Class MyServerStatusCallBack
    Implements IClientServerStatusCallBack

    Public Event StatusChanged(ByVal sender As Object, ByVal connected As Boolean)

    Public Sub SSCB_StatusChanged(sender As Object, connected As Boolean) Implements IClientServerStatusCallBack.SSCB_StatusChanged
        RaiseEvent StatusChanged(sender, connected)
    End Sub
End Class
