''' <summary>
''' Holds one menu entry read from a fixed-width 160-character server record and shows it as a tree
''' node labelled by its Description. RetrieveAll sends the request and waits on the shared
''' _IsFinding and _IsProcessing flags. ProcessLinkNodeRetrieval cuts the reply into 160-character
''' slices with SplitRecords and builds one node per slice with FromString. Most property setters
''' pass their value through GetFixedLengthString with that field's record width. Shared helpers
''' decide whether a node is shown and whether it is a module or a task.
''' </summary>
<Serializable>
Public Class LinkNode
    Inherits System.Windows.Forms.TreeNode

    ''' <summary>
    ''' These are shared by every retrieval: _IsFinding stays True until a reply or timeout arrives,
    ''' and _SearchResults holds what RetrieveAll returns, so retrievals must not overlap.
    ''' </summary>
    Private Shared _IsFinding As Boolean
    Private Shared _SearchResults() As LinkNode

    Private _RecordType As String
    Private _MasterFileID As String
    Private _filler_1 As String = Space(1)
    Private _Description As String
    Private _Version As String
    Private _Category_1 As String
    Private _Category_2 As String
    Private _Category_3 As String
    Private _Category_RFU As String
    Private _ModuleOrTaskFlag As String
    Private _ModuleOrTaskName As String
    Private _filler_2 As String = Space(1)
    Private _TitleBarDescription As String
    Private _AdditionalRFU As String = Space(20)
    Private _SecurityFlag As String
    Private _enabled As Boolean = True
    Private _writable As Boolean = True
    Private _RequiresLogging As Boolean = True

    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            _enabled = Value
        End Set
    End Property

    Public Property ModuleOrTaskFlag() As String
        Get
            Return _ModuleOrTaskFlag
        End Get
        Set(ByVal Value As String)
            _ModuleOrTaskFlag = Value
        End Set
    End Property

    Public Property ModuleOrTaskName() As String
        Get
            Return _ModuleOrTaskName
        End Get
        Set(ByVal Value As String)
            _ModuleOrTaskName = Value
        End Set
    End Property

    Public Property TitleBarDescription() As String
        Get
            Return _TitleBarDescription
        End Get
        Set(ByVal Value As String)
            _TitleBarDescription = Value
        End Set
    End Property

    Private _HotKey As KeyCombination = Nothing

    Public Property HotKey() As KeyCombination
        Get
            Return _HotKey
        End Get
        Set(ByVal Value As KeyCombination)
            _HotKey = Value
        End Set
    End Property

    Public Property SecurityFlag() As String
        Get
            Return _SecurityFlag
        End Get
        Set(ByVal Value As String)
            ' The security flag is one character wide. FromString never sets it, so a node read
            ' from the server keeps Nothing here until a caller assigns one.
            _SecurityFlag = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 1, " "c, True)
        End Set
    End Property

    Public Property Category_RFU() As String
        Get
            Return _Category_RFU
        End Get
        Set(ByVal Value As String)
            _Category_RFU = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 8, " "c, True)
        End Set
    End Property

    Public Property Category_3() As String
        Get
            Return _Category_3
        End Get
        Set(ByVal Value As String)
            _Category_3 = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 4, " "c, True)
        End Set
    End Property

    Public Property Category_2() As String
        Get
            Return _Category_2
        End Get
        Set(ByVal Value As String)
            _Category_2 = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 4, " "c, True)
        End Set
    End Property

    Public Property Category_1() As String
        Get
            Return _Category_1
        End Get
        Set(ByVal Value As String)
            _Category_1 = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 4, " "c, True)
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 2, " "c, True)
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            ' The field keeps the fixed-width value, while Text and Name get the trimmed form, so
            ' the tree label carries no surrounding spaces.
            _Description = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 50, " "c, True)
            Me.Text = Trim(_Description)
            Me.Name = Trim(_Description)
        End Set
    End Property

    Public Property MasterFileID As String
        Get
            Return _MasterFileID
        End Get
        Set(ByVal Value As String)
            _MasterFileID = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 4, " "c, True)
        End Set
    End Property

    Public Property RecordType() As String
        Get
            Return _RecordType
        End Get
        Set(ByVal Value As String)
            _RecordType = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(value, 1, " "c, True)
        End Set
    End Property


    Public Shared Function ShouldLinkNodeBeDisplayed(ByVal theLN As LinkNode) As Boolean

        ' A node is shown only if its flag does not trim to "X" and its MasterFileID is not blank.
        ' Trim of Nothing gives an empty string, so an unset SecurityFlag passes the first test.
        Return ((Trim(theLN.SecurityFlag) <> "X") AndAlso (Trim(theLN.MasterFileID).Length > 0))

    End Function

    Friend Shared ReadOnly BUFFER_LENGTH As Integer = 160

    Public Shared Function FromString(ByVal buffer As String) As LinkNode

        ' Any other length is rejected before a Substring could run past the end of the buffer.
        If buffer.Length <> BUFFER_LENGTH Then
            Throw New InvalidCastException(String.Format("The buffer length should be exactly {0}", BUFFER_LENGTH))
        End If

        ' Offsets follow the record layout: 0 type, 1–4 master file ID, 6–55 description, 56–57
        ' version, 58–69 three categories, 70–77 reserved, 78 flag, 79–88 name and 90–139 title
        ' bar. Indexes 5, 89 and 140–159 are not read.
        Dim RetVal As New LinkNode With {
            .RecordType = buffer.Substring(0, 1),
            .MasterFileID = buffer.Substring(1, 4),
            .Description = buffer.Substring(6, 50),
            .Version = buffer.Substring(56, 2),
            .Category_1 = buffer.Substring(58, 4),
            .Category_2 = buffer.Substring(62, 4),
            .Category_3 = buffer.Substring(66, 4),
            .Category_RFU = buffer.Substring(70, 8),
            .ModuleOrTaskFlag = buffer.Substring(78, 1),
            .ModuleOrTaskName = buffer.Substring(79, 10),
            .TitleBarDescription = buffer.Substring(90, 50)
        }

        Return RetVal

    End Function
    ''' <summary>
    ''' Returns the nodes built from the reply. It returns Nothing when the server times out, the
    ''' first buffer is empty or no slice is kept.
    ''' </summary>
    Protected Friend Shared Function RetrieveAll(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy) As LinkNode()

        Dim strInfo As String = " "
        _SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        _SCB.ResetRecords()
        _SCB.SuppressStatus = True
        AddHandler _SCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsFinding = True
        ' The results are cleared first, so a timeout returns Nothing rather than the nodes of an
        ' earlier retrieval.
        _SearchResults = Nothing
        Dim CI As TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
        SearchSocket.SendCommand(CI, New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(CI, "10", "01", "00", "N", strInfo))

        ' The first wait ends once a reply or the timeout clears _IsFinding, and the second ends
        ' once parsing clears _IsProcessing. The handler raises _IsProcessing before it lowers
        ' _IsFinding, so the second loop does not pass before parsing has finished.
        While _IsFinding = True
            Application.DoEvents()
        End While

        While _IsProcessing = True
            Application.DoEvents()
        End While

        Return _SearchResults

    End Function

    ''' <summary>
    ''' Ends both waits in RetrieveAll with no results and passes "Server timed out" to
    ''' _mainForm.DisplayStatus.
    ''' </summary>
    Private Shared Sub HandleTimeout(ByVal sender As Object)

        Try
            RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        Catch ex As System.Exception
        End Try

        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As System.Exception
        End Try

        _IsFinding = False
        _IsProcessing = False
        _mainForm.DisplayStatus("Server timed out")

    End Sub
    ''' <summary>
    ''' Takes the first reply it receives without testing the header. It detaches both handlers at
    ''' once and then builds nodes from whatever records _SCB holds.
    ''' </summary>
    Protected Friend Shared Sub ProcessLinkNodeRetrieval(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, _
                                                        ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        _IsProcessing = True
        _IsFinding = False

        Dim records() As String = _SCB.Records
        ' An empty first buffer means no records. The early exit clears _IsProcessing so
        ' RetrieveAll's second wait ends with _SearchResults still Nothing.
        If records(LBound(records)) Is Nothing Then _IsProcessing = False : Exit Sub

        ' Returns Nothing when no slice is kept: then there are no results either.
        Dim split() As String = SplitRecords(records, BUFFER_LENGTH)
        If split Is Nothing Then _IsProcessing = False : Exit Sub
        '' split the records
        ReDim _SearchResults(0)

        Dim I As Integer
        ' ReDim Preserve grows the array by one slot per slice, so three kept slices end at
        ' indexes 0 to 2. Each slice is exactly BUFFER_LENGTH long because SplitRecords takes only
        ' whole slices, so FromString's length check passes.
        For I = LBound(split) To UBound(split)
            ReDim Preserve _SearchResults(I)
            _SearchResults(I) = FromString(split(I))
        Next

        _IsProcessing = False
    End Sub

    ''' <summary>
    ''' Each buffer is cut into whole RecordLen slices; a short remainder is not a record. A slice
    ''' starting with a space or "0" is skipped and the next slice is read after it.
    ''' </summary>
    Private Shared Function SplitRecords(ByVal RecordBuffers() As String, ByVal RecordLen As Integer) As String()
        Dim MaxRecCount As Integer = 0
        Dim Records() As String = Nothing
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        For J = LBound(RecordBuffers) To UBound(RecordBuffers)
            ' K is the 1-based Mid position of the current slice. A 330-character buffer with
            ' RecordLen 160 gives 330 \ 160 = 2 slices, at K = 1 and K = 161, and its last 10
            ' characters are dropped.
            K = 1
            For I = 0 To RecordBuffers(J).Length \ RecordLen - 1
                ' Only the first character is tested, so a record whose first field begins with
                ' "0" is dropped even when the rest of it is filled.
                If Not (Mid(RecordBuffers(J), K, 1) = " " OrElse Mid(RecordBuffers(J), K, 1) = "0") Then
                    MaxRecCount = MaxRecCount + 1
                    ReDim Preserve Records(MaxRecCount - 1)
                    Records(MaxRecCount - 1) = Mid(RecordBuffers(J), K, RecordLen)
                End If
                K = K + RecordLen
            Next I
        Next J

        Return Records

    End Function


    ''' <summary>
    ''' IsModule and IsTask return False for Nothing. Otherwise the flag must be exactly "M" or "T",
    ''' with no trimming.
    ''' </summary>
    Public Shared Function IsModule(ByVal LN As LinkNode) As Boolean

        If LN Is Nothing Then Return False

        Return (LN.ModuleOrTaskFlag = "M")

    End Function

    Public Shared Function IsTask(ByVal LN As LinkNode) As Boolean

        If LN Is Nothing Then Return False

        Return (LN.ModuleOrTaskFlag = "T")

    End Function

    Public Shared Function IsModuleOrTask(ByVal LN As LinkNode) As Boolean

        ' These are the instance IsModule and IsTask called on LN, and Or evaluates both.
        Return (LN.IsModule() Or LN.IsTask)

    End Function

    Public Overrides Function Clone() As Object
        ' The base TreeNode.Clone gives a new node outside any tree, with clones of the children;
        ' the menu record's own fields are copied onto it.
        Dim RetVal As LinkNode = CType(MyBase.Clone(), LinkNode)
        ' Only fields declared in LinkNode are copied, private ones included, so TreeNode state
        ' comes from the base clone alone. A field added to this class later is copied too. Shared
        ' fields such as _SearchResults are left out.
        For Each fld As Reflection.FieldInfo In GetType(LinkNode).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
            fld.SetValue(RetVal, fld.GetValue(Me))
        Next
        Return RetVal
    End Function


    ''' <summary>
    ''' Returns Description as its setter stored it, while Text holds the trimmed form.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Description

    End Function

    ''' <summary>
    ''' A flag that was never set compares as an empty string, so both IsModule and IsTask give
    ''' False for it.
    ''' </summary>
    Public Function IsModule() As Boolean

        Return (ModuleOrTaskFlag = "M")

    End Function

    Public Function IsTask() As Boolean

        Return (ModuleOrTaskFlag = "T")

    End Function

    Public Function IsModuleOrTask() As Boolean

        Return Me.IsModule Or Me.IsTask

    End Function

    Public Property Writable() As Boolean
        Get
            Return _writable
        End Get
        Set(ByVal Value As Boolean)
            _writable = Value
        End Set
    End Property

End Class
