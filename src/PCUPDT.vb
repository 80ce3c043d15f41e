''' <summary>
''' Loads each district's PCTL program-option row and the fiscal year's pay names from a remote
''' server, lets the caller edit up to three pay name and date pairs per district, and writes the
''' changes back. GetProgramOptionRecords builds _CurrentRecords from the caller's district
''' dictionary and the fetched option rows, then snapshots them into _OriginalRecords; the editing
''' methods change only _CurrentRecords, and SaveData compares the two to choose deletes, updates
''' and adds. Every server call attaches a handler to EntryPoint._SCB, sends through the shared
''' socket proxy, and waits on EntryPoint._IsProcessing until the handler or HandleTimeout clears it
''' and detaches all handlers. Records must be loaded first, since every edit, check and save
''' returns early while _CurrentRecords is Nothing.
''' </summary>
<Serializable()> Public Class PCUPDT

    ''' <summary>
    ''' Shared by every instance of the class; each server call reassigns it from
    ''' EntryPoint._MySocketProxy and sets its TaskInfo before sending, so its state reflects
    ''' whichever request ran last.
    ''' </summary>
    Private Shared _MySocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy
    ''' <summary>
    ''' Index of the last row stored by a read handler; the request methods set it to -1 so the
    ''' handler's first increment writes slot 0.
    ''' </summary>
    Private _NumOfRecsReturned As Integer
    ''' <summary>
    ''' Set True by a read handler once a row is stored; the two read requests reset it and return
    ''' it after the wait, so a timeout, an empty reply or a status other than "03" all give False.
    ''' </summary>
    Private _booGotRecord As Boolean = False
    ''' <summary>
    ''' Result shared by the three write requests: cleared before each send and set True only by the
    ''' matching handler on status "03".
    ''' </summary>
    Private _booDBSuccess As Boolean = False
    ''' <summary>
    ''' Text sent by the server with the last failed write; it is not cleared on success, so read it
    ''' only after a write returned False.
    ''' </summary>
    Private _DBError As String
    Private _ProgOptRecords() As TELTANORSystem.Databases.PERPAY.PROG_OPTION
    Private _DistrictsDictionary As New Dictionary(Of String, TELTANORSystem.TELTANORNetBase.IMasterfileRetriever)
    ''' <summary>
    ''' Working copy that the caller edits: one element per district, in the order the dictionary
    ''' enumerated them, with district "00" left out.
    ''' </summary>
    Private _CurrentRecords() As PCUPDTRecord
    ''' <summary>
    ''' Copy of _CurrentRecords taken right after loading; RecordHasBeenChanged compares against it,
    ''' and SaveData does not refresh it.
    ''' </summary>
    Private _OriginalRecords() As PCUPDTRecord
    ''' <summary>
    ''' Year and name pairs from the last pay-name reply; Nothing if that reply had no rows or a
    ''' status other than "03".
    ''' </summary>
    Private _PayNames() As PayName

    ''' <summary>
    ''' Returns the live array rather than a copy, so callers see edits made by the methods below;
    ''' it is Nothing before a successful load.
    ''' </summary>
    Friend ReadOnly Property Records() As PCUPDTRecord()
        Get
            Return _CurrentRecords
        End Get
    End Property
    Friend ReadOnly Property PayNames() As PayName()
        Get
            Return _PayNames
        End Get
    End Property
    Friend ReadOnly Property DBError As String
        Get
            Return _DBError
        End Get
    End Property

    ''' <summary>
    ''' Turns a date field cut from ParmData into a Date, falling back to ZERO_DATE for unusable
    ''' input instead of throwing. For text laid out MMDDCCYY the month comes from Substring(0, 2),
    ''' the day from Substring(2, 2) and the year from Substring(4, 4).
    ''' </summary>
    Private Function getDateFromMMDDCCYYString(ByVal theString As String) As Date

        Dim theDate As Date

        ' Nothing is handled before Trim is called, so a null field cannot throw here.
        If theString Is Nothing Then
            theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE

        ElseIf IsNothing(theString) Then
            theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE

        ElseIf theString.Trim = "" Then
            theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE

        ElseIf theString.Length = 6 Then
            theString = theString.Substring(0, 2) & "/" & theString.Substring(2, 2) & "/" & theString.Substring(4, 2)
            Try
                theDate = CDate(theString)
            Catch ex As Exception
                theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
            End Try

        ElseIf theString.Length < 8 Then
            ' Any other length under eight cannot hold month, day and a four-digit year.
            theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE

        Else
            ' Only the first eight characters are used; anything after them is ignored.
            theString = theString.Substring(0, 8)
            If theString <> Space(8) Then
                Try
                    ' New Date throws when a part is not numeric or out of range, such as month
                    ' "13" or day "31" in a 30-day month; the Catch turns that into ZERO_DATE.
                    theDate = New Date(CInt(theString.Substring(4, 4)), CInt(theString.Substring(0, 2)), CInt(theString.Substring(2, 2)))
                Catch ex As Exception
                    theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                End Try
            End If
        End If

        Return theDate

    End Function

    ''' <summary>
    ''' Reports whether one row's pay names or dates differ from the load snapshot, stopping at the
    ''' first difference. Names compare as exact strings, so trailing spaces count. District,
    ''' DistUsed, Mode and NeedsDeleted are not compared, and any exception, such as RecPtr beyond
    ''' _OriginalRecords, is swallowed and reported as unchanged.
    ''' </summary>
    Private Function RecordHasBeenChanged(ByVal RecPtr As Integer) As Boolean

        Dim theRecChanged As Boolean = False

        Try
            If _CurrentRecords(RecPtr).PayName1 <> _OriginalRecords(RecPtr).PayName1 Then
                theRecChanged = True
                Return theRecChanged
            End If
            If _CurrentRecords(RecPtr).Date1 <> _OriginalRecords(RecPtr).Date1 Then
                theRecChanged = True
                Return theRecChanged
            End If
            If _CurrentRecords(RecPtr).PayName2 <> _OriginalRecords(RecPtr).PayName2 Then
                theRecChanged = True
                Return theRecChanged
            End If
            If _CurrentRecords(RecPtr).Date2 <> _OriginalRecords(RecPtr).Date2 Then
                theRecChanged = True
                Return theRecChanged
            End If
            If _CurrentRecords(RecPtr).PayName3 <> _OriginalRecords(RecPtr).PayName3 Then
                theRecChanged = True
                Return theRecChanged
            End If
            If _CurrentRecords(RecPtr).Date3 <> _OriginalRecords(RecPtr).Date3 Then
                theRecChanged = True
                Return theRecChanged
            End If
        Catch ex As Exception
            'ignore error
        End Try

        Return theRecChanged

    End Function

    ''' <summary>
    ''' Writes pending edits in three passes over _CurrentRecords and returns False at the first
    ''' failed request, with _DBError set and later rows unsent; rows already written stay written.
    ''' Returns True when nothing is loaded.
    ''' </summary>
    Friend Function SaveData() As Boolean

        If IsNothing(_CurrentRecords) Then Return True
        ' Pass 1 removes the server rows of districts flagged by DeleteDistrict; the row then
        ' counts as absent, so a later AddDistrict and save adds it again.
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).NeedsDeleted Then
                If DeleteRecord(RecPtr) = False Then Return False
                _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.NoRecord
                _CurrentRecords(RecPtr).NeedsDeleted = False
            End If
        Next
        ' Pass 2 updates only rows that exist on the server, are still in use and differ from the
        ' snapshot, so unchanged rows send no request.
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.RecordExisted AndAlso _
                  _CurrentRecords(RecPtr).DistUsed Then
                If RecordHasBeenChanged(RecPtr) Then
                    If UpdateRecord(RecPtr) = False Then Return False
                    _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.RecordExisted
                    _CurrentRecords(RecPtr).NeedsDeleted = False
                End If
            End If
        Next
        ' Pass 3 adds in-use rows with no server row yet, such as those switched on by AddDistrict
        ' or InitializeAllRecords; each success marks the row existing so a second SaveData does
        ' not add it again.
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.NoRecord AndAlso _
                          _CurrentRecords(RecPtr).DistUsed Then
                If AddRecord(RecPtr) = False Then Return False
                _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.RecordExisted
                _CurrentRecords(RecPtr).NeedsDeleted = False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Checks every in-use district and returns the message for the first problem found, or "" when
    ''' all pass or nothing is loaded; unused districts are not checked.
    ''' </summary>
    Friend Function ValidData() As String

        Dim theReturnString As String = ""

        If IsNothing(_CurrentRecords) Then Return theReturnString

        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).DistUsed Then
                ' A non-blank pay name needs a real date; ZERO_DATE is what blank and cleared
                ' dates hold, so it counts as missing.
                If _CurrentRecords(RecPtr).PayName1.Trim <> "" Then
                    If _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE Then
                        theReturnString = "District " & _CurrentRecords(RecPtr).District & " does not have valid date for pay name 1."
                        Return theReturnString
                    End If
                End If
                If _CurrentRecords(RecPtr).PayName2.Trim <> "" Then
                    If _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE Then
                        theReturnString = "District " & _CurrentRecords(RecPtr).District & " does not have valid date for pay name 2."
                        Return theReturnString
                    End If
                End If
                If _CurrentRecords(RecPtr).PayName3.Trim <> "" Then
                    If _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE Then
                        theReturnString = "District " & _CurrentRecords(RecPtr).District & " does not have valid date for pay name 3."
                        Return theReturnString
                    End If
                End If
                ' Two columns clash only when both name and date match exactly: names "ABC" in
                ' columns 1 and 2 with equal dates give the duplicate message, while the same name
                ' on different dates passes. Only the first name of each pair is tested for blank,
                ' because an equal second name is then non-blank too.
                If _CurrentRecords(RecPtr).PayName1.Trim <> "" AndAlso _
                   _CurrentRecords(RecPtr).PayName1 = _CurrentRecords(RecPtr).PayName2 AndAlso _
                   _CurrentRecords(RecPtr).Date1 = _CurrentRecords(RecPtr).Date2 Then
                    theReturnString = "District " & _CurrentRecords(RecPtr).District & " duplicate entries found."
                    Return theReturnString
                End If

                If _CurrentRecords(RecPtr).PayName1.Trim <> "" AndAlso _
                   _CurrentRecords(RecPtr).PayName1 = _CurrentRecords(RecPtr).PayName3 AndAlso _
                   _CurrentRecords(RecPtr).Date1 = _CurrentRecords(RecPtr).Date3 Then
                    theReturnString = "District " & _CurrentRecords(RecPtr).District & " duplicate entries found."
                    Return theReturnString
                End If

                If _CurrentRecords(RecPtr).PayName2.Trim <> "" AndAlso _
                   _CurrentRecords(RecPtr).PayName2 = _CurrentRecords(RecPtr).PayName3 AndAlso _
                   _CurrentRecords(RecPtr).Date2 = _CurrentRecords(RecPtr).Date3 Then
                    theReturnString = "District " & _CurrentRecords(RecPtr).District & " duplicate entries found."
                    Return theReturnString
                End If

            End If
        Next

        Return theReturnString

    End Function

    ''' <summary>
    ''' Copies entered values for one district into its row; only the first row with that exact
    ''' district string changes, and an unknown district changes nothing. A blank name stores six
    ''' spaces, the width AddRecord pads names to, and ZERO_DATE whatever date was passed, so no
    ''' date is kept without a name.
    ''' </summary>
    Friend Sub MoveValuesToRecord(ByVal District As String, _
                                  ByVal Name1 As String, ByVal Date1 As Date, _
                                  ByVal Name2 As String, ByVal Date2 As Date, _
                                  ByVal Name3 As String, ByVal Date3 As Date)

        If IsNothing(_CurrentRecords) Then Exit Sub
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If District = _CurrentRecords(RecPtr).District Then
                If Name1.Trim <> "" Then
                    _CurrentRecords(RecPtr).PayName1 = Name1
                    _CurrentRecords(RecPtr).Date1 = Date1
                Else
                    _CurrentRecords(RecPtr).PayName1 = Space(6)
                    _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                End If
                If Name2.Trim <> "" Then
                    _CurrentRecords(RecPtr).PayName2 = Name2
                    _CurrentRecords(RecPtr).Date2 = Date2
                Else
                    _CurrentRecords(RecPtr).PayName2 = Space(6)
                    _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                End If
                If Name3.Trim <> "" Then
                    _CurrentRecords(RecPtr).PayName3 = Name3
                    _CurrentRecords(RecPtr).Date3 = Date3
                Else
                    _CurrentRecords(RecPtr).PayName3 = Space(6)
                    _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                End If
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Puts one name and date into the given column of every row, used or not; a Column other than
    ''' 1, 2 or 3 changes nothing. Unlike MoveValuesToRecord, a blank name is stored as given along
    ''' with its date.
    ''' </summary>
    Friend Sub SetDefaults(ByVal Column As Integer, _
                           ByVal PayName As String, ByVal PayDate As Date)

        If IsNothing(_CurrentRecords) Then Exit Sub
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If Column = 1 Then
                _CurrentRecords(RecPtr).PayName1 = PayName
                _CurrentRecords(RecPtr).Date1 = PayDate
            End If
            If Column = 2 Then
                _CurrentRecords(RecPtr).PayName2 = PayName
                _CurrentRecords(RecPtr).Date2 = PayDate
            End If
            If Column = 3 Then
                _CurrentRecords(RecPtr).PayName3 = PayName
                _CurrentRecords(RecPtr).Date3 = PayDate
            End If
        Next

    End Sub

    ''' <summary>
    ''' Empties one column in every row, names to "" and dates to ZERO_DATE; a Column outside 1 to 3
    ''' does nothing.
    ''' </summary>
    Friend Sub ClearColumn(ByVal Column As Integer)

        If IsNothing(_CurrentRecords) Then Exit Sub
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If Column = 1 Then
                _CurrentRecords(RecPtr).PayName1 = ""
                _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
            End If
            If Column = 2 Then
                _CurrentRecords(RecPtr).PayName2 = ""
                _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
            End If
            If Column = 3 Then
                _CurrentRecords(RecPtr).PayName3 = ""
                _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
            End If
        Next

    End Sub
    ''' <summary>
    ''' Switches a district on with three blank columns and cancels a pending delete; Mode is kept,
    ''' so a district whose server row existed goes through the update pass and a new one through
    ''' the add pass. Every row with that district string is changed.
    ''' </summary>
    Friend Sub AddDistrict(ByVal District As String)

        If IsNothing(_CurrentRecords) Then Exit Sub
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).District = District Then
                _CurrentRecords(RecPtr).PayName1 = ""
                _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName2 = ""
                _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName3 = ""
                _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).DistUsed = True
                _CurrentRecords(RecPtr).NeedsDeleted = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Switches a district off and blanks its columns; a delete is queued only when the server
    ''' holds a row, since a district added in this session and never saved has nothing to remove.
    ''' </summary>
    Friend Sub DeleteDistrict(ByVal District As String)

        If IsNothing(_CurrentRecords) Then Exit Sub
        For RecPtr As Integer = 0 To UBound(_CurrentRecords)
            If _CurrentRecords(RecPtr).District = District Then
                _CurrentRecords(RecPtr).PayName1 = ""
                _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName2 = ""
                _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName3 = ""
                _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).DistUsed = False
                If _CurrentRecords(RecPtr).Mode = PCUPDT.RecordMode.RecordExisted Then
                    _CurrentRecords(RecPtr).NeedsDeleted = True
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Switches every district on with blank columns; Mode and NeedsDeleted are untouched, so
    ''' SaveData still runs pending deletes first, then updates existing rows and adds the rest.
    ''' Exceptions are swallowed and the result is always "".
    ''' </summary>
    Friend Function InitializeAllRecords() As String

        If IsNothing(_CurrentRecords) Then Return ""

        Try
            For RecPtr As Integer = 0 To UBound(_CurrentRecords)
                _CurrentRecords(RecPtr).PayName1 = ""
                _CurrentRecords(RecPtr).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName2 = ""
                _CurrentRecords(RecPtr).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).PayName3 = ""
                _CurrentRecords(RecPtr).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                _CurrentRecords(RecPtr).DistUsed = True
            Next
        Catch ex As Exception
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' The result of GetPayNames is discarded, so this returns True even when no names arrived;
    ''' callers should check PayNames for Nothing.
    ''' </summary>
    Friend Function GetPayNameRecords(ByVal FiscalYear As String) As Boolean

        GetPayNames(FiscalYear)

        Return True

    End Function

    ''' <summary>
    ''' Fetches all program-option rows, then makes one row per district and fills it from that
    ''' district's PCTL option row for FiscalYear. Returns False straight away if the fetch stored
    ''' nothing, leaving _CurrentRecords Nothing, and otherwise True only when at least one district
    ''' other than "00" was added.
    ''' </summary>
    Friend Function GetProgramOptionRecords(ByVal _DistrictsDictionary As Dictionary(Of String, TELTANORSystem.TELTANORNetBase.IMasterfileRetriever), ByVal FiscalYear As String) As Boolean

        Dim theReturnValue As Boolean = False
        Dim theDistrictNumber As String
        Dim theDistrictName As String

        ' Cleared first so a failed fetch leaves no rows from an earlier load.
        _CurrentRecords = Nothing
        Dim PTR As Integer = -1
        If GetProgramOption() = False Then Return theReturnValue

        ' The parameter hides the field of the same name, so districts come from the caller's
        ' dictionary; each value must be a PERPAY.DISTRICT or the CType throws.
        For Each kvp As KeyValuePair(Of String, TELTANORSystem.TELTANORNetBase.IMasterfileRetriever) In _DistrictsDictionary
            theDistrictNumber = CType(kvp.Value, TELTANORSystem.Databases.PERPAY.DISTRICT).No
            ' District "00" never gets a row; for districts "00", "01" and "02" the array holds
            ' "01" at index 0 and "02" at index 1.
            If theDistrictNumber = "00" Then Continue For
            theDistrictName = CType(kvp.Value, TELTANORSystem.Databases.PERPAY.DISTRICT).Name

            PTR += 1
            ReDim Preserve _CurrentRecords(PTR)
            theReturnValue = True
            _CurrentRecords(PTR).District = theDistrictNumber
            _CurrentRecords(PTR).Year = FiscalYear
            _CurrentRecords(PTR).Name = theDistrictName
            ' Defaults for a district without an option row: unused and absent from the server.
            _CurrentRecords(PTR).DistUsed = False
            _CurrentRecords(PTR).Mode = PCUPDT.RecordMode.NoRecord
            _CurrentRecords(PTR).NeedsDeleted = False
            ' _ProgOptRecords is filled here, because GetProgramOption returns True only after
            ' storing at least one row.
            For ProgRec As Integer = 0 To UBound(_ProgOptRecords)
                ' A row matches when DiNo equals the district and ProgName is the two-character
                ' fiscal year followed by "PCTL", so FiscalYear "YY" needs ProgName "YYPCTL"; only
                ' the first match is used.
                If _ProgOptRecords(ProgRec).DiNo = theDistrictNumber And
                   Mid(_ProgOptRecords(ProgRec).ProgName, 1, 2) = FiscalYear And
                   Mid(_ProgOptRecords(ProgRec).ProgName, 3, 4) = "PCTL" Then
                    _CurrentRecords(PTR).DistUsed = True
                    _CurrentRecords(PTR).Mode = PCUPDT.RecordMode.RecordExisted
                    Try
                        ' ParmData holds three name and date slots: names in chars 1-6, 15-20 and
                        ' 29-34, dates in 7-14, 21-28 and 35-42. Mid returns a shorter or empty
                        ' string when ParmData is short, giving a short name or ZERO_DATE rather
                        ' than an error.
                        _CurrentRecords(PTR).PayName1 = Mid(_ProgOptRecords(ProgRec).ParmData, 1, 6)
                    Catch ex As Exception
                        _CurrentRecords(PTR).PayName1 = ""
                    End Try
                    Try
                        _CurrentRecords(PTR).Date1 = getDateFromMMDDCCYYString(Mid(_ProgOptRecords(ProgRec).ParmData, 7, 8))
                    Catch ex As Exception
                        _CurrentRecords(PTR).Date1 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                    End Try
                    Try
                        _CurrentRecords(PTR).PayName2 = Mid(_ProgOptRecords(ProgRec).ParmData, 15, 6)
                    Catch ex As Exception
                        _CurrentRecords(PTR).PayName2 = ""
                    End Try
                    Try
                        _CurrentRecords(PTR).Date2 = getDateFromMMDDCCYYString(Mid(_ProgOptRecords(ProgRec).ParmData, 21, 8))
                    Catch ex As Exception
                        _CurrentRecords(PTR).Date2 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                    End Try
                    Try
                        _CurrentRecords(PTR).PayName3 = Mid(_ProgOptRecords(ProgRec).ParmData, 29, 6)
                    Catch ex As Exception
                        _CurrentRecords(PTR).PayName3 = ""
                    End Try
                    Try
                        _CurrentRecords(PTR).Date3 = getDateFromMMDDCCYYString(Mid(_ProgOptRecords(ProgRec).ParmData, 35, 8))
                    Catch ex As Exception
                        _CurrentRecords(PTR).Date3 = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE
                    End Try

                    Exit For
                End If
            Next
        Next

        Try
            ' PCUPDTRecord is a structure, so Array.Copy copies each row's values and later edits
            ' to _CurrentRecords leave the snapshot unchanged. With no districts added,
            ' _CurrentRecords is Nothing, Length throws, and the previous snapshot stays.
            ReDim _OriginalRecords(_CurrentRecords.Length - 1)
            Array.Copy(_CurrentRecords, _OriginalRecords, _CurrentRecords.Length)
        Catch ex As Exception
        End Try

        Return theReturnValue

    End Function

    ''' <summary>
    ''' Sends one add request built from the row at RecPointer and waits; returns True only when the
    ''' server answers status "03".
    ''' </summary>
    Private Function AddRecord(ByVal RecPointer As Integer) As Boolean

        ' Writes turn caching off and leave status display on, unlike the two reads, and answer
        ' through NotifyProcessCommand.
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = False

        _booDBSuccess = False

        Dim theCommand As String = ""

        Try
            ' The command opens with a 29-character key: district padded to three digits in chars
            ' 1-3, year padded to two in 4-5, "PCTL" in 6-9, then spaces; district "5" and year
            ' "7" give "00507PCTL" plus 20 spaces. The PROG_OPTION record text follows.
            theCommand = theCommand.PadRight(29, Chr(32))
            Mid(theCommand, 1, 3) = _CurrentRecords(RecPointer).District.PadLeft(3, "0"c)
            Mid(theCommand, 4, 2) = _CurrentRecords(RecPointer).Year.PadLeft(2, "0"c)
            Mid(theCommand, 6, 4) = "PCTL"

            Dim thePROG_OPTIONRecord As New TELTANORSystem.Databases.PERPAY.PROG_OPTION("dummy")
            thePROG_OPTIONRecord.DiNo = _CurrentRecords(RecPointer).District
            thePROG_OPTIONRecord.ProgName = _CurrentRecords(RecPointer).Year.PadLeft(2, "0"c) & "PCTL"
            thePROG_OPTIONRecord.ParmData = ""
            ' ParmData is rebuilt in the slot order GetProgramOptionRecords reads: each name
            ' padded to six, then its date from getMMDDYYYYDateFromDate.
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName1.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date1)
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName2.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date2)
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName3.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date3)

            theCommand &= thePROG_OPTIONRecord.AsString(EntryPoint._MySocketProxy.ServerDataType)

        Catch ex As Exception
        End Try

        ' Handlers are attached before sending so an early reply is not missed;
        ' remDatabaseEventHandles detaches them after a final status or a timeout.
        AddHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessAddRecordReturn)
        AddHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)

        _MySocket = EntryPoint._MySocketProxy
        _MySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("HRE", "HRUTL", "GENERAL")
        ' Command code "05" is the one ProcessAddRecordReturn checks, which keeps it from acting
        ' on replies to other requests.
        Dim theCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(_MySocket.TaskInfo, "05", "01", "00", "Y", theCommand)
        ' Set before SendCommand so the wait loop cannot see a stale False.
        EntryPoint._IsProcessing = True
        With _MySocket
            .CommandInfo = theCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        ' Blocks the caller while Application.DoEvents keeps window messages flowing; it ends only
        ' when the reply handler or HandleTimeout sets the flag to False.
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        Return _booDBSuccess

    End Function

    ''' <summary>
    ''' Statuses "01" and "02" keep the wait going, "03" marks success, and "04" or any other status
    ''' stores strInfo as the error. Events with other command or option codes are ignored and leave
    ''' the wait running.
    ''' </summary>
    Private Sub ProcessAddRecordReturn(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "05" And MH.strOption = "01" Then
            Select Case MH.strStatus
                Case "01"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "02"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "03"
                    ' Handlers are detached before the flag is cleared so no later event re-enters
                    ' this method once the wait ends.
                    remDatabaseEventHandles()
                    _booDBSuccess = True
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case "04"
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case Else
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Same request shape as AddRecord with command code "04", answered by
    ''' ProcessUpdateRecordReturn; the whole ParmData is rebuilt and sent, not just the changed
    ''' columns.
    ''' </summary>
    Private Function UpdateRecord(ByVal RecPointer As Integer) As Boolean

        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = False

        _booDBSuccess = False

        Dim theCommand As String = ""

        Try
            theCommand = theCommand.PadRight(29, Chr(32))
            Mid(theCommand, 1, 3) = _CurrentRecords(RecPointer).District.PadLeft(3, "0"c)
            Mid(theCommand, 4, 2) = _CurrentRecords(RecPointer).Year.PadLeft(2, "0"c)
            Mid(theCommand, 6, 4) = "PCTL"

            Dim thePROG_OPTIONRecord As New TELTANORSystem.Databases.PERPAY.PROG_OPTION("dummy")
            thePROG_OPTIONRecord.DiNo = _CurrentRecords(RecPointer).District
            thePROG_OPTIONRecord.ProgName = _CurrentRecords(RecPointer).Year.PadLeft(2, "0"c) & "PCTL"
            thePROG_OPTIONRecord.ParmData = ""
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName1.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date1)
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName2.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date2)
            thePROG_OPTIONRecord.ParmData &= _CurrentRecords(RecPointer).PayName3.PadRight(6, " "c)
            thePROG_OPTIONRecord.ParmData &= getMMDDYYYYDateFromDate(_CurrentRecords(RecPointer).Date3)

            theCommand &= thePROG_OPTIONRecord.AsString(EntryPoint._MySocketProxy.ServerDataType)

        Catch ex As Exception
        End Try

        AddHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessUpdateRecordReturn)
        AddHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)

        _MySocket = EntryPoint._MySocketProxy
        _MySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("HRE", "HRUTL", "GENERAL")
        Dim theCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(_MySocket.TaskInfo, "04", "01", "00", "Y", theCommand)
        EntryPoint._IsProcessing = True
        With _MySocket
            .CommandInfo = theCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        Return _booDBSuccess

    End Function

    ''' <summary>
    ''' Same status handling as ProcessAddRecordReturn, filtered on command "04".
    ''' </summary>
    Private Sub ProcessUpdateRecordReturn(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "04" And MH.strOption = "01" Then
            Select Case MH.strStatus
                Case "01"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "02"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "03"
                    remDatabaseEventHandles()
                    _booDBSuccess = True
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case "04"
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case Else
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
            End Select

        End If

    End Sub

    ''' <summary>
    ''' A delete needs only the key: a 20-character command with district in chars 1-3, year in 4-5
    ''' and "PCTL" in 6-9, no record text, sent as command "06".
    ''' </summary>
    Private Function DeleteRecord(ByVal RecPointer As Integer) As Boolean

        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = False

        _booDBSuccess = False

        Dim theCommand As String = ""

        Try
            theCommand = theCommand.PadRight(20, Chr(32))
            Mid(theCommand, 1, 3) = _CurrentRecords(RecPointer).District.PadLeft(3, "0"c)
            Mid(theCommand, 4, 2) = _CurrentRecords(RecPointer).Year.PadLeft(2, "0"c)
            Mid(theCommand, 6, 4) = "PCTL"

        Catch ex As Exception
        End Try

        AddHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessDeleteRecordReturn)
        AddHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)

        _MySocket = EntryPoint._MySocketProxy
        _MySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("HRE", "HRUTL", "GENERAL")
        Dim theCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(_MySocket.TaskInfo, "06", "01", "00", "Y", theCommand)
        EntryPoint._IsProcessing = True
        With _MySocket
            .CommandInfo = theCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        Return _booDBSuccess

    End Function

    ''' <summary>
    ''' Same status handling as the other write handlers, filtered on command "06".
    ''' </summary>
    Private Sub ProcessDeleteRecordReturn(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "06" And MH.strOption = "01" Then
            Select Case MH.strStatus
                Case "01"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "02"
                    EntryPoint._IsProcessing = True
                    Exit Sub
                Case "03"
                    remDatabaseEventHandles()
                    _booDBSuccess = True
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case "04"
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
                Case Else
                    _booDBSuccess = False
                    _DBError = strInfo
                    remDatabaseEventHandles()
                    EntryPoint._IsProcessing = False
                    Exit Sub
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Requests the fiscal year's pay names with caching on and status display off; the reply
    ''' arrives as cached records through NotifyReceiveComplete. Returns False on a timeout or an
    ''' empty reply.
    ''' </summary>
    Private Function GetPayNames(ByVal FiscalYear As String) As Boolean

        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = True

        _booGotRecord = False
        _PayNames = Nothing
        _NumOfRecsReturned = -1

        Dim theCommand As String = ""

        Try
            ' The command is only the fiscal year padded left to two characters, so "7" becomes
            ' "07"; the Mid assignment writes at most two characters, so a longer value keeps just
            ' its first two.
            theCommand = theCommand.PadRight(2, Chr(32))
            Mid(theCommand, 1, 2) = FiscalYear.PadLeft(2, "0"c)

        Catch ex As Exception
        End Try

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, New MySocketCallBack.NotifyReceiveCompleteEventHandler(AddressOf ProcessGetPayNamesReturn)
        AddHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)

        _MySocket = EntryPoint._MySocketProxy
        ' Pay names come from the "HRXSUB" task, while option reads and all writes use "HRUTL".
        _MySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("HRE", "HRXSUB", "GENERAL")
        Dim theCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(_MySocket.TaskInfo, "12", "01", "00", "N", theCommand)
        EntryPoint._IsProcessing = True
        With _MySocket
            .CommandInfo = theCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        Return _booGotRecord

    End Function

    ''' <summary>
    ''' Each reply row gives a two-character year in chars 1-2 and a six-character name in chars
    ''' 3-8. A status other than "03", or an exception while filling, still ends the wait.
    ''' </summary>
    Private Sub ProcessGetPayNamesReturn(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "12" And MH.strOption = "01" Then
            remDatabaseEventHandles()
            ' A Nothing first entry means the reply held no rows; the wait ends with _PayNames
            ' still Nothing.
            Dim theRecords() As String = EntryPoint._SCB.Records
            If theRecords(LBound(theRecords)) Is Nothing Then
                '[There are no records to process]
                EntryPoint._IsProcessing = False
                Exit Sub
            End If
            ' SplitRecords gets the cached data and the record size from the header.
            Dim theRecordsSorted() As String = SplitRecords(theRecords, CInt(MH.strRec_Size))

            Try
                Select Case MH.strStatus
                    Case "03"
                        ' Sized to the row count, and _NumOfRecsReturned starts at -1, so rows
                        ' land from index 0 with no gaps.
                        ReDim _PayNames(UBound(theRecordsSorted))
                        For PTR As Integer = 0 To UBound(theRecordsSorted)
                            _booGotRecord = True
                            _NumOfRecsReturned += 1
                            _PayNames(_NumOfRecsReturned).Year = Mid(theRecordsSorted(PTR), 1, 2)
                            _PayNames(_NumOfRecsReturned).Name = Mid(theRecordsSorted(PTR), 3, 6)
                        Next
                    Case "04"
                    Case "05"
                End Select
            Catch ex As Exception
            End Try
            EntryPoint._IsProcessing = False
        End If

    End Sub

    ''' <summary>
    ''' Requests program-option rows with a fixed command and the same caching as GetPayNames;
    ''' _ProgOptRecords is cleared first so a failed call leaves nothing stale.
    ''' </summary>
    Private Function GetProgramOption() As Boolean

        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = True

        _booGotRecord = False
        _ProgOptRecords = Nothing
        _NumOfRecsReturned = -1

        Dim theCommand As String = ""

        Try
            theCommand = "000      A                    "

        Catch ex As Exception
        End Try

        AddHandler EntryPoint._SCB.NotifyReceiveComplete, New MySocketCallBack.NotifyReceiveCompleteEventHandler(AddressOf ProcessProgramOptionReturn)
        AddHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)

        _MySocket = EntryPoint._MySocketProxy
        _MySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("HRE", "HRUTL", "GENERAL")
        Dim theCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(_MySocket.TaskInfo, "03", "01", "00", "N", theCommand)
        EntryPoint._IsProcessing = True
        With _MySocket
            .CommandInfo = theCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        Return _booGotRecord

    End Function

    ''' <summary>
    ''' Same empty-reply and status rules as ProcessGetPayNamesReturn, but each row becomes a
    ''' PROG_OPTION.
    ''' </summary>
    Private Sub ProcessProgramOptionReturn(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "03" And MH.strOption = "01" Then
            remDatabaseEventHandles()
            Dim theRecords() As String = EntryPoint._SCB.Records
            If theRecords(LBound(theRecords)) Is Nothing Then
                '[There are no records to process]
                EntryPoint._IsProcessing = False
                Exit Sub
            End If
            Dim theRecordsSorted() As String = SplitRecords(theRecords, CInt(MH.strRec_Size))

            Try
                Select Case MH.strStatus
                    Case "03"
                        ' Only the first GetSize characters of each row, a size that depends on
                        ' the server data type, are given to FromString.
                        Dim theDataSize As Integer = TELTANORSystem.Databases.PERPAY.PROG_OPTION.GetSize(EntryPoint._MySocketProxy.ServerDataType)
                        ReDim _ProgOptRecords(UBound(theRecordsSorted))
                        For PTR As Integer = 0 To UBound(theRecordsSorted)
                            _booGotRecord = True
                            _NumOfRecsReturned += 1
                            Dim DBRecord As New TELTANORSystem.Databases.PERPAY.PROG_OPTION()
                            DBRecord = DBRecord.FromString(Mid(theRecordsSorted(PTR), 1, theDataSize), EntryPoint._MySocketProxy.ServerDataType)
                            _ProgOptRecords(_NumOfRecsReturned) = DBRecord
                        Next
                    Case "04"
                    Case "05"
                End Select
            Catch ex As Exception
            End Try
            EntryPoint._IsProcessing = False
        End If

    End Sub

    ''' <summary>
    ''' Detaches all handlers and ends the wait without touching the result flags, so the waiting
    ''' method returns False. A failed CloseProgress is ignored when no progress window is open.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)

        remDatabaseEventHandles()
        EntryPoint._IsProcessing = False
        Try
            TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
        Catch ex As Exception
            'don't worry if there is not a progress open
        End Try

    End Sub

    ''' <summary>
    ''' Detaches every handler the class can attach, whichever request is active, so one routine
    ''' cleans up after all six requests. RemoveHandler with a new delegate works because delegates
    ''' to the same method on the same instance compare equal; each removal has its own Try so one
    ''' failure does not skip the rest.
    ''' </summary>
    Private Sub remDatabaseEventHandles()

        Try
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, New MySocketCallBack.NotifyReceiveCompleteEventHandler(AddressOf ProcessProgramOptionReturn)
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, New MySocketCallBack.NotifyReceiveCompleteEventHandler(AddressOf ProcessGetPayNamesReturn)
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessDeleteRecordReturn)
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessUpdateRecordReturn)
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, New MySocketCallBack.NotifyProcessCommandEventHandler(AddressOf ProcessAddRecordReturn)
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, New MySocketCallBack.NotifyServerTimeoutEventHandler(AddressOf HandleTimeout)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' One row per district. DistUsed says whether the district should keep a PCTL row after
    ''' saving, Mode whether the server held one at the last load or save, and NeedsDeleted that
    ''' SaveData must remove it; columns 1 to 3 pair each pay name with its date.
    ''' </summary>
    Friend Structure PCUPDTRecord
        Public District As String
        Public Year As String
        Public Name As String
        Public DistUsed As Boolean
        Public PayName1 As String
        Public Date1 As Date
        Public PayName2 As String
        Public Date2 As Date
        Public PayName3 As String
        Public Date3 As Date
        Public Mode As RecordMode
        Public NeedsDeleted As Boolean
    End Structure

    ''' <summary>
    ''' One entry from the pay-name reply: a two-character year and a six-character name.
    ''' </summary>
    Friend Structure PayName
        Public Year As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' NoRecord means no server row for the district is known, RecordExisted that one was loaded or
    ''' saved.
    ''' </summary>
    Friend Enum RecordMode
        NoRecord = 1
        RecordExisted = 2
    End Enum

End Class
