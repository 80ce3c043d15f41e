Imports TELTANORSystem
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.Databases
Imports TELTANORSystem.Databases.PERPAY
<Serializable()> Public Class OPUPDT

    ''' <summary>
    ''' NotifyRecordUpdated and NotifyRecordDeleted are raised on success only, the others on both
    ''' success and server failure. A timeout or error raises none of them.
    ''' </summary>
    Public Event NotifyRetrievalDone()
    Public Event NotifyRecordUpdated()
    Public Event NotifyRecordDeleted()
    Public Event NotifyGetAllRecordsDone()

    ''' <summary>
    ''' VB does not allow a parameterless Sub New in a Structure, so the unused argument is what
    ''' makes OPUPDTRec get built.
    ''' </summary>
    Public Structure OPUPDTData
        Public OPUPDTRec As TELTANORSystem.Databases.PERPAY.PROG_OPTION

        Public Sub New(ByVal dummy As String)
            OPUPDTRec = New TELTANORSystem.Databases.PERPAY.PROG_OPTION("New")
        End Sub

    End Structure

    Private _OPUPDTData As New TELTANORSystem.Databases.PERPAY.PROG_OPTION '//the database object
    Private _SearchParms As OPUPDTSearchParms
    Public ReadOnly Property AllRecordsHash() As Hashtable
        '//This hashtable contains the progoption and record data. 
        Get
            Return _AllRecords_Hash
        End Get
    End Property
    ''' <summary>
    ''' GetRecords serializes these fields, and Delete reads District and ProgOption from them.
    ''' </summary>
    Public Property SearchParms() As OPUPDTSearchParms
        'So we won't have to make the user enter it in twice
        Get
            Return _SearchParms
        End Get
        Set(ByVal value As OPUPDTSearchParms)
            _SearchParms = value
        End Set
    End Property

    Public Structure OPUPDTSearchParms
        Public District As String
        Public ProgOption As String
        Public RetrievalOpt As String

        Public Overrides Function ToString() As String
            Dim strinputstream As New System.Text.StringBuilder
            ' This builds a 39-character key. District "12", ProgOption "PAY" and RetrievalOpt "A"
            ' give "12 PAY   A" followed by 29 spaces. Longer values are cut to 3, 6 and 1
            ' characters.
            strinputstream.Append(Left(District & Space(3), 3))

            strinputstream.Append(Left(ProgOption & Space(6), 6))
            strinputstream.Append(Left(RetrievalOpt & Space(1), 1))
            strinputstream.Append(Space(29))

            '//return total string
            Return strinputstream.ToString
        End Function
    End Structure
    ''' <summary>
    ''' This reads the Shared flag, so it reports a search started by any instance.
    ''' </summary>
    Protected Friend ReadOnly Property IsSearching() As Boolean
        Get
            Return _IsSearching
        End Get
    End Property

    Public ReadOnly Property Requested_OPUPDT() As TELTANORSystem.Databases.PERPAY.PROG_OPTION
        Get
            '//if we got something back from the server, it's been parsed into OPUPDTData
            '//make them equal
            Return _OPUPDTData
        End Get
    End Property
    Public ReadOnly Property AllRecords() As DataSet
        Get
            Return _AllRecords_Dataset
        End Get
    End Property
    ''' <summary>
    ''' These are Shared, so every OPUPDT instance sees the same flags, DataSet and Hashtable. A
    ''' GetAllRecords from one instance clears the table the others read through AllRecordsHash.
    ''' </summary>
    Private Shared _IsSearching As Boolean = False
    Private Shared _IsUpdating As Boolean = False
    Private Shared _IsDeleting As Boolean = False
    Private Shared _IsAdding As Boolean = False
    Private Shared _IsGettingAllRecords As Boolean = False
    Private Shared _AllRecords_Dataset As New DataSet
    Private Shared _AllRecords_Hash As New Hashtable
    Private Function SplitRecords(ByVal A() As String, ByVal L As Integer) As String()
        'This function takes an array of incoming record strings
        'and splits them into an array of individual records

        Dim i As Integer = 0 'start before first cell of new array

        Dim j As Integer
        Dim k As Integer
        Dim B() As String = Nothing 'Dynamic

        'Parse array A into as many entries as necessary
        For k = LBound(A) To UBound(A) 'loop through incoming array
            j = 1
            ' Whole records only: with L = 100, a 350-character string gives 3 records, and the
            ' last 50 characters are not a record. B stays Nothing when no string reaches L.
            For m As Integer = 0 To A(k).Length \ L - 1
                i += 1
                ReDim Preserve B(i - 1) 'don't worry, just do it

                B(i - 1) = Mid(A(k), j, L)
                j += L
            Next m
        Next k

        Return B
    End Function
    Private Sub UpdateDone(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        '//**this is called whenever the server returns from updating OPUPDT**
        RemoveHandler _SCB.NotifyReceiveComplete, AddressOf UpdateDone
        RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Statuses "04", "05" and "06" are failures and anything else is success. Both paths must
        ' clear _IsUpdating and _IsProcessing, or Update keeps waiting.
        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record update." & vbNewLine & "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, _
                   TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed")
                _IsUpdating = False
                _mainForm.DisplayStatus("")
                TELTANORGlobal.CloseProgress()
                _IsProcessing = False
            Case Else
                _IsProcessing = True
                _IsUpdating = False
                _mainForm.DisplayStatus("")
                TELTANORGlobal.CloseProgress()
                _IsProcessing = False
                RaiseEvent NotifyRecordUpdated()
        End Select
    End Sub
    Private Sub DeleteDone(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        '//**this is called whenever the server returns from deleting a OPUPDT record**        
        RemoveHandler _SCB.NotifyReceiveComplete, AddressOf DeleteDone
        RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record delete." _
                        & vbNewLine & "The server returned the following message: " _
                        & strInfo, MsgBoxStyle.Exclamation, _
                        TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed")

                _IsDeleting = False
                _mainForm.DisplayStatus("")
                TELTANORGlobal.CloseProgress()
                _IsProcessing = False
            Case Else
                _IsProcessing = True
                _IsDeleting = False
                _mainForm.DisplayStatus("")
                TELTANORGlobal.CloseProgress()
                _IsProcessing = False
                RaiseEvent NotifyRecordDeleted()
        End Select

    End Sub

    ''' <summary>
    ''' The receive handler is detached so a late reply after the timeout is not processed.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)
        '//Use this sub whenever time out occurs, to prevent two more possible timeouts.
        '//This is the "Notification Win API callback did not return on time. Terminating..." error.

        Try
            ' The order of these checks decides which receive handler is detached. If two
            ' operations are flagged at once, only the first match is removed.
            If _IsGettingAllRecords = True Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessAllRecords
            ElseIf _IsUpdating = True Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORGlobal.CloseProgress()
            ElseIf _IsDeleting Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf DeleteDone
            Else
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception
            '//we're just making sure this is unused
            '//no need to show any errors
        End Try

        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
            RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        Catch ex As Exception
            '//ditto
        End Try


        _IsSearching = False
        _IsGettingAllRecords = False
        _IsUpdating = False
        _IsAdding = False
        _IsDeleting = False
        _IsProcessing = False
        _mainForm.DisplayStatus("Server timed out")
    End Sub
    Protected Friend Sub ProcessRequest(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        '//**this is called whenever the server returns search criteria**        
        RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsProcessing = True
        _IsSearching = False
        '//based on the requestinfo(..receiveinfo as string) from server, parse data accordingly 
        '//everyone receives an array of strings. they're splitted by different actions. 
        Dim tempStringArray() As String = _SCB.Records
        System.Windows.Forms.Application.DoEvents()

        If Not tempStringArray(0) Is Nothing Then      '//if we have any data, which we should
            ' Only the first returned record is parsed. Any further records are ignored.
            _OPUPDTData = _OPUPDTData.FromString(tempStringArray(0), _MySocketProxy.ServerDataType)
        End If

        _mainForm.DisplayStatus("")
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Done Retrieving OPUPDT", 100, True, False, 0)
        TELTANORGlobal.CloseProgress()
        _IsProcessing = False

        RaiseEvent NotifyRetrievalDone()
    End Sub
    ''' <summary>
    ''' This detaches handlers in the same way as HandleTimeout, then shows the server's error
    ''' number and text in the status bar.
    ''' </summary>
    Private Sub HandleError(ByVal sender As Object, ByRef errnum As Integer, ByVal errdesc As String)
        '//This one gets fired whenever an error is returned by the server
        '//I did this so that my main sockets etc can still receive messages
        Try
            If _IsGettingAllRecords = True Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessAllRecords
            ElseIf _IsUpdating = True Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf UpdateDone
                TELTANORGlobal.CloseProgress()
            ElseIf _IsDeleting Then
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf DeleteDone
            Else
                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessRequest
            End If
        Catch ex As Exception
            '//We're just trying to make sure this event handler is not queued again.
            '//No need to process errors
        End Try

        Try
            RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
            '//isn't there a better way to do this than an empty catch block?
        End Try

        _IsSearching = False
        _IsGettingAllRecords = False
        _IsUpdating = False
        _IsAdding = False
        _IsDeleting = False
        _IsProcessing = False
        _mainForm.DisplayStatus("Error " & errnum.ToString() & " returned from server: " & errdesc)

    End Sub
    Protected Friend Sub Update(ByRef UpdateSocket As TELTANORSocketProxy, ByVal opt As TELTANORSystem.Databases.PERPAY.PROG_OPTION)
        '//this sub sends the update request for OPUPDT to the server.
        ' The handlers are attached before the command is sent, so a fast reply is not missed.
        AddHandler _SCB.NotifyReceiveComplete, AddressOf UpdateDone
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        ' This must be set before SendCommand, because the wait loop below exits as soon as it
        ' reads False.
        _IsUpdating = True

        _mainForm.DisplayStatus("Processing OPUPDT Update")

        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Processing OPUPDT", 1, True, False, 0)

        Dim strinputstream As String = ""
        strinputstream = ZeroPad(opt.DiNo, 3) & opt.ProgName & Space(20) & opt.AsString(_MySocketProxy.ServerDataType)

        '//send the data to the server. server should notify completion.
        UpdateSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(UpdateSocket.TaskInfo, "04", "01", "00", "Y", strinputstream))

        '//busy wait until we receive all of this...
        While _IsUpdating = True
            System.Windows.Forms.Application.DoEvents()
        End While
        While _IsProcessing = True
            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub
    Protected Friend Sub Delete(ByRef DeleteSocket As TELTANORSocketProxy, ByVal opt As TELTANORSystem.Databases.PERPAY.PROG_OPTION)
        '//this sub sends the command to inactivate a given Program Option record.
        AddHandler _SCB.NotifyReceiveComplete, AddressOf DeleteDone
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        _IsDeleting = True

        '//FORMAT: Send entire record to delete handler; return the entire record? Sure.
        Dim strinputstream As String = ""
        ' The key sent comes from SearchParms, not from opt, so SearchParms must hold the district
        ' and option of the record to delete before this is called.
        strinputstream = ZeroPad(_SearchParms.District, 3) _
                        & GetFixedLengthString(_SearchParms.ProgOption, 6, CChar(" "), False) _
                        & Space(20)
        DeleteSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(DeleteSocket.TaskInfo, "06", "01", "00", "Y", strinputstream))

        '//busy wait
        While _IsDeleting = True
            System.Windows.Forms.Application.DoEvents()
        End While

        While _IsProcessing = True
            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Unlike Update, Delete and GetAllRecords, this returns right after sending. Callers wait for
    ''' NotifyRetrievalDone.
    ''' </summary>
    Protected Friend Sub GetRecords(ByRef SearchSocket As TELTANORSocketProxy)
        '//this sub is used to retrieve a given OPUPDT record from the server.
        Dim strinputstream As String = _SearchParms.ToString
        ' Records are reset before sending, so _SCB.Records holds only this reply and index 0 is
        ' its first record.
        _SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        _SCB.ResetRecords()
        AddHandler _SCB.NotifyReceiveComplete, AddressOf ProcessRequest
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        _IsSearching = True

        ' The record is cleared before the request, so Requested_OPUPDT does not return the
        ' previous record if no data comes back.
        _OPUPDTData = New TELTANORSystem.Databases.PERPAY.PROG_OPTION '//empty out our Object
        SearchSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, "03", "01", "00", "Y", strinputstream))

    End Sub
    Protected Friend Sub GetAllRecords(ByRef GetSocket As TELTANORSocketProxy)
        '//this sub is used to retrieve all OPUPDT records from the server.
        _SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        _SCB.ResetRecords()
        _AllRecords_Dataset.Reset()
        AddHandler _SCB.NotifyReceiveComplete, AddressOf ProcessAllRecords
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        AddHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        ' This literal is sent as it stands. SearchParms plays no part in the all-records request.
        Dim strinputstream As String = "000      A                    "
        _IsGettingAllRecords = True

        GetSocket.SendCommand(New TELTANORDataStructures.ServerCommandInfo(GetSocket.TaskInfo, "03", "01", "00", "Y", strinputstream))
        '//busy wait until we receive all of this
        While _IsGettingAllRecords = True
            System.Windows.Forms.Application.DoEvents()
        End While
        While _IsProcessing = True
            System.Windows.Forms.Application.DoEvents()
        End While

    End Sub

    Protected Friend Sub ProcessAllRecords(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        '//Processes incoming table. Only loads once.

        RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessAllRecords
        RemoveHandler _SCB.NotifyErrorInfo, AddressOf HandleError
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Clearing this flag lets the first wait loop in GetAllRecords end. Setting _IsProcessing
        ' keeps the second loop waiting until the table is built.
        _IsGettingAllRecords = False
        _IsProcessing = True 'just because this conflicts with everything else processed.


        Select Case MH.strStatus
            Case "04", "05", "06"
                MsgBox("Problem encountered with record retrieval." & vbNewLine & "The server returned the following message: " & strInfo, MsgBoxStyle.Exclamation, _
                   TELTANORGlobal.ApplicationFriendlyName & " - Operation Failed")
                _mainForm.DisplayStatus("")
                TELTANORGlobal.CloseProgress()
                _IsProcessing = False
                RaiseEvent NotifyGetAllRecordsDone()
            Case Else
                Dim RecLen As Integer = TELTANORSystem.Databases.PERPAY.PROG_OPTION.GetSize(_MySocketProxy.ServerDataType)
                Dim tempStringArray() As String = _SCB.Records '//This is an array of strings

                '//based on the requestinfo(..receiveinfo as string) from server, parse data accordingly 
                '//everyone receives an array of strings. they're splitted by different actions. 
                _AllRecords_Hash.Clear()

                If Not tempStringArray(LBound(tempStringArray)) Is Nothing Then      '//if we have any data, which we should
                    Dim incomingTable() As String = SplitRecords(tempStringArray, RecLen)


                    ' One structure is reused for every record. The table stores ToString results,
                    ' so the entries are not tied to it.
                    Dim optData As New OPUPDTData("dummy")


                    For iterator As Integer = LBound(incomingTable) To UBound(incomingTable)
                        Try
                            ' This runs once per record, keeping the form responsive during a long
                            ' load, but other events can run mid-load.
                            System.Windows.Forms.Application.DoEvents()
                            Try
                                ' When FromString throws, OPUPDTRec keeps the record from the
                                ' previous pass (or the new one optData starts with), so its key repeats and
                                ' the Add below throws and is skipped.
                                optData.OPUPDTRec = optData.OPUPDTRec.FromString(incomingTable(iterator), _MySocketProxy.ServerDataType)
                            Catch
                            End Try

                            ' A record goes into the table unless it matches one of the three
                            ' checks below. Those are district "00" with a name starting "W2", any
                            ' district with "PCTL" in characters 3 to 6 (for example "XXPCTL"),
                            ' and district "00" with "V0" followed by four digits (for example
                            ' "V01234").
                            Dim KeepRecord = True
                            Try
                                If optData.OPUPDTRec.DiNo.ToString = "00" Then
                                    If Mid(optData.OPUPDTRec.ProgName.ToString, 1, 2) = "W2" Then
                                        KeepRecord = False
                                    End If
                                End If
                            Catch e As Exception

                            End Try
                            Try
                                If Mid(optData.OPUPDTRec.ProgName.ToString, 3, 4) = "PCTL" Then
                                    KeepRecord = False
                                End If
                            Catch e As Exception

                            End Try
                            Try
                                If optData.OPUPDTRec.DiNo.ToString = "00" Then
                                    If Mid(optData.OPUPDTRec.ProgName.ToString, 1, 2) = "V0" Then
                                        If IsNumeric(Mid(optData.OPUPDTRec.ProgName.ToString, 3, 1)) Then
                                            If IsNumeric(Mid(optData.OPUPDTRec.ProgName.ToString, 4, 1)) Then
                                                If IsNumeric(Mid(optData.OPUPDTRec.ProgName.ToString, 5, 1)) Then
                                                    If IsNumeric(Mid(optData.OPUPDTRec.ProgName.ToString, 6, 1)) Then
                                                        KeepRecord = False
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If


                            Catch e As Exception

                            End Try
                            Try
                                If KeepRecord Then
                                    ' The key is DiNo followed by ProgName and the value is the
                                    ' ParmData text. Hashtable.Add throws on a duplicate key,
                                    ' which is caught, so the first record with a given key wins.
                                    _AllRecords_Hash.Add(optData.OPUPDTRec.DiNo.ToString + optData.OPUPDTRec.ProgName.ToString, optData.OPUPDTRec.ParmData.ToString)
                                End If
                            Catch

                            End Try
                        Catch

                        End Try
                    Next
                End If

                ' The event is raised while _IsProcessing is still True, so handlers run before
                ' GetAllRecords returns.
                RaiseEvent NotifyGetAllRecordsDone()
                _IsProcessing = False
        End Select

    End Sub
End Class
