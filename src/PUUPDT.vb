' Sends single-record lookups and updates for PUUPDT data through the shared socket callback
' object EntryPoint._SCB, and fetches a short info string through the nested TaxFileInfo lookup.
' Each request first attaches receive, timeout and error handlers, then sends a command, and
' whichever handler fires detaches them and clears the busy flags. GetRecord returns at once and
' reports through NotifyRecordRetrieved. Update and RetrieveAll block by pumping
' Application.DoEvents until a handler clears their flag and EntryPoint._IsProcessing drops.
' Because the busy flags are Shared, all instances see the same request state.
Imports TELTANORSystem.Databases.PERPAY
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase
Imports System.Windows.Forms
Imports TELTANORSystem

<Serializable()>
Public Class PUUPDT
    Public Event NotifyRecordRetrieved()
    Public Event NotifyRecordUpdated()
    ''' <summary>
    ''' The search key sent to the server is a fixed two-character field built from District.
    ''' </summary>
    Public Structure PUUPDTSearchParms
        Dim District As String
        Public Overrides Function ToString() As String
            Dim strBuffer As Text.StringBuilder
            strBuffer = New Text.StringBuilder()
            'Buffer the search parms
            strBuffer.Append(Left(District & Space(2), 2))
            Return strBuffer.ToString
        End Function
    End Structure
    ''' <summary>
    ''' The dummy argument is ignored; the constructor only exists to build PUUPDTRec through
    ''' M_FIELD_DEF's String constructor.
    ''' </summary>
    Public Structure PUUPDTData
        Dim PUUPDTRec As M_FIELD_DEF
        Sub New(ByVal dummy As String)
            PUUPDTRec = New M_FIELD_DEF("New")
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the most recent record. GetRecord replaces it with an empty record and ProcessRequest
    ''' fills it from the reply.
    ''' </summary>
    Private _PUUPDTData As M_FIELD_DEF = New M_FIELD_DEF()
    ''' <summary>
    ''' Shared, so a handler on any instance clears the flag seen by every instance, including the
    ''' wait loop in Update.
    ''' </summary>
    Private Shared _IsSearching As Boolean = False
    Private Shared _IsUpdating As Boolean = False
    Private _SearchParms As PUUPDTSearchParms
    Public Property SearchParms() As PUUPDTSearchParms
        Set(value As PUUPDTSearchParms)
            _SearchParms = value
        End Set
        Get
            Return _SearchParms
        End Get
    End Property
    Protected Friend ReadOnly Property IsSearching() As Boolean
        Get
            Return _IsSearching
        End Get
    End Property
    Public ReadOnly Property Requested_PUUPDT() As M_FIELD_DEF
        Get
            Return _PUUPDTData
        End Get
    End Property
#Region "Update Support"
    ''' <summary>
    ''' Reply handler for Update. Status "04", "05" or "06" shows the server's text in a message
    ''' box; both branches then detach all three handlers, clear _IsUpdating, close the progress and
    ''' raise NotifyRecordUpdated.
    ''' </summary>
    Private Sub UpdateDone(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        'Cancel
        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record update." & vbNewLine & _
                "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, (TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed"))
                _IsUpdating = False
                'Reset the UI
                EntryPoint._mainForm.DisplayStatus("")
                'Close the progress
                TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
            Case Else
                'Processing is complete so we can receive notifications - as of 2/19/06
                EntryPoint._IsProcessing = True
                ' Clearing this releases the first wait loop in Update; the second loop waits for
                ' _IsProcessing, which is reset a few lines later.
                _IsUpdating = False
                'Reset the UI
                EntryPoint._mainForm.DisplayStatus("")
                'Close the progress
                TELTANORGlobal.CloseProgress()
                EntryPoint._IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Uses _IsUpdating to pick which receive handler to detach, because the same timeout handler
    ''' serves both Update and GetRecord. Removing a handler that is not attached does not throw,
    ''' and the Try blocks swallow anything else. No event is raised here, so a caller waiting for
    ''' NotifyRecordRetrieved sees only the status text.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)
        'Cancel 
        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORGlobal.CloseProgress()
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
        ' Clearing both flags and _IsProcessing lets any blocked wait loop in Update finish.
        _IsSearching = False
        _IsUpdating = False
        EntryPoint._IsProcessing = False
        'Reset the UI
        EntryPoint._mainForm.DisplayStatus("Server timed out")
    End Sub
    ''' <summary>
    ''' Reply handler for GetRecord. It reads the first cached record from _SCB.Records, which
    ''' GetRecord reset and put into caching mode, and parses it with the server's data type. If no
    ''' record arrived, _PUUPDTData stays the empty record GetRecord created.
    ''' </summary>
    Protected Friend Sub ProcessRequest(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        'Cancel 
        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        RemoveHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        'Processing is complete so we can receive notifications - as of 2/19/06
        EntryPoint._IsProcessing = True
        _IsSearching = False
        'Copy the data from the SCB into the object
        Dim Buffer() As String = EntryPoint._SCB.Records
        ' Lets the UI process pending messages before the record is parsed.
        Application.DoEvents()
        'Process the record into the data structure
        If Not Buffer(0) Is Nothing Then
            _PUUPDTData = _PUUPDTData.FromString(Buffer(0), EntryPoint._MySocketProxy.ServerDataType)
        End If
        'Reset the UI
        EntryPoint._mainForm.DisplayStatus("")
        'Close the progress
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Done Retrieving PUUPDT", 100, True, False, 0)
        ' The progress is set to 100 and closed straight away, so the bar only flashes complete.
        TELTANORGlobal.CloseProgress()
        EntryPoint._IsProcessing = False
        'and notify that we have finished
        RaiseEvent NotifyRecordRetrieved()
    End Sub
    ''' <summary>
    ''' Works like HandleTimeout, but shows the server's error number and description instead of a
    ''' timeout message.
    ''' </summary>
    Private Sub HandleError(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)
        'Cancel
        Try
            If _IsUpdating Then
                RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORGlobal.CloseProgress()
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
        'Reset the UI
        EntryPoint._mainForm.DisplayStatus("Error " & errnum.ToString & " returned from server: " & errdesc)
    End Sub
    ''' <summary>
    ''' Sends the record and blocks until UpdateDone, HandleTimeout or HandleError clears
    ''' _IsUpdating. The serialized record must be exactly the size GetSize reports for the server's
    ''' data type.
    ''' </summary>
    Protected Friend Sub Update(ByRef UpdateSocket As TELTANORSocketProxy, ByVal nde As M_FIELD_DEF)
        Dim size As Integer = M_FIELD_DEF.GetSize(EntryPoint._MySocketProxy.ServerDataType)
        'Watch for timeouts
        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf UpdateDone
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        _IsUpdating = True
        'Change the UI
        EntryPoint._mainForm.DisplayStatus("Processing PUUPDT Update")
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Processing PUUPDT", 1, True, False, 0)
        ' Pads and then truncates to that size: with a size of 100 and a 90-character AsString
        ' result, 10 spaces are appended, while a 120-character result is cut to 100.
        Dim strBuffer As String = Left(nde.AsString(EntryPoint._MySocketProxy.ServerDataType) & Space(size), size)
        UpdateSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(UpdateSocket.TaskInfo, "03", "02", "00", "Y", strBuffer))
        'Nothing else will happen until the record has been updated
        While _IsUpdating
            Application.DoEvents()
        End While
        While EntryPoint._IsProcessing
            Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Unlike Update, this does not wait. Callers must handle NotifyRecordRetrieved, because only
    ''' ProcessRequest raises it.
    ''' </summary>
    Protected Friend Sub GetRecord(ByRef SearchSocket As TELTANORSocketProxy)
        Dim msg As String = _SearchParms.ToString
        ' Caching plus ResetRecords makes Buffer(0) in ProcessRequest the reply to this request
        ' rather than an earlier one.
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()
        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        'Watch for timeouts
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler EntryPoint._SCB.NotifyErrorInfo, AddressOf HandleError
        _IsSearching = True
        ' Starts from an empty record so that a reply without data cannot leave the previous
        ' record in place.
        _PUUPDTData = New M_FIELD_DEF()
        SearchSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, "03", "02", "00", "Y", msg))
    End Sub
End Class
#Region "Taxfile"
<Serializable()>
Public Class TaxFileInfo
    ''' <summary>
    ''' The lookup state is Shared, so only one RetrieveAll can be tracked at a time.
    ''' </summary>
    Private Shared _IsFinding As Boolean
    Private Shared _ReturnInfo As String
    Friend Shared ReadOnly BUFFER_LENGTH As Integer = 30
    Private _Info As String
    Private _FileName As String
    Public Sub New()
    End Sub
    Public Property File_Name() As String
        Set(ByVal value As String)
            _FileName = value
        End Set
        Get
            Return _FileName
        End Get
    End Property
    Public Property Info() As String
        Set(ByVal value As String)
            _Info = value
        End Set
        Get
            Return _Info
        End Get
    End Property
    ''' <summary>
    ''' The buffer must be exactly BUFFER_LENGTH (30) characters or an InvalidCastException is
    ''' thrown. Because the length is exactly 30, Info receives the whole buffer, and File_Name is
    ''' left unset.
    ''' </summary>
    Public Shared Function FromString(ByVal buffer As String) As TaxFileInfo
        If buffer.Length <> BUFFER_LENGTH Then
            Throw New System.InvalidCastException(String.Format("The buffer length should be exactly {0}", BUFFER_LENGTH))
        End If
        Dim fi As New TaxFileInfo()
        fi.Info = buffer.Substring(0, BUFFER_LENGTH)
        Return fi
    End Function
    ''' <summary>
    ''' Sends a fixed request under its own task info with status display suppressed, then blocks
    ''' until the reply or a timeout clears _IsFinding. Only receive and timeout handlers are
    ''' attached.
    ''' </summary>
    Protected Friend Shared Function RetrieveAll(ByRef SearchSocket As TELTANORSocketProxy) As String
        Dim msg As String = "FMTNMG08.W2109908"
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = True
        AddHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessFileInfoRetrieval
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsFinding = True
        ' Resetting this makes the function return Nothing when a timeout ends the wait rather
        ' than a reply.
        _ReturnInfo = Nothing
        Dim si As New TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
        SearchSocket.SendCommand(si, New TELTANORDataStructures.ServerCommandInfo(si, "11", "01", "00", "N", msg))
        While _IsFinding
            Application.DoEvents()
        End While
        While EntryPoint._IsProcessing
            Application.DoEvents()
        End While
        Return _ReturnInfo
    End Function
    ''' <summary>
    ''' Detaches both lookup handlers and clears the flags, which ends RetrieveAll's wait loops with
    ''' _ReturnInfo still Nothing.
    ''' </summary>
    Private Shared Sub HandleTimeout(ByVal sender As Object)
        'Cancel 
        Try
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessFileInfoRetrieval
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        _IsFinding = False
        EntryPoint._IsProcessing = False
        'Reset the UI
        EntryPoint._mainForm.DisplayStatus("Server timed out")
    End Sub
    ''' <summary>
    ''' Takes the result from strInfo rather than from the cached records. Clearing _IsFinding
    ''' releases RetrieveAll's first loop, and resetting _IsProcessing at the end releases the
    ''' second.
    ''' </summary>
    Protected Friend Shared Sub ProcessFileInfoRetrieval(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        'Cancel 
        RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessFileInfoRetrieval
        RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        EntryPoint._IsProcessing = True
        _IsFinding = False
        'Copy the data from the SCB into the object
        Try
            ' Pads and then cuts to 27 characters: a 20-character reply gets 7 trailing spaces and
            ' a 40-character reply keeps its first 27.
            _ReturnInfo = (strInfo & Space(27)).Substring(0, 27)
        Catch ex As Exception
        End Try
        EntryPoint._IsProcessing = False
    End Sub
    ''' <summary>
    ''' Returns Info unchanged, so it is Nothing until FromString or the Info setter assigns a
    ''' value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Info
    End Function
End Class
#End Region
