' Two near-identical classes fetch and save one M_FIELD_DEF record through a socket proxy,
' reporting progress on the main form. Just before sending, each request attaches the class's
' handlers to the receive-complete, timeout and error events of the shared EntryPoint._SCB
' callback object. Whichever handler runs first detaches the handlers, clears the busy flags and
' EntryPoint._IsProcessing, and updates the status bar. GetRecord returns as soon as it has sent,
' and the result arrives later through NotifyRecordRetrieved. Update blocks, pumping window
' messages, until its reply, a timeout or an error clears the flags.
Option Strict Off
Option Explicit On


''' <summary>
''' Keeps the record fetched by GetRecord in _PSCUPDData and sends edited records with Update; the
''' search payload is built from SearchParms.District.
''' </summary>
<Serializable()> Public Class PSCUPD

    ''' <summary>
    ''' Raised only by ProcessRequest; a timeout or an error never raises it, so a listener hears
    ''' nothing when the search fails.
    ''' </summary>
    Public Event NotifyRecordRetrieved()

    ''' <summary>
    ''' Raised by UpdateDone for both accepted and rejected updates, but not on a timeout or an
    ''' error.
    ''' </summary>
    Public Event NotifyRecordUpdated()

    ''' <summary>
    ''' GetRecord replaces this with a blank record, and ProcessRequest overwrites it only when the
    ''' reply has a first record.
    ''' </summary>
    Private _PSCUPDData As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

    Private _SearchParms As PSCUPDSearchParms

    ''' <summary>
    ''' Shared, so one flag covers every PSCUPD instance; GetRecord sets it and ProcessRequest,
    ''' HandleTimeout and HandleError clear it.
    ''' </summary>
    Private Shared _IsSearching As Boolean = False
    ''' <summary>
    ''' Shared as well; Update sets it and spins until UpdateDone, HandleTimeout or HandleError
    ''' clears it, and the last two read it to tell which receive handler is attached.
    ''' </summary>
    Private Shared _IsUpdating As Boolean = False

    Public Sub New()

        _PSCUPDData = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

    End Sub

    Public Structure PSCUPDSearchParms
        Public District As String

        ''' <summary>
        ''' Pads or cuts District to exactly two characters, so "7" gives "7 " and "123" gives "12";
        ''' a Nothing District concatenates as empty and gives two spaces.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As Text.StringBuilder = New Text.StringBuilder()

            result.Append(Left(District & Space(2), 2))

            Return result.ToString()
        End Function

    End Structure

    Public Structure PSCUPDData
        Public PSCUPDRec As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so the dummy parameter gives
        ''' callers a way to build the record with the "New" argument; the dummy's value is never
        ''' read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            PSCUPDRec = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF("New")
        End Sub

    End Structure

    Public Property SearchParms() As PSCUPDSearchParms
        Get
            Return _SearchParms
        End Get
        Set(ByVal Value As PSCUPDSearchParms)
            _SearchParms = Value
        End Set
    End Property

    ''' <summary>
    ''' True from GetRecord until the reply, a timeout or an error; UpdateDone never changes it.
    ''' </summary>
    Protected Friend ReadOnly Property IsSearching() As Boolean
        Get
            IsSearching = _IsSearching
        End Get
    End Property

    ''' <summary>
    ''' Between GetRecord and the reply this returns the blank record, and it stays blank if the
    ''' reply carries no first record.
    ''' </summary>
    Public ReadOnly Property Requested_PSCUPD() As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF
        Get
            Requested_PSCUPD = _PSCUPDData
        End Get
    End Property

    ''' <summary>
    ''' Detaches all three handlers before anything else, so a late timeout or error cannot fire for
    ''' this finished request and the next request does not stack a second subscription.
    ''' </summary>
    Private Sub UpdateDone(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Statuses "04", "05" and "06" count as a rejection and show the server's strInfo; any
        ' other status is taken as success. Both branches clear _IsUpdating, which ends Update's
        ' first wait, and EntryPoint._IsProcessing, which ends its second, before raising
        ' NotifyRecordUpdated.
        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record update." & vbCrLf & "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed")
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
                Exit Sub
            Case Else
                EntryPoint._IsProcessing = True
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
        End Select

    End Sub

    ''' <summary>
    ''' Serves both the search and the update flow, so _IsUpdating decides which receive handler to
    ''' detach; exceptions from detaching are swallowed so they cannot stop the flags below from
    ''' being cleared and a waiting Update from returning.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)

        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                ' Only Update opens a progress window, so only that branch closes one.
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception

        End Try

        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        Catch ex As Exception

        End Try

        _IsSearching = False
        _IsUpdating = False

        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Server timed out")

    End Sub

    ''' <summary>
    ''' Reads the reply from the _SCB.Records cache that GetRecord reset, and uses only the first
    ''' record; any further records are ignored.
    ''' </summary>
    Protected Friend Sub ProcessRequest(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        Dim rs() As String

        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Held true while parsing, so anything waiting on EntryPoint._IsProcessing, such as
        ' Update's second loop, waits until the record and progress window are done.
        EntryPoint._IsProcessing = True

        _IsSearching = False

        rs = EntryPoint._SCB.Records

        System.Windows.Forms.Application.DoEvents()

        ' With no first record the blank record from GetRecord stays in place, and
        ' NotifyRecordRetrieved is still raised below.
        If rs(0) IsNot Nothing Then
            _PSCUPDData = _PSCUPDData.FromString(rs(0), EntryPoint._MySocketProxy.ServerDataType)
        End If

        EntryPoint._mainForm.DisplayStatus("")
        ' The progress window is shown at 100 and closed straight away; GetRecord opened none
        ' beforehand.
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ShowProgress(TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName, "Done Retrieving PSCUPD", 100, True)
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
        EntryPoint._IsProcessing = False
        RaiseEvent NotifyRecordRetrieved()

    End Sub

    ''' <summary>
    ''' Same cleanup as HandleTimeout, but the status bar shows the server's error number and
    ''' description; errnum is only read.
    ''' </summary>
    Private Sub HandleError(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)

        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception

        End Try

        Try
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try

        _IsSearching = False
        _IsUpdating = False

        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Error " & errnum.ToString & " returned from server: " & errdesc)

    End Sub

    ''' <summary>
    ''' Blocks until the update finishes. The record is padded with spaces or cut to GetSize for the
    ''' server data type: with a size of 50, a 45-character string gains 5 trailing spaces and a
    ''' 60-character one loses its last 10.
    ''' </summary>
    Protected Friend Sub Update(ByRef UpdateSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy, ByVal nde As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF)

        Dim SizeOfRecord As Integer
        Dim strToSend As String

        SizeOfRecord = TELTANORSystem.Databases.PERPAY.M_FIELD_DEF.GetSize(EntryPoint._MySocketProxy.ServerDataType)

        ' Handlers are attached before SendCommand so that a quick reply is not missed.
        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsUpdating = True

        EntryPoint._mainForm.DisplayStatus("Processing PSCUPD Update")
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ShowProgress(TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName, "Processing PSCUPD", 1, True)

        'send record to server
        strToSend = Left(nde.AsString(EntryPoint._MySocketProxy.ServerDataType) & Space(SizeOfRecord), SizeOfRecord)

        ' Uses the same command codes as GetRecord; only the payload differs.
        UpdateSocket.SendCommand(New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(UpdateSocket.TaskInfo, "03", "02", "00", "Y", strToSend))

        ' DoEvents keeps the form running while waiting; the loop ends only when UpdateDone,
        ' HandleTimeout or HandleError clears the flag.
        While _IsUpdating
            System.Windows.Forms.Application.DoEvents()
        End While

        ' Then waits for EntryPoint._IsProcessing, which other code may still be holding.
        While EntryPoint._IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

    End Sub

    ''' <summary>
    ''' Returns right after sending; callers learn the result from NotifyRecordRetrieved or by
    ''' polling IsSearching. SearchParms must be set first, because the payload is taken from it
    ''' here.
    ''' </summary>
    Protected Friend Sub GetRecord(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy)

        Dim strToSend As String

        strToSend = _SearchParms.ToString

        ' Records are cached and the cache reset so that the rs(0) read by ProcessRequest comes
        ' from this reply rather than an earlier one.
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsSearching = True

        ' Blanked so that Requested_PSCUPD never returns a previous search's record while this one
        ' is pending or after it fails.
        _PSCUPDData = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

        SearchSocket.SendCommand(New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, "03", "02", "00", "Y", strToSend))

    End Sub

End Class

''' <summary>
''' Follows the same flow as PSCUPD, with its own shared flags; Update sends code "04" with a
''' DiNo-prefixed payload, and GetRecord builds its payload from District directly.
''' </summary>
<Serializable()> Public Class PFUPDT

    Public Event NotifyRecordRetrieved()

    Public Event NotifyRecordUpdated()

    Private _PFUPDTData As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

    Private _SearchParms As PFUPDTSearchParms

    ''' <summary>
    ''' These Shared flags are separate from PSCUPD's, so a pending PSCUPD request does not affect
    ''' PFUPDT's waits.
    ''' </summary>
    Private Shared _IsSearching As Boolean = False
    Private Shared _IsUpdating As Boolean = False

    Public Sub New()

        _PFUPDTData = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

    End Sub

    Public Structure PFUPDTSearchParms
        Public District As String

        ''' <summary>
        ''' Gives the same two-character form as PSCUPD's, but GetRecord in this class does not call
        ''' it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As Text.StringBuilder = New Text.StringBuilder()

            result.Append(Left(District & Space(2), 2))

            Return result.ToString()
        End Function

    End Structure

    Public Structure PFUPDTData
        Public PFUPDTRec As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

        Public Sub New(ByVal dummy As String)
            PFUPDTRec = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF("New")
        End Sub

    End Structure

    Public Property SearchParms() As PFUPDTSearchParms
        Get
            Return _SearchParms
        End Get
        Set(ByVal Value As PFUPDTSearchParms)
            _SearchParms = Value
        End Set
    End Property

    Protected Friend ReadOnly Property IsSearching() As Boolean
        Get
            IsSearching = _IsSearching
        End Get
    End Property

    Public ReadOnly Property Requested_PFUPDT() As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF
        Get
            Requested_PFUPDT = _PFUPDTData
        End Get
    End Property

    ''' <summary>
    ''' Behaves like PSCUPD.UpdateDone: it detaches first, then treats "04", "05" and "06" as
    ''' rejection, and either way clears the flags and raises NotifyRecordUpdated.
    ''' </summary>
    Private Sub UpdateDone(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record update." & vbCrLf & "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed")
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
                Exit Sub
            Case Else
                EntryPoint._IsProcessing = True
                _IsUpdating = False
                EntryPoint._mainForm.DisplayStatus("")
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
        End Select

    End Sub

    ''' <summary>
    ''' Like PSCUPD.HandleTimeout, _IsUpdating picks which receive handler to detach, and swallowed
    ''' exceptions cannot stop the flags from being cleared.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)

        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception

        End Try

        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        Catch ex As Exception

        End Try

        _IsSearching = False
        _IsUpdating = False

        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Server timed out")

    End Sub

    ''' <summary>
    ''' Parses only the first cached record; if it is Nothing, the blank record set by GetRecord
    ''' remains and the event still fires.
    ''' </summary>
    Protected Friend Sub ProcessRequest(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        Dim rs() As String

        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        EntryPoint._IsProcessing = True

        _IsSearching = False

        rs = EntryPoint._SCB.Records

        System.Windows.Forms.Application.DoEvents()

        If rs(0) IsNot Nothing Then
            _PFUPDTData = _PFUPDTData.FromString(rs(0), EntryPoint._MySocketProxy.ServerDataType)
        End If

        EntryPoint._mainForm.DisplayStatus("")
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ShowProgress(TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName, "Done Retrieving PFUPDT", 100, True)
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
        EntryPoint._IsProcessing = False
        RaiseEvent NotifyRecordRetrieved()

    End Sub

    ''' <summary>
    ''' Same cleanup as HandleTimeout, reporting the server's error number and description instead.
    ''' </summary>
    Private Sub HandleError(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)

        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
            Else
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception

        End Try

        Try
            RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try

        _IsSearching = False
        _IsUpdating = False

        EntryPoint._IsProcessing = False
        EntryPoint._mainForm.DisplayStatus("Error " & errnum.ToString & " returned from server: " & errdesc)

    End Sub

    ''' <summary>
    ''' Blocks like PSCUPD.Update, waiting first on _IsUpdating and then on
    ''' EntryPoint._IsProcessing, but sends command code "04" rather than "03".
    ''' </summary>
    Protected Friend Sub Update(ByRef UpdateSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy, ByVal def As TELTANORSystem.Databases.PERPAY.M_FIELD_DEF)

        Dim strToSend As String

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsUpdating = True

        EntryPoint._mainForm.DisplayStatus("Processing PFUPDT Update")
        TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ShowProgress(TELTANORSystem.TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName, "Processing PFUPDT", 1, True)

        ' Unlike PSCUPD.Update, the payload is not cut to the record size, so its length follows
        ' ZeroPad, the 20 spaces and AsString.
        strToSend = ZeroPad(def.DiNo, 3) & Space(20) & def.AsString(EntryPoint._MySocketProxy.ServerDataType)

        UpdateSocket.SendCommand(New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(UpdateSocket.TaskInfo, "04", "02", "00", "Y", strToSend))

        ' Ends only when UpdateDone, HandleTimeout or HandleError clears _IsUpdating.
        While _IsUpdating
            System.Windows.Forms.Application.DoEvents()
        End While

        While EntryPoint._IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

    End Sub

    Protected Friend Sub GetRecord(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy)

        Dim strToSend As String

        ' Resets the record cache so that ProcessRequest reads this reply's first record.
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError

        _IsSearching = True

        ' Blanked so that Requested_PFUPDT does not show a stale record while waiting or after a
        ' failure.
        _PFUPDTData = New TELTANORSystem.Databases.PERPAY.M_FIELD_DEF

        ' The payload is District passed through ZeroPad with width 3, followed by 18 spaces, not
        ' SearchParms.ToString.
        strToSend = ZeroPad(_SearchParms.District, 3) & Space(18)

        SearchSocket.SendCommand(New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, "03", "02", "00", "Y", strToSend))

    End Sub

End Class
