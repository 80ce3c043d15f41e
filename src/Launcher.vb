' Sends one report request to the server over a shared socket callback and turns the asynchronous
' replies into a ReportRequestResponse for the caller. RequestReport attaches ProcessRequestReport
' and HandleTimeout to the shared _SCB events, sends the command, then pumps the message loop
' until one of those handlers clears the shared _IsProcessing flag. ProcessRequestReport acts only
' on replies whose command and option equal CurrCmd and CurrOpt, collects informational text, and
' records success or failure. GetDataForm separately maps a Request's report name to the form that
' edits it.
Imports System.Text
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Public Class Launcher
    ''' <summary>
    ''' Two-character codes: STR_02, STR_01 and STR_00 fill the command, option and status fields of
    ''' the outgoing request, and ProcessRequestReport compares each reply's status against STR_01
    ''' through STR_04.
    ''' </summary>
    Private Const STR_00 As String = "00"
    Private Const STR_01 As String = "01"
    Private Const STR_02 As String = "02"
    Private Const STR_03 As String = "03"
    Private Const STR_10 As String = "10"
    Private Const STR_04 As String = "04"
    Private Const STR_05 As String = "05"
    Private Const STR_06 As String = "06"

    ''' <summary>
    ''' Result of one RequestReport call: it starts not OK with no job number, gathers server
    ''' information lines in JobScriptInfo, and is then filled in or replaced by
    ''' ProcessRequestReport.
    ''' </summary>
    Public Class ReportRequestResponse
        Private _isOK As Boolean = False
        Private _JobNumber As String = Nothing
        Private _jobScriptLines As New StringBuilder
        Private _errMsg As String = Nothing

        ''' <summary>
        ''' The constructors chain down to the three-argument form, so the defaults are not OK, no
        ''' job number and no error text.
        ''' </summary>
        Public Sub New()
            Me.New(False, Nothing)
        End Sub
        Public Sub New(ok As Boolean, jobNo As String)
            Me.New(ok, jobNo, Nothing)
        End Sub
        Public Sub New(ok As Boolean, jobNo As String, errMsg As String)
            Me.IsOK = ok
            Try
                Me.JobNumber = jobNo
            Catch ex As Exception

            End Try
            Me.ErrMsg = errMsg
        End Sub

        Public Property ErrMsg As String
            Get
                Return _errMsg
            End Get
            Set(value As String)
                _errMsg = value
            End Set
        End Property
        Public Property IsOK As Boolean
            Get
                Return _isOK
            End Get
            Set(value As Boolean)
                _isOK = value
            End Set
        End Property
        Public Property JobNumber As String
            Get
                Return _JobNumber
            End Get
            Set(value As String)
                _JobNumber = value
            End Set
        End Property
        Public Property JobScriptInfo As StringBuilder
            Get
                Return _jobScriptLines
            End Get
            Set(value As StringBuilder)
                _jobScriptLines = value
            End Set
        End Property

        ''' <summary>
        ''' Besides building the status text, this shows a message box on every call, including the
        ''' generic error box when IsOK is False. For example, IsOK False with ErrMsg "timeout"
        ''' returns "Report request failed. (timeout)", while an empty or Nothing ErrMsg returns the
        ''' generic unexpected-error text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim ret As String = Nothing
            If Me.IsOK Then
                ret = "Job launched successfully. Job Number: " & Me.JobNumber
                MsgBox("Job Launched Successfully.  Job Number: " & Me.JobNumber, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Launch Job")
            Else
                MsgBox("Unexpected error in processing report request", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Launch Job")
                If String.IsNullOrEmpty(Me.ErrMsg) Then
                    ret = "Unexpected error in processing report request"
                Else
                    ret = "Report request failed. (" & Me.ErrMsg & ")"
                End If
            End If
            Return ret
        End Function
    End Class

    ''' <summary>
    ''' Shared between RequestReport and the reply handler, and replaced at the start of every
    ''' request, so an object already returned to a caller is not changed by the next request.
    ''' </summary>
    Private Shared _requestReportResult As ReportRequestResponse
    ''' <summary>
    ''' Sends one report request and blocks until a final reply, a timeout, or an exception in
    ''' the reply handler, clears _IsProcessing. Only one request runs at a time because the
    ''' result and the handlers are shared.
    ''' </summary>
    Public Shared Function RequestReport(ByRef SearchSocket As TELTANORSocketProxy, Spec As IRequestParms) As ReportRequestResponse
        ' Waits for any earlier request to finish; DoEvents keeps the message loop running so that
        ' request's reply or timeout handler can still run and clear the flag.
        While _IsProcessing
            Application.DoEvents()
        End While
        _requestReportResult = New ReportRequestResponse

        ' The spec's text form becomes the last field of the command sent to the server.
        Dim strSpec As String = Spec.ToString

        _SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        _SCB.ResetRecords()
        ' Handlers are attached and the flag is set before sending, so a reply that arrives right
        ' after SendCommand is handled and the wait loop below does not return at once.
        AddHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsProcessing = True

        Dim sti As New ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
        ' The command and option codes sent here, STR_02 and STR_01, equal the defaults of CurrCmd
        ' and CurrOpt, which is how ProcessRequestReport recognizes the reply; changing one side
        ' without the other leaves replies ignored until a timeout.
        _MySocketProxy.SendCommand(sti, New ServerCommandInfo(sti, STR_02, STR_01, STR_00, "Y", strSpec))

        ' Returns only after the reply handler or a timeout clears _IsProcessing.
        While _IsProcessing
            Application.DoEvents()
        End While
        ' The reply handler removes only itself, so the timeout handler is detached here once the
        ' wait ends.
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Return _requestReportResult
    End Function
    Private Shared Sub ProcessRequestReport(sender As Object, ByRef MH As MessageHeaderNET, strInfo As String, ServerReqStatus As ServerRequestStatus)
        ' Replies for any other command or option are ignored and leave the wait running.
        If MH.strCmd = Launcher.CurrCmd And MH.strOption = Launcher.CurrOpt Then
            '' This is the response from the server for the request.  Complications arise when it is a download resonse rather than a one-time message
            '' therefore let us process it here.
            Try
                Select Case MH.strStatus
                    Case STR_01   '' Response with the server data
                        '' process it here
                        If _MySocketProxy.ServerDataType = "QDBI" Then
                            ''do nothing.
                        End If
                    ' Informational replies can arrive several times before the final status; each
                    ' one's text is split by SplitStringIntoFixedSizeStringArray with size 72, and
                    ' the pieces are appended as lines to JobScriptInfo without ending the wait.
                    Case STR_02     '' Information from the Server
                        Dim lstFixedVals() As String = Nothing
                        If strInfo IsNot Nothing Then
                            lstFixedVals = modGlobal.SplitStringIntoFixedSizeStringArray(strInfo, 72)
                        End If
                        If lstFixedVals Is Nothing OrElse lstFixedVals.Length < 1 Then
                            '' do nothing if list is empty
                        Else
                            For Each strLine As String In lstFixedVals
                                _requestReportResult.JobScriptInfo.AppendLine(strLine)
                            Next
                        End If
                    ' Final success: the trimmed reply text is taken as the job number and the
                    ' wait ends, and any JobScriptInfo lines gathered earlier are kept.
                    Case STR_03  ''  success launching job request
                        RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
                        With _requestReportResult
                            .IsOK = True
                            .JobNumber = Trim(strInfo)
                            .ErrMsg = Nothing
                        End With
                        RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
                        _IsProcessing = False
                    ' The result object is replaced by a failed one, so JobScriptInfo lines are
                    ' dropped and the trimmed text becomes ErrMsg.
                    Case STR_04
                        RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
                        _requestReportResult = New ReportRequestResponse(False, Nothing, Trim(strInfo))
                        _IsProcessing = False
                    ' Any other status ends the wait with IsOK still False, because only the
                    ' STR_03 branch sets it.
                    Case Else
                        RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
                        _IsProcessing = False
                End Select
            Catch ex As Exception
                RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
                _IsProcessing = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Detaches both handlers after a server timeout and ends the wait, so RequestReport returns
    ''' a result that is not OK. Each removal is wrapped separately so a failure in one does not
    ''' skip the other.
    ''' </summary>
    Private Shared Sub HandleTimeout(sender As Object)
        Try
            RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessRequestReport
        Catch ex As Exception

        End Try
        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try
        _IsProcessing = False
    End Sub

    ''' <summary>
    ''' Returns the form for the request's report name, or Nothing for a null request or a name that
    ''' is not listed; each form receives the same sender, node and request.
    ''' </summary>
    Public Shared Function GetDataForm(ByVal sender As Object, refNode As LinkNode, RReq As Request) As VirtualDataForm
        If RReq Is Nothing Then
            Return Nothing
        End If
        Select Case RReq.RepName
            Case "OPUPDT"
                Return New frmOPUPDT(sender, refNode, RReq)
            Case "PFUPDT"
                Return New frmPFUPDT(sender, refNode, RReq)
            Case "DOUPDT"
                Return New frmDOUPDT(sender, refNode, RReq)
            Case "PUUPDT"
                Return New frmPUUPDT(sender, refNode, RReq)
            Case "PCUPDT"
                Return New frmPCUPDT(sender, refNode, RReq)
            Case "PSCUPD"
                Return New frmPSCUPD(sender, refNode, RReq)
            Case "PBCOPY"
                Return New frmPBCOPY(sender, refNode, RReq)
            Case "BCCOPY"
                Return New frmBCCOPY(sender, refNode, RReq)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Shared across the application; the setter is private, so callers can change the dictionary's
    ''' contents but cannot replace the dictionary itself.
    ''' </summary>
    Private Shared _currLaunchedFormsDictionary As New Dictionary(Of String, VirtualDataForm)
    Public Shared Property CurrLaunchedFormsDictionary As Dictionary(Of String, VirtualDataForm)
        Get
            Return _currLaunchedFormsDictionary
        End Get
        Private Set(value As Dictionary(Of String, VirtualDataForm))
            _currLaunchedFormsDictionary = value
        End Set
    End Property
    ''' <summary>
    ''' CurrCmd and CurrOpt are compared with each reply header in ProcessRequestReport, and they
    ''' change only through their private setters.
    ''' </summary>
    Private Shared _currCmd As String = "02"
    Public Shared Property CurrCmd As String
        Get
            Return _currCmd
        End Get
        Private Set(value As String)
            _currCmd = value
        End Set
    End Property
    Private Shared _currOpt As String = "01"
    Public Shared Property CurrOpt As String
        Get
            Return _currOpt
        End Get
        Private Set(value As String)
            _currOpt = value
        End Set
    End Property
    Private Shared _currStatus As String = "00"
    Public Shared Property CurrStatus As String
        Get
            Return _currStatus
        End Get
        Private Set(value As String)
            _currStatus = value
        End Set
    End Property
End Class
