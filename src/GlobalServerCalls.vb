''' <summary>
''' Fetches district records from the server as GLDSYSDistrict objects, either all of them in a
''' dictionary or one by its district number and FY. Each public call sets up _SCB to cache records,
''' attaches its own reply handler and HandleTimeout, raises _IsProcessing, sends a command, and
''' then pumps messages until the handler or the timeout clears the flag. The handler checks the
''' reply's command and option, detaches both handlers and fills the shared result field that the
''' caller returns. The flag and the result fields are shared, so one call must finish before the
''' next starts.
''' </summary>
Public NotInheritable Class GlobalServerCalls

#Region " Class Constants "

    ''' <summary>
    ''' These are the command and option codes sent with each request and matched against the reply
    ''' header, plus the reply statuses: 03 carries records and 04 means none.
    ''' </summary>
    Private Const STR_01 As String = "01"
    Private Const STR_02 As String = "02"
    Private Const STR_03 As String = "03"
    Private Const STR_10 As String = "10"
    Private Const STR_04 As String = "04"
    Private Const STR_05 As String = "05"
    Private Const STR_06 As String = "06"

#End Region

#Region " Class GLDSYSDistrict "

    ''' <summary>
    ''' Holds one district record as laid out in the list reply: a 3-character district number, a
    ''' 4-character FY, then DLLRECSIZE characters of DISTRICT data.
    ''' </summary>
    Public Class GLDSYSDistrict
        Implements ICloneable

        Public Shared ReadOnly DLLRECSIZE As Integer = _
                    TELTANORSystem.Databases.GLDSYS.DISTRICT.GetSize(_MySocketProxy.ServerDataType)

        ''' <summary>
        ''' A list-reply record is the DISTRICT data plus the 7 key characters in front of it. The
        ''' single-district reply has no such prefix and is split at DLLRECSIZE instead.
        ''' </summary>
        Public Shared ReadOnly SIZE As Integer = DLLRECSIZE + 7
        ' This should always be the size of every record using this type (customize)

        Private _distNo As String = Nothing

        Private _FY As String = Nothing


        Private _value As TELTANORSystem.Databases.GLDSYS.DISTRICT = New TELTANORSystem.Databases.GLDSYS.DISTRICT(Nothing)

        ''' <summary>
        ''' Cuts the key fields from fixed offsets and decodes the rest, so "ABC" + "WXYZ" + data
        ''' gives DistNo "ABC", FY "WXYZ" and Value read from index 7. If the string is too short
        ''' for a Substring, the Catch stops parsing: the fields read before that stay set and the
        ''' rest keep their defaults.
        ''' </summary>
        Public Shared Function Parse(ByVal theString As String) As GLDSYSDistrict

            Dim RetVal As New GLDSYSDistrict

            Try
                RetVal.DistNo = theString.Substring(0, 3)
                RetVal.FY = theString.Substring(3, 4)

                With RetVal
                    .Value = .Value.FromString(theString.Substring(7, DLLRECSIZE), _MySocketProxy.ServerDataType)
                End With

            Catch ex As Exception

            End Try

            Return (RetVal)

        End Function

        Public Property DistNo() As String
            Get
                Return _distNo
            End Get
            Set(ByVal Value As String)
                _distNo = Value
            End Set
        End Property

        Public Property FY() As String
            Get
                Return _FY
            End Get
            Set(ByVal Value As String)
                _FY = Value
            End Set
        End Property

        Public Property Value() As TELTANORSystem.Databases.GLDSYS.DISTRICT
            Get
                Return _value
            End Get
            Set(ByVal Value As TELTANORSystem.Databases.GLDSYS.DISTRICT)
                _value = Value
            End Set
        End Property

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

#End Region

    Public Delegate Sub OutputMessage(ByVal msg As String)

#Region "GetGLDSYSDistricts Client Calls"

    Private Shared _GetGLDSYSDistrictsDictionaryResult As Dictionary(Of String, GLDSYSDistrict) = Nothing

    ''' <summary>
    ''' Returns every district keyed by DistNo followed by FY. The dictionary is empty when the
    ''' server reports none, sends no records or times out.
    ''' </summary>
    Public Shared Function GetGLDSYSDistrictsDictionary(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy) _
                                            As Dictionary(Of String, GLDSYSDistrict)

        Dim strInfo As String = ""
        _SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        _SCB.ResetRecords()
        _SCB.SuppressStatus = True
        ' Handlers are attached before the command is sent, so a handler is already listening when
        ' the reply comes.
        AddHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrictsDictionary
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsProcessing = True
        ' This fresh empty dictionary is what the caller gets on status 04, on an empty reply, or
        ' on a timeout, because HandleTimeout does not touch it.
        _GetGLDSYSDistrictsDictionaryResult = New Dictionary(Of String, GLDSYSDistrict)

        Dim CI As TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo
        CI = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
        SearchSocket.SendCommand(CI, New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(CI, STR_10, STR_05, "00", "N", strInfo))
        ' The loop keeps the UI pumping while waiting. It ends only once
        ' ProcessGetGLDSYSDistrictsDictionary or HandleTimeout sets _IsProcessing to False.
        While _IsProcessing = True
            Application.DoEvents()
        End While

        Return _GetGLDSYSDistrictsDictionaryResult

    End Function

    Private Shared Sub ProcessGetGLDSYSDistrictsDictionary(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        ' Replies to other commands are ignored and leave both handlers attached, so only the
        ' matching reply ends the wait.
        If MH.strCmd = STR_10 And MH.strOption = STR_05 Then

            Try

                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrictsDictionary
                RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

                Select Case MH.strStatus
                    Case STR_03

                        ' handle results
                        Dim records() As String = _SCB.Records
                        If records Is Nothing Then _IsProcessing = False : Exit Sub
                        If records(LBound(records)) Is Nothing Then _IsProcessing = False : Exit Sub
                        ' List records are split at SIZE because each one starts with the
                        ' 7-character key.
                        Dim split() As String = EntryPoint.SplitRecords(records, GLDSYSDistrict.SIZE)
                        _GetGLDSYSDistrictsDictionaryResult = New Dictionary(Of String, GLDSYSDistrict)
                        Dim I As Integer
                        For I = 0 To split.Length - 1
                            Dim Temp As GLDSYSDistrict = GLDSYSDistrict.Parse(split(I))
                            Dim strKey As String = Temp.DistNo & Temp.FY
                            ' Add throws on a repeated DistNo+FY key. The Catch then drops the
                            ' remaining records, and the caller gets the entries added so far.
                            _GetGLDSYSDistrictsDictionaryResult.Add(strKey, Temp)
                        Next

                        _IsProcessing = False

                    Case STR_04
                        'No results
                        _IsProcessing = False

                End Select

            Catch ex As Exception

            Finally

                ' The Finally runs on every path through a matching reply, including the early
                ' Exit Sub lines and exceptions, so the caller's wait ends after any such reply.
                _IsProcessing = False
            End Try

        End If

    End Sub

#End Region

#Region " GetGLDSYSDistrict Client Calls "

    Private Shared _GetGLDSYSDistrictResult As GLDSYSDistrict = Nothing

    ''' <summary>
    ''' Returns the district for distNo and fy, or Nothing on status 04 or a timeout. Any other
    ''' status returns the object holding only the key fields.
    ''' </summary>
    Public Shared Function GetGLDSYSDistrict(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy, ByVal distNo As String, ByVal fy As String) As GLDSYSDistrict

        Dim strInfo As String = distNo + fy

        _SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        _SCB.ResetRecords()
        _SCB.SuppressStatus = True
        AddHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrict
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsProcessing = True
        ' The result is created up front with the key fields because this reply carries only the
        ' DISTRICT data, which the handler decodes into Value.
        _GetGLDSYSDistrictResult = New GLDSYSDistrict

        With _GetGLDSYSDistrictResult

            .DistNo = distNo

            .FY = fy

        End With

        Dim CI As TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo
        CI = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
        SearchSocket.SendCommand(CI, New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(CI, STR_04, STR_06, "00", "N", strInfo))
        While _IsProcessing = True
            Application.DoEvents()
        End While

        Return _GetGLDSYSDistrictResult

    End Function

    Private Shared Sub ProcessGetGLDSYSDistrict(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = STR_04 And MH.strOption = STR_06 Then

            Try

                RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrict
                RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

                Select Case MH.strStatus
                    Case STR_03

                        ' handle results
                        Dim records() As String = _SCB.Records
                        If records Is Nothing Then _IsProcessing = False : Exit Sub
                        If records(LBound(records)) Is Nothing Then _IsProcessing = False : Exit Sub
                        ' This reply is split at DLLRECSIZE, not SIZE, since it has no key prefix.
                        ' Only the first slice is decoded.
                        Dim split() As String = EntryPoint.SplitRecords(records, GLDSYSDistrict.DLLRECSIZE)

                        With _GetGLDSYSDistrictResult

                            .Value = .Value.FromString(split(0), _MySocketProxy.ServerDataType)

                        End With

                        _IsProcessing = False

                    Case STR_04
                        'No results
                        _GetGLDSYSDistrictResult = Nothing

                        _IsProcessing = False

                End Select


            Catch ex As Exception

            Finally

                _IsProcessing = False

            End Try

        End If


    End Sub

#End Region

#Region " HandleTimeout "

    ''' <summary>
    ''' Both reply handlers are removed because either call may be waiting. Removing a handler that
    ''' is not attached is a no-op. The wait ends with no district, as for status 04.
    ''' </summary>
    Private Shared Sub HandleTimeout(ByVal sender As Object)
        Try

            RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrict

        Catch ex As Exception
        End Try
        Try

            RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetGLDSYSDistrictsDictionary

        Catch ex As Exception
        End Try
        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Catch ex As Exception
        End Try
        ' A timeout during the dictionary call leaves that result as the empty dictionary made at
        ' its start; only the single-district result is cleared here.
        _GetGLDSYSDistrictResult = Nothing
        _IsProcessing = False

    End Sub

#End Region

End Class
