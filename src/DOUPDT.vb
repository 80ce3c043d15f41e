' Fetches and updates a single PERPAY field-definition record over a server socket, with the
' results delivered through event callbacks on EntryPoint._SCB. GetRecord sends a two-character
' district, subscribes ProcessRequest, HandleTimeout and HandleError, and returns at once;
' ProcessRequest parses the reply into _DOUPDTData and raises NotifyRecordRetrieved. Update
' subscribes UpdateDone instead, sends a fixed-width record, and pumps the message loop until a
' handler clears _IsUpdating and EntryPoint._IsProcessing. Each handler detaches the whole set of
' subscriptions, and the shared flags tell the timeout and error handlers which receive handler to
' remove.
Option Explicit On

Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORShared
Imports TELTANORSystem.Databases
Imports TELTANORSystem.TELTANORNetBase.TELTANORGlobal

<System.Serializable()> _
Public Class DOUPDT
    Public Structure DOUPDTSearchParms
        Public District As String

        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            ' Pads or truncates the district to exactly two characters: "7" becomes "7 " and "ABC"
            ' becomes "AB". A Nothing district yields two spaces.
            sb.Append(Left(District & Space(2), 2))
            Return sb.ToString
        End Function
    End Structure

    ''' <summary>
    ''' Holds the last retrieved record. GetRecord replaces it with a blank instance before sending,
    ''' so if the reply carries no record, Requested_DOUPDT returns that blank record.
    ''' </summary>
    Private _DOUPDTData As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

    Public Structure DOUPDTData
        Public DOUPDTRec As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so the unused argument only provides
        ''' a way to build DOUPDTRec through its "New" constructor.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            DOUPDTRec = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF("New")
        End Sub
    End Structure


    ''' <summary>
    ''' These flags are Shared, so every DOUPDT instance sees the same search and update state.
    ''' </summary>
    Shared _IsSearching As Boolean = False
    Shared _IsUpdating As Boolean = False


    ''' <summary>
    ''' The event that an outside module registers itself with to
    ''' indicate that it is interested in being notified
    ''' </summary>
    Public Event NotifyRecordRetrieved()
    Public Event NotifyRecordUpdated()

    Private _SearchParms As DOUPDTSearchParms

    Public Property SearchParms() As DOUPDTSearchParms
        Get
            Return _SearchParms
        End Get
        Set(ByVal Value As DOUPDTSearchParms)
            _SearchParms = Value
        End Set
    End Property
    ''' <summary>
    ''' True from the send in GetRecord until ProcessRequest, HandleTimeout or HandleError runs.
    ''' </summary>
    Protected Friend ReadOnly Property IsSearching() As Boolean
        Get
            IsSearching = _IsSearching
        End Get
    End Property

    Public ReadOnly Property Requested_DOUPDT() As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF
        Get
            Return _DOUPDTData
        End Get
    End Property

    Private Sub UpdateDone(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        ' All three subscriptions are dropped first, so a later callback cannot reach this
        ' instance and the next request's AddHandler does not subscribe twice.
        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone

        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Statuses "04", "05" and "06" count as failure and show the server text; any other status
        ' counts as success. Both branches clear the flags that end Update's wait loops and raise
        ' the same event, so listeners cannot tell the outcome from the event alone.
        Select Case MH.strStatus
            Case "04", "05", "06"
                ' DBase Error or TELTANOR Error occurred
                MsgBox("Problem encountered with record update." & vbCrLf & _
                                 "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, ApplicationFriendlyName & " - Operation Failed")
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
            Case Else
                EntryPoint._IsProcessing = True
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
        End Select
    End Sub

    Private Sub HandleTimeout(ByVal sender As Object)
        Try
            ' _IsUpdating tells whether Update or GetRecord made the subscription, and so which
            ' receive handler to detach.
            If _IsUpdating = True Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch e As Exception
            '5/22/08 If error occurs then the handler has already been removed from _SCB
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        Catch ex As Exception
            '5/12/08 If error occurs then the handlers have already been removed from _SCB
        End Try
        ' Clearing these flags is what lets Update's two wait loops exit after a timeout.
        _IsSearching = False
        _IsUpdating = False
        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Server timed out")
    End Sub
    Protected Friend Sub ProcessRequest(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        Dim strRecords() As String

        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        EntryPoint._IsProcessing = True

        _IsSearching = False
        ' Records holds only this reply because GetRecord turned on record caching and reset the
        ' cache before sending.
        strRecords = EntryPoint._SCB.Records
        System.Windows.Forms.Application.DoEvents()
        ' Only the first cached record is parsed. If that slot is Nothing, _DOUPDTData keeps the
        ' blank instance set by GetRecord.
        If strRecords(0) Is Nothing = False Then _DOUPDTData = _DOUPDTData.FromString(strRecords(0), EntryPoint._MySocketProxy.ServerDataType)
        EntryPoint._mainForm.DisplayStatus("")
        ShowProgress(ApplicationFriendlyName, "Done Retrieving DOUPDT", 100, True, False, 0)
        CloseProgress()

        EntryPoint._IsProcessing = False
        RaiseEvent NotifyRecordRetrieved()
    End Sub

    ''' <summary>
    ''' Follows the same detach-and-reset steps as HandleTimeout, but shows the server's error
    ''' number and description in the status bar.
    ''' </summary>
    Private Sub HandleError(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)
        Try
            If _IsUpdating = True Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch e As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        _IsSearching = False
        _IsUpdating = False
        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Error " & errnum.ToString() & " returned from server: " & errdesc)
    End Sub

    Protected Friend Sub Update(ByRef UpdateSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy, ByVal nde As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF)
        Dim strRec As String
        Dim lngLen As Integer

        ' lngLen is the fixed record width for the server's data type. For example, with a width
        ' of 10 and a 7-character record string, three spaces are appended; a longer string is cut
        ' to 10.
        lngLen = TELTANORSystem.Databases.PERPAY.M_FIELD_DEF.GetSize(EntryPoint._MySocketProxy.ServerDataType)
        ' Handlers are attached before SendCommand so that a quick reply is not missed.
        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsUpdating = True
        EntryPoint._mainForm.DisplayStatus("Processing DOUPDT Update")
        ShowProgress(ApplicationFriendlyName, "Processing DOUPDT", 1, True, False, 0)

        strRec = Left(nde.AsString(EntryPoint._MySocketProxy.ServerDataType) & Space(lngLen), lngLen)

        ' Uses the same command fields as GetRecord, but the payload is the full padded record
        ' rather than the district key.
        UpdateSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(UpdateSocket.TaskInfo, "03", "02", "00", "Y", strRec))
        ' Blocks the caller while still processing window messages, so the socket callbacks can
        ' run and clear _IsUpdating.
        While _IsUpdating = True
            System.Windows.Forms.Application.DoEvents()
        End While

        While EntryPoint._IsProcessing = True
            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Unlike Update, this returns without waiting. Callers wait for NotifyRecordRetrieved and then
    ''' read Requested_DOUPDT.
    ''' </summary>
    Protected Friend Sub GetRecord(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy)
        Dim strRec As String

        strRec = _SearchParms.ToString

        ' Caching records and clearing earlier ones lets ProcessRequest read this reply from
        ' EntryPoint._SCB.Records.
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsSearching = True
        _DOUPDTData = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF
        SearchSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, "03", "02", "00", "Y", strRec))
    End Sub

End Class
