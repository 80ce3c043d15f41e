' Shows, for one district, which bonus codes exist in a "from" fiscal year and a "to" fiscal year,
' and whether each code's stored settings match between the two. Load first fetches business
' rules, then builds a string-typed DataTable and requests the bonus codes; the reply handler
' decodes each fixed-width record into a table row, and LoadData folds those rows into one grid
' line per code. Both server requests follow the same steps: wait on the global
' EntryPoint._IsProcessing flag, attach handlers to the shared EntryPoint._SCB callback object,
' send, then pump messages until a reply handler or HandleTimeout clears the flag. Results travel
' back to the callers through _DBErrorMessage and _DBErrorSuccess.
Imports System.ComponentModel
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.Databases
Imports TELTANORSystem.GUI.Controls

''' <summary>
''' The form takes its district, year range and overlap choice only through the constructor. No
''' server call happens until the Load event, which runs the business-rule request, the bonus-code
''' request and the grid fill one after another on the UI thread.
''' </summary>
Public Class frmPBCOPYDetail

    ''' <summary>
    ''' Status strip helper bound to this form. It is created in Load only after the settings and
    ''' caption are in place, so nothing may use it from the constructor.
    ''' </summary>
    Private _SSManager As TELTANORStatusStripManager

    Private _InitialLoad As Boolean = False

    ''' <summary>
    ''' Title passed in by the caller. It becomes part of the window caption, is the title of every
    ''' message box this form shows, and is handed on to the detail dialog.
    ''' </summary>
    Private _ScreenTitle As String = ""
    ''' <summary>
    ''' District key for this comparison. It is sent to the server padded with zeros to three
    ''' characters, and it is used to look up the group box caption; the window caption uses the
    ''' user's own district instead.
    ''' </summary>
    Private _District As String = ""
    ''' <summary>
    ''' The from and to years are kept as text. LoadData decides which year a row belongs to by
    ''' comparing the row's trimmed Year value with these strings exactly, and the grid headers show
    ''' them after "FY ".
    ''' </summary>
    Private _FromFY As String = ""
    Private _ToFY As String = ""
    ''' <summary>
    ''' Sent to the server as a single Y or N character in the request buffer; nothing else on this
    ''' form reads it.
    ''' </summary>
    Private _Overlap As Boolean = False
    ''' <summary>
    ''' Holds one row per bonus code record returned for either year. The reply handler writes it,
    ''' LoadData reads it to build the grid, and the lookup handlers pass the same table object to
    ''' the detail dialog. SetupDataSetForItemRecords replaces this first empty instance before any
    ''' rows are added.
    ''' </summary>
    Private _BonusCode_DataTable As New DataTable

    ''' <summary>
    ''' Refers to the application-wide socket proxy from EntryPoint. Each request overwrites its
    ''' TaskInfo and CommandInfo before sending, so a request must not start while another one is
    ''' using it; the wait on _IsProcessing enforces this.
    ''' </summary>
    Private _MySocket As TELTANORSocketProxy

    ''' <summary>
    ''' Shared between the two request functions and their reply handlers. Each request resets both
    ''' fields, the handler or HandleTimeout fills them, and the request function reads
    ''' _DBErrorSuccess back after its wait loop ends.
    ''' </summary>
    Private _DBErrorMessage As String = ""
    Private _DBErrorSuccess As Boolean = True

    ''' <summary>
    ''' Index of the last filled slot in _BusinessRules, not a count; -1 means none. It is reset to
    ''' -1 at the start of each successful business-rule reply.
    ''' </summary>
    Private _NumOfRecsReturned As Integer = -1

    ''' <summary>
    ''' Grown one slot at a time by ProcessCallForBusinessRules and searched linearly by
    ''' GetBusinessRule. It stays Nothing if the business-rule request returns no records, and then
    ''' every type lookup returns Nothing.
    ''' </summary>
    Private _BusinessRules() As BusinessRules

    ''' <summary>
    ''' The two year-presence columns and the Lookup column are image columns. They are created
    ''' here, added by FormatMainGrid, and filled by LoadData with icons rather than text.
    ''' </summary>
    Private _FYFromCol As New DataGridViewImageColumn
    Private _FYToCol As New DataGridViewImageColumn
    Private _LookupCol As New DataGridViewImageColumn

    ''' <summary>
    ''' Grid column positions. They equal the order in which FormatMainGrid adds columns (FromYear,
    ''' ToYear, Comparison, Lookup, Code, Name, Type, DP, Rule, BonusClass, Prorate, UseFTE).
    ''' Adding, removing or moving a column there means renumbering these.
    ''' </summary>
    Const CFYFrom As Integer = 0
    Const CFYTo As Integer = 1
    Const CComparison As Integer = 2
    Const CLookup As Integer = 3
    Const CCode As Integer = 4
    Const CName As Integer = 5
    Const CType1 As Integer = 6
    Const CDP As Integer = 7
    Const CRule As Integer = 8
    Const CBonusClass As Integer = 9
    Const CProrate As Integer = 10
    Const CUseFTE As Integer = 11

    ''' <summary>
    ''' The ByRef arguments are only read. Their values are copied into fields, so later changes by
    ''' the caller do not reach the form, and the form never writes back to the caller's variables.
    ''' </summary>
    Public Sub New( _
                    ByVal pFormName As String, _
                    ByRef pDistrict As String, _
                    ByRef pFromFY As String, _
                    ByRef pToFY As String, _
                    ByRef pOverlap As Boolean _
                    )

        InitializeComponent()

        _ScreenTitle = pFormName
        _District = pDistrict
        _FromFY = pFromFY
        _ToFY = pToFY
        _Overlap = pOverlap

        ' Uses the name of the district being compared for the group box title. This runs in the
        ' constructor, so the name is in place before Load starts.
        grpGrid.Text = EntryPoint._DistrictRecord.Item(_District)

    End Sub

    ''' <summary>
    ''' Any key press or click on the form itself clears the status text by passing an empty message
    ''' to SetFormDisplayStatus.
    ''' </summary>
    Private Sub frmPBCOPYDetail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        SetFormDisplayStatus(Me, "")
    End Sub

    Private Sub frmPBCOPYDetail_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        SetFormDisplayStatus(Me, "")
    End Sub

    ''' <summary>
    ''' The order here matters. Business rules are fetched before the bonus codes because the
    ''' bonus-code reply handler looks up each record's type among them. The grid columns must exist
    ''' before LoadData writes cells by index. The DataTable must have its columns before the reply
    ''' handler adds rows.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The return value is not checked. If no rules arrive, GetBusinessRule returns Nothing for
        ' every record, and those rows then carry no Type text and no Level, Amount or Bonus
        ' values.
        CallForBusinessRules()

        '*** Give the form an icont
        SetupIcons()

        '*** Get Form Load Values from Registry - if they exist
        LoadSettings()

        '*** Set Form Caption
        setupFormCaption()

        '*** Initiate the Status Strip Manager
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.BROWSE, TELTANOREnumerations.DATA_FORM_MODE.BROWSE_MODE)

        '*** Initiate the grid settings
        grdMain.FileSaveLocation = TELTANORPathDataQCCUser & "\temp\"

        '*** Set up the Main Grid
        FormatMainGrid()

        '*** Setup Dataset for item records
        SetupDataSetForItemRecords()

        '*** Now Load the data
        _InitialLoad = True
        ' LoadData blocks inside GetBonusCodeInfo, pumping messages, until the server answers or
        ' the request times out. Load therefore does not return until the grid has been filled or
        ' the request has failed.
        LoadData()
        _InitialLoad = False

    End Sub


    ''' <summary>
    ''' Closing by any route, including the Return button and menu item, saves the window and grid
    ''' settings here.
    ''' </summary>
    Private Sub frmPBCOPYDetail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '*** Save vital form settings to registry
        SaveSettings()

    End Sub

    ''' <summary>
    ''' Enter on a cell in the Lookup column opens the detail dialog for that row's code; the mouse
    ''' handler below does the same for clicks.
    ''' </summary>
    Private Sub grdMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdMain.KeyDown

        ' The check compares grdMain.ColIndex with the Lookup column's Index, which equals CLookup
        ' as long as FormatMainGrid keeps its add order.
        If e.KeyValue = Keys.Enter AndAlso grdMain.ColIndex = grdMain.Columns.Item(CLookup).Index Then

            '*** View Data Element
            Try

                ' The wait cursor doubles as a busy flag. While any handler on this form has it
                ' set, a second trigger returns at once instead of starting another dialog or
                ' action.
                If Me.Cursor = Cursors.WaitCursor Then
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor

                ' The code is read from the Code column of the current row. LoadData filled that
                ' column from the from-year record when one exists, and from the to-year record
                ' otherwise.
                Dim HoldCode As String = grdMain.GetCellValue(CCode, grdMain.GetCurrentRow).ToString

                ' The dialog receives the whole table, with every year's rows, together with the
                ' chosen code, the district and both years.
                Dim frmVIEWDETAIL As New frmViewDataTable(_ScreenTitle, _District, _FromFY, _ToFY, _BonusCode_DataTable, HoldCode)
                frmVIEWDETAIL.ShowDialog(Me)
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here once the dialog returns.
                frmVIEWDETAIL.Dispose()

            Catch ex As Exception
                ' Any failure while reading the row or opening the dialog is reported under the
                ' form's title instead of propagating out of the event.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, _ScreenTitle)

            Finally

                ' Restoring the cursor in Finally also re-arms the busy check above, even when the
                ' dialog failed to open.
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the Enter-key path. The test uses the grid's current column after the click, not the
    ''' click coordinates passed in e.
    ''' </summary>
    Private Sub grdMain_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdMain.MouseClick

        If grdMain.ColIndex = grdMain.Columns.Item(CLookup).Index Then

            '*** View Data Element
            Try

                If Me.Cursor = Cursors.WaitCursor Then
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor

                Dim HoldCode As String = grdMain.GetCellValue(CCode, grdMain.GetCurrentRow).ToString

                Dim frmVIEWDETAIL As New frmViewDataTable(_ScreenTitle, _District, _FromFY, _ToFY, _BonusCode_DataTable, HoldCode)
                frmVIEWDETAIL.ShowDialog(Me)
                frmVIEWDETAIL.Dispose()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, _ScreenTitle)

            Finally

                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Shared by the toolbar button and the menu item. The busy check stops a close while another
    ''' action on the form is running.
    ''' </summary>
    Private Sub tsbReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReturnMain.Click, mnuReturnMain.Click

        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Close raises FormClosing, which saves settings before the form goes away. An
            ' exception from closing is swallowed, and the cursor is still reset.
            Me.Close()

        Catch ex As Exception

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' The toolbar button and the menu item share this handler. Output goes through the grid's own
    ''' OutputGrid, using the FileSaveLocation set during Load; any exception is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub mnuGridOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGridOutput.Click, mnuGridOutput.Click

        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            grdMain.OutputGrid()

        Catch ex As Exception

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Prints the whole form through TELTANORFormPrinter. As with grid output, errors are swallowed
    ''' and only the cursor is restored.
    ''' </summary>
    Private Sub tsbPrintScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintScreen.Click, mnuPrint.Click

        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            TELTANORFormPrinter.PrintForm(Me, True, True)

        Catch ex As Exception

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    '*** Procs

    Private Sub LoadData()

        ' Builds the grid in two stages. First it sends the district, years and overlap flag to
        ' the server, and the reply handler fills _BonusCode_DataTable. Then it walks the table
        ' once and produces one grid line per distinct code, showing whether the code has a
        ' from-year record, whether it has a to-year record, and whether the two records agree.
        ' Each table row is handled inside its own Try, so one bad row is skipped without stopping
        ' the others. The outer Try keeps any remaining failure from escaping Load.
        Try

            '*** Get the Bonus Codes
            '*** Setup Business Input Buffer
            Dim BusRecord As New BonusCodeInfoBuffer
            ' The buffer turns these four values into the fixed 32-character request text in its
            ' ToString.
            With BusRecord
                .District = _District
                .FromFY = _FromFY
                .ToFY = _ToFY
                .Overlapping = _Overlap
            End With

            '*** Get the Bonus Code Info
            If Not GetBonusCodeInfo(BusRecord) AndAlso _DBErrorMessage <> "" Then MsgBox(_DBErrorMessage, MsgBoxStyle.OkOnly, _ScreenTitle)

            '*** Clear grid
            grdMain.ClearGrid()

            '*** Populate the grid
            Dim HoldCodes As New List(Of String)
            ' By now the table holds whatever the reply handler added; if the request failed it is
            ' empty, and the grid stays blank after clearing. The message box above appears only
            ' when the request failed and left error text, so an empty reply with no text stays
            ' silent. RowCount is the index of the last grid line added; it starts at -1 because
            ' ClearGrid leaves no lines.
            Dim RowCount As Integer = -1
            ' Rows arrive in the order the reply handler added them. The first row seen for a code
            ' decides which year is taken from that row, and the view search below supplies the
            ' other year.
            For Each rowitem As DataRow In _BonusCode_DataTable.Rows
                Try

                    '*** Set up with the From Year
                    Dim HoldCode As String = ""
                    ' The code is trimmed so that padded values from fixed-width records still
                    ' compare equal in the duplicate check.
                    HoldCode = rowitem.Item("Code").ToString.Trim

                    '*** Do we need to process this code?
                    If HoldCodes.Contains(HoldCode) Then
                        ' Each code gets exactly one grid line. Later rows for a code already
                        ' shown are skipped, because the first row already looked up its partner.
                        ' HoldCodes is used only for membership, so inserting at the front rather
                        ' than appending does not change the result.
                        Continue For
                    Else
                        '*** Add it to the list of codes added to the grid
                        HoldCodes.Insert(0, HoldCode)
                    End If

                    '*** Check the year for this row
                    Dim HoldRowYear As String = rowitem.Item("Year").ToString.Trim

                    '*** Is this the From Year or To Year row or neither?
                    Dim FromYearFlag As Boolean = False
                    Dim FromYearRow As DataRow = Nothing
                    Dim ToYearFlag As Boolean = False
                    Dim ToYearRow As DataRow = Nothing
                    ' Only an exact match with _FromFY counts as the from year. Every other year,
                    ' including one outside the requested pair, is treated as the to year.
                    If HoldRowYear = _FromFY Then
                        FromYearFlag = True
                        FromYearRow = rowitem
                    Else
                        ToYearFlag = True
                        ToYearRow = rowitem
                    End If

                    '*** Now find the other row
                    Dim HoldFilter As String = ""
                    If FromYearFlag Then
                        ' Filter for the other year of the same code. For example, a from-year row
                        ' for code AB searches for Code = 'AB' AND Year equal to _ToFY.
                        HoldFilter = "Code = '" & HoldCode & "' AND " & "Year = '" & _ToFY & "'"
                    Else
                        HoldFilter = "Code = '" & HoldCode & "' AND " & "Year = '" & _FromFY & "'"
                    End If

                    ' A fresh view over the same table. If more than one row matches the code and
                    ' year, only the first row of the view is used.
                    Dim pView As New DataView(_BonusCode_DataTable)
                    pView.RowFilter = HoldFilter
                    pView.Sort = "Code"

                    ' With no match, the flag for the other year stays False. That side then shows
                    ' the delete icon, and the Comparison cell stays empty.
                    If pView.Count <> 0 Then
                        If FromYearFlag Then
                            ToYearFlag = True
                            ' pView(0).Row gives the underlying table row, so the comparison below
                            ' reads the same DataRow objects the table holds.
                            ToYearRow = pView(0).Row
                        Else
                            FromYearFlag = True
                            FromYearRow = pView(0).Row
                        End If
                    End If

                    '*** Populate the grid
                    With grdMain
                        ' RowCount advances right after AddRow. Even if a later SetCellValue for
                        ' this line throws, the next code still writes to its own new line.
                        .AddRow()
                        RowCount += 1
                        If FromYearFlag Then
                            ' Presence icons: a check icon when the code has a record for that
                            ' year, and a delete icon when it does not.
                            .SetCellValue(CFYFrom, RowCount, GetTELTANORIcon("icoCHECKSINGLE24"))
                        Else
                            .SetCellValue(CFYFrom, RowCount, GetTELTANORIcon("icoDELETE24"))
                        End If
                        If ToYearFlag Then
                            .SetCellValue(CFYTo, RowCount, GetTELTANORIcon("icoCHECKSINGLE24"))
                        Else
                            .SetCellValue(CFYTo, RowCount, GetTELTANORIcon("icoDELETE24"))
                        End If

                        '*** Compare year rows for this code to see if they are the same
                        Dim HoldSame As Boolean = True
                        ' The comparison runs only when both records exist. It walks every table
                        ' column except Year, including Abbrev, IncHist, AddBase, the payroll-load
                        ' fields and all 20 Level, Amount and Bonus triples that the grid never
                        ' shows. A line can therefore read "Different" because of a value not
                        ' visible in this grid.
                        If FromYearFlag And ToYearFlag Then
                            Try
                                For i As Integer = 0 To (_BonusCode_DataTable.Columns.Count - 1)
                                    ' Caption is never set when the table is built, so it falls
                                    ' back to the column name, and this test skips exactly the
                                    ' Year column.
                                    If _BonusCode_DataTable.Columns(i).Caption <> "Year" Then
                                        ' Values are compared as trimmed text, and a DBNull cell's
                                        ' ToString is an empty string, so an unset cell equals a
                                        ' blank one. For example, from-year Name "Stipend " and
                                        ' to-year Name "Stipend" count as the same. Amount1
                                        ' "$50.00" against "$55.00" makes the line Different and
                                        ' stops the scan at that column.
                                        If FromYearRow.Item(i).ToString.Trim <> ToYearRow.Item(i).ToString.Trim Then
                                            HoldSame = False
                                            Exit For
                                        End If
                                    End If
                                Next
                            Catch ex As Exception

                            End Try
                        End If

                        '*** Set Comparison column
                        If FromYearFlag And ToYearFlag Then
                            ' When only one year has a record, the Comparison cell is left empty
                            ' rather than set to either word.
                            If HoldSame Then
                                .SetCellValue(CComparison, RowCount, "Same")
                            Else
                                .SetCellValue(CComparison, RowCount, "Different")
                            End If
                        End If

                        '*** Set Lookup
                        .SetCellValue(CLookup, RowCount, GetTELTANORIcon("icoBINOCULR24"))

                        ' Display values come from the from-year record when it exists, and
                        ' otherwise from the to-year record. That record is then always set,
                        ' because any row not in the from year was classified as the to year.
                        If FromYearFlag Then
                            .SetCellValue(CCode, RowCount, FromYearRow.Item("Code").ToString.Trim)
                            .SetCellValue(CName, RowCount, FromYearRow.Item("Name").ToString.Trim)
                            .SetCellValue(CDP, RowCount, FromYearRow.Item("DP").ToString.Trim)
                            .SetCellValue(CType1, RowCount, FromYearRow.Item("Type").ToString.Trim)
                            .SetCellValue(CRule, RowCount, FromYearRow.Item("Rule").ToString.Trim)
                            .SetCellValue(CBonusClass, RowCount, FromYearRow.Item("BonusClass").ToString.Trim)
                            .SetCellValue(CProrate, RowCount, FromYearRow.Item("Prorate").ToString.Trim)
                            .SetCellValue(CUseFTE, RowCount, FromYearRow.Item("UseFTE").ToString.Trim)
                        Else
                            .SetCellValue(CCode, RowCount, ToYearRow.Item("Code").ToString.Trim)
                            .SetCellValue(CName, RowCount, ToYearRow.Item("Name").ToString.Trim)
                            .SetCellValue(CDP, RowCount, ToYearRow.Item("DP").ToString.Trim)
                            .SetCellValue(CType1, RowCount, ToYearRow.Item("Type").ToString.Trim)
                            .SetCellValue(CRule, RowCount, ToYearRow.Item("Rule").ToString.Trim)
                            .SetCellValue(CBonusClass, RowCount, ToYearRow.Item("BonusClass").ToString.Trim)
                            .SetCellValue(CProrate, RowCount, ToYearRow.Item("Prorate").ToString.Trim)
                            .SetCellValue(CUseFTE, RowCount, ToYearRow.Item("UseFTE").ToString.Trim)
                        End If

                    End With

                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub EnableDisableFields()
    End Sub

    Private Sub LoadSettings()
        ' Restores saved window settings before the caption, status strip and grid are set up.
        LoadFormSettings(Me, 1189, 598, "")
    End Sub

    Private Sub SaveSettings()
        SaveFormSettings(Me, "")
        ' The grid key must match the key LoadGridSettings uses in FormatMainGrid, so that the
        ' saved layout is found again the next time the form opens.
        SaveGridSettings(grdMain, True, True, True, "frmPBCOPYDetailGrid")
    End Sub

    ''' <summary>
    ''' Uses the logged-in user's district (TELTANORClass.UserDiNo), not the district being
    ''' compared. If that lookup fails, the caption shows the number followed by " - NO NAME".
    ''' </summary>
    Private Sub setupFormCaption()
        Try

            Dim HoldDistrictName As String = EntryPoint._DistrictRecord.Item(TELTANORClass.UserDiNo)
            CoreRoutines.SetupFormCaption(Me, _ScreenTitle, HoldDistrictName, "TELTANOR/OASIS")

        Catch ex As Exception

            CoreRoutines.SetupFormCaption(Me, _ScreenTitle, TELTANORClass.UserDiNo & " - NO NAME", "TELTANOR/OASIS")

        End Try
    End Sub

    ''' <summary>
    ''' Defines the twelve grid columns in the exact order the C constants expect, then applies the
    ''' saved grid settings. LoadGridSettings runs last so that every column it may adjust already
    ''' exists.
    ''' </summary>
    Private Sub FormatMainGrid()

        With grdMain

            '*** Set up grid properties
            .AutoGenerateColumns = False
            .GridFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)
            .HeaderFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)
            ' The grid is editable overall, but every text column is set ReadOnly below; only the
            ' three image columns are left writable.
            .Editable = True
            .ReadOnly = False
            ' Users may reorder columns on screen. Cell access in this form goes through the
            ' column index fixed by the add order here, not through screen position.
            .AllowUserToOrderColumns = True

            '*** Set up the headers
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            .Columns.Add(_FYFromCol)
            ' Once added, the column is given a name, so the following lines can address it as
            ' FromYear as well as by the CFYFrom index.
            .Columns(CFYFrom).Name = "FromYear"
            .Columns(CFYFrom).HeaderText = "FY " & _FromFY
            .Columns("FromYear").Width = 70
            .Columns("FromYear").ReadOnly = False
            .Columns("FromYear").Visible = True
            .Columns("FromYear").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("FromYear").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FromYear").DataPropertyName = "FromYear"

            .Columns.Add(_FYToCol)
            .Columns(CFYTo).Name = "ToYear"
            .Columns(CFYTo).HeaderText = "FY " & _ToFY
            .Columns("ToYear").Width = 70
            .Columns("ToYear").ReadOnly = False
            .Columns("ToYear").Visible = True
            .Columns("ToYear").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("ToYear").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("ToYear").DataPropertyName = "ToYear"

            ' Columns.Add with a name and a header creates a plain text column. The three image
            ' columns come from the fields instead, so they can show icons.
            .Columns.Add("Comparison", "Comparison")
            .Columns("Comparison").HeaderText = "Comparison"
            .Columns("Comparison").Width = 85
            .Columns("Comparison").ReadOnly = True
            .Columns("Comparison").Visible = True
            .Columns("Comparison").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Comparison").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Comparison").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Comparison").DataPropertyName = "Comparison"

            '*** Add Lookup column
            .Columns.Add(_LookupCol)
            ' The Lookup column has no header text. LoadData places the same icon in every line,
            ' and a click or Enter on this column opens the detail dialog.
            .Columns(CLookup).Name = "Lookup"
            .Columns(CLookup).HeaderText = ""
            .Columns("Lookup").Width = 40
            .Columns("Lookup").ReadOnly = False
            .Columns("Lookup").Visible = True
            .Columns("Lookup").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Lookup").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").DataPropertyName = "Lookup"

            '*** Add Text Box Columns
            .Columns.Add("Code", "Code")
            .Columns("Code").HeaderText = "Code"
            .Columns("Code").Width = 60
            .Columns("Code").ReadOnly = True
            .Columns("Code").Visible = True
            .Columns("Code").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Code").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Code").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Code").DataPropertyName = "Code"

            .Columns.Add("Name", "Name")
            .Columns("Name").HeaderText = "Name"
            .Columns("Name").Width = 237
            .Columns("Name").ReadOnly = True
            .Columns("Name").Visible = True
            .Columns("Name").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Name").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Name").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Name").DataPropertyName = "Name"

            ' Type shows the business rule description the reply handler stored, trimmed by
            ' LoadData. It is empty when the record's type matched no rule.
            .Columns.Add("Type", "Type")
            .Columns("Type").HeaderText = "Type"
            .Columns("Type").Width = 200
            .Columns("Type").ReadOnly = True
            .Columns("Type").Visible = True
            .Columns("Type").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Type").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Type").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Type").DataPropertyName = "Type"

            .Columns.Add("DP", "DP")
            .Columns("DP").HeaderText = "D/P"
            .Columns("DP").Width = 60
            .Columns("DP").ReadOnly = True
            .Columns("DP").Visible = True
            .Columns("DP").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DP").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DP").DataPropertyName = "DP"

            .Columns.Add("Rule", "Rule")
            .Columns("Rule").HeaderText = "Rule"
            .Columns("Rule").Width = 100
            .Columns("Rule").ReadOnly = True
            .Columns("Rule").Visible = True
            .Columns("Rule").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Rule").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Rule").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Rule").DataPropertyName = "Rule"

            .Columns.Add("BonusClass", "BonusClass")
            .Columns("BonusClass").HeaderText = "Bonus Class"
            .Columns("BonusClass").Width = 80
            .Columns("BonusClass").ReadOnly = True
            .Columns("BonusClass").Visible = True
            .Columns("BonusClass").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("BonusClass").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("BonusClass").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("BonusClass").DataPropertyName = "BonusClass"

            ' Prorate and UseFTE hold the Yes or No text written by the reply handler.
            .Columns.Add("Prorate", "Prorate")
            .Columns("Prorate").HeaderText = "Prorate"
            .Columns("Prorate").Width = 65
            .Columns("Prorate").ReadOnly = True
            .Columns("Prorate").Visible = True
            .Columns("Prorate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Prorate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Prorate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Prorate").DataPropertyName = "Prorate"

            .Columns.Add("UseFTE", "UseFTE")
            .Columns("UseFTE").HeaderText = "Use FTE"
            .Columns("UseFTE").Width = 40
            .Columns("UseFTE").ReadOnly = True
            .Columns("UseFTE").Visible = True
            .Columns("UseFTE").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("UseFTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("UseFTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("UseFTE").DataPropertyName = "UseFTE"

            '*** Proc to Read grid settings from the registry
            LoadGridSettings(grdMain, True, True, False, "frmPBCOPYDetailGrid")

        End With
    End Sub

    ''' <summary>
    ''' Builds a fresh table of 76 string columns: 16 descriptive columns followed by 20 Level,
    ''' Amount and Bonus triples. The reply handler writes cells by these exact names and LoadData
    ''' reads them. A name the handler writes that is missing here makes that row fail inside the
    ''' handler's per-record Try, so the row never reaches the grid.
    ''' </summary>
    Friend Sub SetupDataSetForItemRecords()

        '*** Set up the DataTable
        Try
            ' Replacing the table discards any rows from an earlier load. This must happen before
            ' GetBonusCodeInfo, because the handler adds rows to whatever table this field holds
            ' at that moment.
            _BonusCode_DataTable = New DataTable
            Dim col As DataColumn

            ' Every column is typed String, so amounts and levels are stored as already formatted
            ' text and are compared as text in LoadData.
            col = New DataColumn
            col.ColumnName = "Year"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Code"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Name"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Abbrev"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Type"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "DP"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Rule"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "BonusClass"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Prorate"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "UseFTE"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            ' IncHist through DefPayBonus are not shown in the grid, but they take part in the
            ' Same/Different comparison and reach the detail dialog.
            col = New DataColumn
            col.ColumnName = "IncHist"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "AddBase"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "IncAddBase"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "PayLoad"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "LoadPayType"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "DefPayBonus"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            ' Level1 to Level20, Amount1 to Amount20 and Bonus1 to Bonus20 correspond to slots 0
            ' to 19 of the record's level arrays in the reply handler.
            col = New DataColumn
            col.ColumnName = "Level1"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount1"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus1"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level2"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount2"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus2"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level3"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount3"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus3"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level4"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount4"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus4"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level5"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount5"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus5"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level6"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount6"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus6"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level7"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount7"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus7"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level8"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount8"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus8"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level9"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount9"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus9"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level10"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount10"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus10"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level11"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount11"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus11"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level12"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount12"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus12"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level13"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount13"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus13"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level14"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount14"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus14"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level15"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount15"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus15"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level16"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount16"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus16"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level17"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount17"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus17"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level18"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount18"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus18"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level19"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount19"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus19"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Level20"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Amount20"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "Bonus20"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            _BonusCode_DataTable.AcceptChanges()

        Catch ex As Exception
            ' With the field set to Nothing, NewRow in the reply handler throws inside its
            ' per-record Try and LoadData's loop throws inside its outer Try, so the grid stays
            ' empty.
            _BonusCode_DataTable = Nothing  'If this step has failure - not try to use it later
        End Try

    End Sub

    ''' <summary>
    ''' Sets images and tooltips for the menu and toolbar entries. Each menu item shares a click
    ''' handler with its toolbar button and gets the same icon.
    ''' </summary>
    Private Sub SetupIcons()
        mnuReturnMain.ToolTipText = "Close [F12]"
        mnuReturnMain.Image = GetTELTANORIcon("icoEXITS24").ToBitmap
        mnuPrint.ToolTipText = "Print this Form [F11]"
        mnuPrint.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        mnuGridOutput.Image = GetTELTANORIcon("icoTABLE24").ToBitmap
        tsbReturnMain.ToolTipText = "Close [F12]"
        tsbReturnMain.Image = GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbPrintScreen.ToolTipText = "Print this Form [F11]"
        tsbPrintScreen.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]"
        tsbGridOutput.Image = GetTELTANORIcon("icoTABLE24").ToBitmap

        Me.Icon = GetTELTANORIcon("icoQSSCHARTOFACCOUNTS24")
    End Sub

    ''' <summary>
    ''' Linear search of _BusinessRules for a type code; the first match wins if codes repeat. It
    ''' returns Nothing when no code matches. It also returns Nothing when the array was never
    ''' filled, because UBound on Nothing throws and the Catch turns that into Nothing.
    ''' </summary>
    Private Function GetBusinessRule(ByVal HoldType As String) As frmPBCOPYDetail.BusinessRules
        Try

            '*** Return Business Rule record
            For i As Integer = 0 To UBound(_BusinessRules)
                ' Both sides are trimmed, so a record type "AB " matches a rule whose code reads "
                ' AB ".
                If HoldType.Trim = _BusinessRules(i).TypeCode.Trim Then
                    Return _BusinessRules(i)
                End If
            Next
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Sends the request over the shared socket and blocks, pumping messages, until the reply
    ''' handler, HandleTimeout or a failed send clears EntryPoint._IsProcessing. It returns
    ''' _DBErrorSuccess as the handler left it.
    ''' </summary>
    Friend Function GetBonusCodeInfo(ByVal Buffer As BonusCodeInfoBuffer) As Boolean
        '*** Get the transaction records for this info

        '*** Tell the world we are starting the process
        _DBErrorMessage = ""
        ' Because this starts as False, a timeout, an empty reply or a failed send all make the
        ' function return False unless the handler sets it to True.
        _DBErrorSuccess = False

        '*** Retrieve the database record for specified district
        Dim strInfo As String = Buffer.ToString

        '*** Look to see if other processing is happening
        '*** Wait until processing allows this to occur
        Do While EntryPoint._IsProcessing
            ' Waits for any other request that uses the shared socket and callback to finish.
            ' DoEvents keeps processing pending window messages during the wait.
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' The flag is set before the handlers are attached and the command is sent. It is cleared
        ' only by the reply handler, by HandleTimeout or when the send fails.
        EntryPoint._IsProcessing = True

        '*** Set up the Socket Call Back
        With EntryPoint._SCB
            ' Records are cached in the callback object and cleared first, so
            ' EntryPoint._SCB.Records in the handler holds only this reply.
            .Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
            .ResetRecords()
            .SuppressStatus = True
            ' Both handlers stay attached only for this request. They are removed after the wait
            ' below and, on a timeout, also by HandleTimeout itself.
            AddHandler .NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
            AddHandler .NotifyServerTimeout, AddressOf HandleTimeout
        End With

        '*** Send the transaction
        Try
            _MySocket = EntryPoint._MySocketProxy
            ' The task and the "07"/"02" command must agree with the strCmd and strOption values
            ' that ProcessGetBonusCodeInfo checks. Otherwise the reply is ignored, and the wait
            ' ends only on a timeout.
            _MySocket.TaskInfo = New TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")

            With _MySocket
                ' The text from BonusCodeInfoBuffer.ToString is the command's data payload.
                .CommandInfo = New TELTANORDataStructures.ServerCommandInfo(.TaskInfo, "07", "02", "00", "N", strInfo)
                .SendCommand(.TaskInfo, .CommandInfo)
            End With
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are removed below.
            _DBErrorMessage = ex.Message
            EntryPoint._IsProcessing = False
        End Try

        ' Returns only after ProcessGetBonusCodeInfo, HandleTimeout or a failed send has cleared
        ' the flag.
        Do While EntryPoint._IsProcessing
            System.Windows.Forms.Application.DoEvents()
        Loop

        '*** Remove Socket Call Back
        Try
            ' HandleTimeout may already have detached these handlers. Each removal sits in its own
            ' Try, so one failing removal does not skip the other.
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try

        '*** Remove Socket Call Back
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        '*** Return the results
        Return _DBErrorSuccess

    End Function

    ''' <summary>
    ''' Reply handler for the bonus code request. It decodes every fixed-width record into a row of
    ''' _BonusCode_DataTable, turns one-letter flags into readable words and formats the level
    ''' amounts. It then sets the result fields and clears EntryPoint._IsProcessing so
    ''' GetBonusCodeInfo can return.
    ''' </summary>
    Private Sub ProcessGetBonusCodeInfo(ByVal sender As System.Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        ' The callback object is shared, so replies are matched to the command "07" and option
        ' "02" that GetBonusCodeInfo sends. Any other reply is ignored and leaves the wait flag alone.
        If MH.strCmd = "07" And MH.strOption = "02" Then

            '*** Get the rows from the call back buffer
            Dim Records() As String = EntryPoint._SCB.Records

            '*** Check to see if something came back
            If Records(LBound(Records)) Is Nothing Then
                ' A failure reply carries no records, only the server's text.
                If MH.strStatus <> "03" Then _DBErrorMessage = strInfo
                ' An empty reply leaves _DBErrorSuccess False. With status "03" the message also
                ' stays empty, so LoadData shows no message box and the grid is simply empty.
                EntryPoint._IsProcessing = False
                Exit Sub

                '*** Process the returned records
            Else

                '*** Break up the records
                Dim HoldRecords() As String = EntryPoint.SplitRecords(Records, CInt(MH.strRec_Size))

                ' The flag is cleared after this Try rather than inside it, so an exception while
                ' decoding still releases the waiting caller.
                Try

                    '*** Check the status codes of the returned string
                    '   03 if the dbase connection was made
                    '   05 if there are no records that match the key specified
                    Select Case MH.strStatus
                        ' Only status "03" stores rows. Status "04", "05" and any other value
                        ' carry the server's text in strInfo, which becomes the error message.
                        Case "03"

                            '*** Get size
                            Dim recSize As Integer = TELTANORSystem.Databases.PERPAY.M_PC_BONUS_CODE.GetSize(EntryPoint._MySocketProxy.ServerDataType)

                            '*** Store the retrieved records
                            For i As Integer = 0 To UBound(HoldRecords)
                                Dim rData As New PERPAY.M_PC_BONUS_CODE
                                ' Each split record is cut to the record size reported for the
                                ' server's data type before parsing, so characters past one record
                                ' are ignored.
                                rData = rData.FromString(Mid(HoldRecords(i), 1, recSize), EntryPoint._MySocketProxy.ServerDataType)

                                '*** Populate the table
                                Try

                                    Dim dr As DataRow
                                    dr = _BonusCode_DataTable.NewRow

                                    ' LoadData compares the Year text produced here against
                                    ' _FromFY and _ToFY. A row is matched to a year only when this
                                    ' text, trimmed, equals one of them exactly.
                                    dr.Item("Year") = getFullYear(rData.MpbYrNo)
                                    dr.Item("Code") = rData.MpbCode
                                    dr.Item("Name") = rData.MpbName
                                    dr.Item("Abbrev") = rData.MpbAbbr

                                    '*** Get Business Rule
                                    '*** Determine pay code type and bus rules
                                    Dim br As BusinessRules = GetBusinessRule(rData.MpbType)
                                    ' With no matching rule, Type is left unset (DBNull), and
                                    ' further down none of the Level, Amount or Bonus columns are
                                    ' written.
                                    If Not IsNothing(br) Then
                                        dr.Item("Type") = br.Description
                                    End If

                                    ' Code letters become display words, and any other value
                                    ' becomes a single space, which LoadData trims to empty. For
                                    ' example, D gives "Dollar", P gives "Percent" and a blank
                                    ' gives " ".
                                    Select Case rData.MpbDPFlag
                                        Case "D" : dr.Item("DP") = "Dollar"
                                        Case "P" : dr.Item("DP") = "Percent"
                                        Case Else : dr.Item("DP") = " "
                                    End Select

                                    Select Case rData.MpbRule
                                        Case "A" : dr.Item("Rule") = "All Bonuses"
                                        Case "H" : dr.Item("Rule") = "Highest Bonus"
                                        Case Else : dr.Item("Rule") = " "
                                    End Select

                                    ' The digits 1 to 6 select a class name; anything else is
                                    ' stored as a single space.
                                    Select Case rData.MpbClassFlag
                                        Case "1" : dr.Item("BonusClass") = "Additional"
                                        Case "2" : dr.Item("BonusClass") = "Percent"
                                        Case "3" : dr.Item("BonusClass") = "PerDiem"
                                        Case "4" : dr.Item("BonusClass") = "Longevity"
                                        Case "5" : dr.Item("BonusClass") = "Degree"
                                        Case "6" : dr.Item("BonusClass") = "Other"
                                        Case Else : dr.Item("BonusClass") = " "
                                    End Select

                                    ' Only an exact "Y" gives Yes; every other value, including a
                                    ' blank, gives No. Prorate below follows the same rule.
                                    If rData.MpbUseFteFlag = "Y" Then
                                        dr.Item("UseFTE") = "Yes"
                                    Else
                                        dr.Item("UseFTE") = "No"
                                    End If

                                    If rData.MpbProrateFlag = "Y" Then
                                        dr.Item("Prorate") = "Yes"
                                    Else
                                        dr.Item("Prorate") = "No"
                                    End If

                                    ' IncHist keeps the raw flag character, unlike the Yes/No
                                    ' columns around it.
                                    dr.Item("IncHist") = rData.MpbInclInHistFlag

                                    ' The first two characters of MpbFlagsRfu drive AddBase and
                                    ' IncAddBase; each is Yes only for "Y".
                                    If Mid(rData.MpbFlagsRfu, 1, 1) = "Y" Then
                                        dr.Item("AddBase") = "Yes"
                                    Else
                                        dr.Item("AddBase") = "No"
                                    End If

                                    If Mid(rData.MpbFlagsRfu, 2, 1) = "Y" Then
                                        dr.Item("IncAddBase") = "Yes"
                                    Else
                                        dr.Item("IncAddBase") = "No"
                                    End If

                                    Select Case rData.MpbPayrollLoadFlag
                                        Case "B" : dr.Item("PayLoad") = "Amount added to base"
                                        Case "S" : dr.Item("PayLoad") = "Amount shown as separate bonus"
                                        Case "I" : dr.Item("PayLoad") = "Amount shown as separate pay line"
                                        Case Else : dr.Item("PayLoad") = " "
                                    End Select

                                    ' The load pay type is kept only when the load flag is "I".
                                    ' Otherwise a single space is stored, even if the record holds
                                    ' a value.
                                    If rData.MpbPayrollLoadFlag = "I" Then
                                        dr.Item("LoadPayType") = rData.MpbLoadPayType
                                    Else
                                        dr.Item("LoadPayType") = " "
                                    End If

                                    dr.Item("DefPayBonus") = rData.MpbDefPayBonusCode

                                    ' The 20 level blocks that follow share one pattern. A slot
                                    ' beyond the rule's NumberOfLevels gets blank Level and
                                    ' Amount. A slot within range whose level text is "0000" is
                                    ' also blank. Otherwise the level is copied and the amount is
                                    ' formatted according to the D/P flag. The Bonus code is
                                    ' copied for every slot regardless of NumberOfLevels.
                                    If Not IsNothing(br) Then
                                        ' Example: with NumberOfLevels 3, slots 0 to 2 are
                                        ' examined, and slots 3 to 19 get empty Level and Amount
                                        ' text but still receive their bonus codes.
                                        If br.NumberOfLevels >= 1 Then
                                            If rData.MpbLevel(0) = "0000" Then
                                                dr.Item("Level1") = ""
                                                dr.Item("Amount1") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level1") = rData.MpbLevel(0)
                                                    ' Percent amounts are divided by 100 and shown as a
                                                    ' plain number: a stored 250 becomes "2.5" and 1000
                                                    ' becomes "10".
                                                    dr.Item("Amount1") = (rData.MpbAmount(0) / 100).ToString
                                                Else
                                                    dr.Item("Level1") = rData.MpbLevel(0)
                                                    ' Dollar amounts use the "C2" currency format of the
                                                    ' current culture, so a stored 250 becomes "$250.00"
                                                    ' under an English (United States) culture. Any flag
                                                    ' other than P, including a blank, takes this
                                                    ' branch.
                                                    dr.Item("Amount1") = rData.MpbAmount(0).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level1") = ""
                                            dr.Item("Amount1") = ""
                                        End If
                                        dr.Item("Bonus1") = rData.MpbLevelBonusCode(0)

                                        If br.NumberOfLevels >= 2 Then
                                            If rData.MpbLevel(1) = "0000" Then
                                                dr.Item("Level2") = ""
                                                dr.Item("Amount2") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level2") = rData.MpbLevel(1)
                                                    dr.Item("Amount2") = (rData.MpbAmount(1) / 100).ToString
                                                Else
                                                    dr.Item("Level2") = rData.MpbLevel(1)
                                                    dr.Item("Amount2") = rData.MpbAmount(1).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level2") = ""
                                            dr.Item("Amount2") = ""
                                        End If
                                        dr.Item("Bonus2") = rData.MpbLevelBonusCode(1)

                                        If br.NumberOfLevels >= 3 Then
                                            If rData.MpbLevel(2) = "0000" Then
                                                dr.Item("Level3") = ""
                                                dr.Item("Amount3") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level3") = rData.MpbLevel(2)
                                                    dr.Item("Amount3") = (rData.MpbAmount(2) / 100).ToString
                                                Else
                                                    dr.Item("Level3") = rData.MpbLevel(2)
                                                    dr.Item("Amount3") = rData.MpbAmount(2).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level3") = ""
                                            dr.Item("Amount3") = ""
                                        End If
                                        dr.Item("Bonus3") = rData.MpbLevelBonusCode(2)

                                        If br.NumberOfLevels >= 4 Then
                                            If rData.MpbLevel(3) = "0000" Then
                                                dr.Item("Level4") = ""
                                                dr.Item("Amount4") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level4") = rData.MpbLevel(3)
                                                    dr.Item("Amount4") = (rData.MpbAmount(3) / 100).ToString
                                                Else
                                                    dr.Item("Level4") = rData.MpbLevel(3)
                                                    dr.Item("Amount4") = rData.MpbAmount(3).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level4") = ""
                                            dr.Item("Amount4") = ""
                                        End If
                                        dr.Item("Bonus4") = rData.MpbLevelBonusCode(3)

                                        If br.NumberOfLevels >= 5 Then
                                            If rData.MpbLevel(4) = "0000" Then
                                                dr.Item("Level5") = ""
                                                dr.Item("Amount5") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level5") = rData.MpbLevel(4)
                                                    dr.Item("Amount5") = (rData.MpbAmount(4) / 100).ToString
                                                Else
                                                    dr.Item("Level5") = rData.MpbLevel(4)
                                                    dr.Item("Amount5") = rData.MpbAmount(4).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level5") = ""
                                            dr.Item("Amount5") = ""
                                        End If
                                        dr.Item("Bonus5") = rData.MpbLevelBonusCode(4)

                                        If br.NumberOfLevels >= 6 Then
                                            If rData.MpbLevel(5) = "0000" Then
                                                dr.Item("Level6") = ""
                                                dr.Item("Amount6") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level6") = rData.MpbLevel(5)
                                                    dr.Item("Amount6") = (rData.MpbAmount(5) / 100).ToString
                                                Else
                                                    dr.Item("Level6") = rData.MpbLevel(5)
                                                    dr.Item("Amount6") = rData.MpbAmount(5).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level6") = ""
                                            dr.Item("Amount6") = ""
                                        End If
                                        dr.Item("Bonus6") = rData.MpbLevelBonusCode(5)

                                        If br.NumberOfLevels >= 7 Then
                                            If rData.MpbLevel(6) = "0000" Then
                                                dr.Item("Level7") = ""
                                                dr.Item("Amount7") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level7") = rData.MpbLevel(6)
                                                    dr.Item("Amount7") = (rData.MpbAmount(6) / 100).ToString
                                                Else
                                                    dr.Item("Level7") = rData.MpbLevel(6)
                                                    dr.Item("Amount7") = rData.MpbAmount(6).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level7") = ""
                                            dr.Item("Amount7") = ""
                                        End If
                                        dr.Item("Bonus7") = rData.MpbLevelBonusCode(6)

                                        If br.NumberOfLevels >= 8 Then
                                            If rData.MpbLevel(7) = "0000" Then
                                                dr.Item("Level8") = ""
                                                dr.Item("Amount8") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level8") = rData.MpbLevel(7)
                                                    dr.Item("Amount8") = (rData.MpbAmount(7) / 100).ToString
                                                Else
                                                    dr.Item("Level8") = rData.MpbLevel(7)
                                                    dr.Item("Amount8") = rData.MpbAmount(7).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level8") = ""
                                            dr.Item("Amount8") = ""
                                        End If
                                        dr.Item("Bonus8") = rData.MpbLevelBonusCode(7)

                                        If br.NumberOfLevels >= 9 Then
                                            If rData.MpbLevel(8) = "0000" Then
                                                dr.Item("Level9") = ""
                                                dr.Item("Amount9") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level9") = rData.MpbLevel(8)
                                                    dr.Item("Amount9") = (rData.MpbAmount(8) / 100).ToString
                                                Else
                                                    dr.Item("Level9") = rData.MpbLevel(8)
                                                    dr.Item("Amount9") = rData.MpbAmount(8).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level9") = ""
                                            dr.Item("Amount9") = ""
                                        End If
                                        dr.Item("Bonus9") = rData.MpbLevelBonusCode(8)

                                        If br.NumberOfLevels >= 10 Then
                                            If rData.MpbLevel(9) = "0000" Then
                                                dr.Item("Level10") = ""
                                                dr.Item("Amount10") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level10") = rData.MpbLevel(9)
                                                    dr.Item("Amount10") = (rData.MpbAmount(9) / 100).ToString
                                                Else
                                                    dr.Item("Level10") = rData.MpbLevel(9)
                                                    dr.Item("Amount10") = rData.MpbAmount(9).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level10") = ""
                                            dr.Item("Amount10") = ""
                                        End If
                                        dr.Item("Bonus10") = rData.MpbLevelBonusCode(9)

                                        If br.NumberOfLevels >= 11 Then
                                            If rData.MpbLevel(10) = "0000" Then
                                                dr.Item("Level11") = ""
                                                dr.Item("Amount11") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level11") = rData.MpbLevel(10)
                                                    dr.Item("Amount11") = (rData.MpbAmount(10) / 100).ToString
                                                Else
                                                    dr.Item("Level11") = rData.MpbLevel(10)
                                                    dr.Item("Amount11") = rData.MpbAmount(10).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level11") = ""
                                            dr.Item("Amount11") = ""
                                        End If
                                        dr.Item("Bonus11") = rData.MpbLevelBonusCode(10)

                                        If br.NumberOfLevels >= 12 Then
                                            If rData.MpbLevel(11) = "0000" Then
                                                dr.Item("Level12") = ""
                                                dr.Item("Amount12") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level12") = rData.MpbLevel(11)
                                                    dr.Item("Amount12") = (rData.MpbAmount(11) / 100).ToString
                                                Else
                                                    dr.Item("Level12") = rData.MpbLevel(11)
                                                    dr.Item("Amount12") = rData.MpbAmount(11).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level12") = ""
                                            dr.Item("Amount12") = ""
                                        End If
                                        dr.Item("Bonus12") = rData.MpbLevelBonusCode(11)

                                        If br.NumberOfLevels >= 13 Then
                                            If rData.MpbLevel(12) = "0000" Then
                                                dr.Item("Level13") = ""
                                                dr.Item("Amount13") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level13") = rData.MpbLevel(12)
                                                    dr.Item("Amount13") = (rData.MpbAmount(12) / 100).ToString
                                                Else
                                                    dr.Item("Level13") = rData.MpbLevel(12)
                                                    dr.Item("Amount13") = rData.MpbAmount(12).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level13") = ""
                                            dr.Item("Amount13") = ""
                                        End If
                                        dr.Item("Bonus13") = rData.MpbLevelBonusCode(12)

                                        If br.NumberOfLevels >= 14 Then
                                            If rData.MpbLevel(13) = "0000" Then
                                                dr.Item("Level14") = ""
                                                dr.Item("Amount14") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level14") = rData.MpbLevel(13)
                                                    dr.Item("Amount14") = (rData.MpbAmount(13) / 100).ToString
                                                Else
                                                    dr.Item("Level14") = rData.MpbLevel(13)
                                                    dr.Item("Amount14") = rData.MpbAmount(13).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level14") = ""
                                            dr.Item("Amount14") = ""
                                        End If
                                        dr.Item("Bonus14") = rData.MpbLevelBonusCode(13)

                                        If br.NumberOfLevels >= 15 Then
                                            If rData.MpbLevel(14) = "0000" Then
                                                dr.Item("Level15") = ""
                                                dr.Item("Amount15") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level15") = rData.MpbLevel(14)
                                                    dr.Item("Amount15") = (rData.MpbAmount(14) / 100).ToString
                                                Else
                                                    dr.Item("Level15") = rData.MpbLevel(14)
                                                    dr.Item("Amount15") = rData.MpbAmount(14).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level15") = ""
                                            dr.Item("Amount15") = ""
                                        End If
                                        dr.Item("Bonus15") = rData.MpbLevelBonusCode(14)

                                        If br.NumberOfLevels >= 16 Then
                                            If rData.MpbLevel(15) = "0000" Then
                                                dr.Item("Level16") = ""
                                                dr.Item("Amount16") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level16") = rData.MpbLevel(15)
                                                    dr.Item("Amount16") = (rData.MpbAmount(15) / 100).ToString
                                                Else
                                                    dr.Item("Level16") = rData.MpbLevel(15)
                                                    dr.Item("Amount16") = rData.MpbAmount(15).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level16") = ""
                                            dr.Item("Amount16") = ""
                                        End If
                                        dr.Item("Bonus16") = rData.MpbLevelBonusCode(15)

                                        If br.NumberOfLevels >= 17 Then
                                            If rData.MpbLevel(16) = "0000" Then
                                                dr.Item("Level17") = ""
                                                dr.Item("Amount17") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level17") = rData.MpbLevel(16)
                                                    dr.Item("Amount17") = (rData.MpbAmount(16) / 100).ToString
                                                Else
                                                    dr.Item("Level17") = rData.MpbLevel(16)
                                                    dr.Item("Amount17") = rData.MpbAmount(16).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level17") = ""
                                            dr.Item("Amount17") = ""
                                        End If
                                        dr.Item("Bonus17") = rData.MpbLevelBonusCode(16)

                                        If br.NumberOfLevels >= 18 Then
                                            If rData.MpbLevel(17) = "0000" Then
                                                dr.Item("Level18") = ""
                                                dr.Item("Amount18") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level18") = rData.MpbLevel(17)
                                                    dr.Item("Amount18") = (rData.MpbAmount(17) / 100).ToString
                                                Else
                                                    dr.Item("Level18") = rData.MpbLevel(17)
                                                    dr.Item("Amount18") = rData.MpbAmount(17).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level18") = ""
                                            dr.Item("Amount18") = ""
                                        End If
                                        dr.Item("Bonus18") = rData.MpbLevelBonusCode(17)

                                        If br.NumberOfLevels >= 19 Then
                                            If rData.MpbLevel(18) = "0000" Then
                                                dr.Item("Level19") = ""
                                                dr.Item("Amount19") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level19") = rData.MpbLevel(18)
                                                    dr.Item("Amount19") = (rData.MpbAmount(18) / 100).ToString
                                                Else
                                                    dr.Item("Level19") = rData.MpbLevel(18)
                                                    dr.Item("Amount19") = rData.MpbAmount(18).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level19") = ""
                                            dr.Item("Amount19") = ""
                                        End If
                                        dr.Item("Bonus19") = rData.MpbLevelBonusCode(18)

                                        ' The twentieth slot, index 19, is the last one; the table
                                        ' has no columns beyond Level20, Amount20 and Bonus20.
                                        If br.NumberOfLevels >= 20 Then
                                            If rData.MpbLevel(19) = "0000" Then
                                                dr.Item("Level20") = ""
                                                dr.Item("Amount20") = ""
                                            Else
                                                If rData.MpbDPFlag = "P" Then
                                                    dr.Item("Level20") = rData.MpbLevel(19)
                                                    dr.Item("Amount20") = (rData.MpbAmount(19) / 100).ToString
                                                Else
                                                    dr.Item("Level20") = rData.MpbLevel(19)
                                                    dr.Item("Amount20") = rData.MpbAmount(19).ToString("C2")
                                                End If
                                            End If
                                        Else
                                            dr.Item("Level20") = ""
                                            dr.Item("Amount20") = ""
                                        End If
                                        dr.Item("Bonus20") = rData.MpbLevelBonusCode(19)

                                    End If

                                    ' The row is added only if every assignment above succeeded; a
                                    ' failure drops just this record. _DBErrorSuccess is then set
                                    ' to True for each record processed, whether or not its row
                                    ' was added, so success reflects a status "03" reply rather
                                    ' than a row count.
                                    _BonusCode_DataTable.Rows.Add(dr)

                                Catch ex As Exception
                                End Try

                                '*** Indicate success
                                _DBErrorSuccess = True

                            Next

                        ' Status "04", "05" and the Else branch are handled the same way: the call
                        ' is marked failed, and the server text becomes the message LoadData may
                        ' show.
                        Case "04"

                            '*** Database error
                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo

                        Case "05"

                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo

                        Case Else
                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo
                    End Select

                Catch ex As Exception

                End Try

                '*** Tell the world we are done!
                EntryPoint._IsProcessing = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same request steps as GetBonusCodeInfo, applied to the business rules: wait for the shared
    ''' flag, attach ProcessCallForBusinessRules and HandleTimeout, send a fixed request, wait
    ''' again, detach and return the success flag. Load ignores the result; what matters is the
    ''' filled _BusinessRules array.
    ''' </summary>
    Friend Function CallForBusinessRules() As Boolean

        '*** Tell the world we are starting the process
        _DBErrorMessage = ""
        ' As in GetBonusCodeInfo, a timeout or an empty reply leaves this False.
        _DBErrorSuccess = False

        '*** Look to see if other processing is happening
        '*** Wait until processing allows this to occur
        Do While EntryPoint._IsProcessing
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' The flag is set before sending, and only ProcessCallForBusinessRules, HandleTimeout or
        ' a failed send clears it.
        EntryPoint._IsProcessing = True

        '*** Set up the Socket Call Back
        With EntryPoint._SCB
            ' Clearing cached records drops anything left over from an earlier request, so the
            ' handler reads only this reply.
            .Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
            .ResetRecords()
            .SuppressStatus = True
            ' HandleTimeout is the same method GetBonusCodeInfo attaches, which is why it detaches
            ' both reply handlers when it runs.
            AddHandler .NotifyReceiveComplete, AddressOf ProcessCallForBusinessRules
            AddHandler .NotifyServerTimeout, AddressOf HandleTimeout
        End With

        '*** Send the transaction
        Try
            _MySocket = EntryPoint._MySocketProxy
            ' The task and the "15"/"01" command must agree with the check in
            ' ProcessCallForBusinessRules.
            _MySocket.TaskInfo = New TELTANORDataStructures.ServerTaskInfo("HRE", "HRMFMNT", "GENERAL")

            With _MySocket
                ' The data payload is a fixed string, so the reply does not depend on the district
                ' or years on this form.
                .CommandInfo = New TELTANORDataStructures.ServerCommandInfo(.TaskInfo, "15", "01", "00", "N", "PB  001")
                .SendCommand(.TaskInfo, .CommandInfo)
            End With
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are removed below.
            _DBErrorMessage = ex.Message
            EntryPoint._IsProcessing = False
        End Try

        ' Returns only after the reply handler, HandleTimeout or a failed send has cleared the flag.
        Do While EntryPoint._IsProcessing
            System.Windows.Forms.Application.DoEvents()
        Loop

        '*** Remove Socket Call Back
        Try
            ' Detaching means later replies through the shared callback object no longer reach
            ' this form.
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessCallForBusinessRules
        Catch ex As Exception
        End Try

        '*** Remove Socket Call Back
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        '*** Return the results
        CallForBusinessRules = _DBErrorSuccess

    End Function

    ''' <summary>
    ''' One business rule per returned record, filled by ProcessCallForBusinessRules. TypeCode is
    ''' the key GetBusinessRule searches by; Description becomes the Type text, and NumberOfLevels
    ''' limits which level slots are shown.
    ''' </summary>
    Private Class BusinessRules
        Public TypeCode As String
        Public Description As String
        Public RuleFlag As Boolean
        Public ProrateFlag As Boolean
        Public FTEFlag As Boolean
        Public LevelFlag As String
        ''' <summary>
        ''' Zero when the record's two-character count is not numeric, which blanks every level
        ''' slot.
        ''' </summary>
        Public NumberOfLevels As Integer
    End Class

    ''' <summary>
    ''' Request payload for the bonus code query. Its ToString lays the fields into fixed positions
    ''' of a 32-character string padded with spaces, which the server command carries as data.
    ''' </summary>
    Public Class BonusCodeInfoBuffer
        Public FromFY As String = ""
        Public ToFY As String = ""
        Public District As String = ""
        Public Overlapping As Boolean = False

        Public Overrides Function ToString() As String
            Dim buf As String = ""
            ' Starting from 32 spaces means every position not written below stays a space, and
            ' the Mid statement never changes the length, so the result is always 32 characters.
            buf = buf.PadRight(32, " "c)

            ' Positions 1 to 3 hold the district padded on the left with zeros, so "7" becomes
            ' "007". The Mid statement writes at most three characters, so a longer district keeps
            ' only its first three: "1234" becomes "123".
            Mid(buf, 1, 3) = District.PadLeft(3, "0"c)
            ' Positions 4 to 7 and 8 to 11 hold the two years. A shorter value overwrites only as
            ' many characters as it has, leaving spaces after it; a longer one is cut to four.
            Mid(buf, 4, 4) = FromFY
            Mid(buf, 8, 4) = ToFY

            If Overlapping Then
                ' Position 12 carries the overlap flag. Example: district "7", years "1111" and
                ' "2222", not overlapping, gives "00711112222N" followed by 20 spaces.
                Mid(buf, 12, 1) = "Y"
            Else
                Mid(buf, 12, 1) = "N"
            End If

            Return buf
        End Function

    End Class

    ''' <summary>
    ''' Reply handler for the business-rule request. It parses each fixed-width record into a
    ''' BusinessRules entry, sets the result fields, and clears EntryPoint._IsProcessing so
    ''' CallForBusinessRules can return.
    ''' </summary>
    Private Sub ProcessCallForBusinessRules(ByVal sender As System.Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        ' Only replies to command "15", option "01" (sent by CallForBusinessRules) are handled here.
        If MH.strCmd = "15" And MH.strOption = "01" Then

            '*** Get the rows from the call back buffer
            Dim Records() As String = EntryPoint._SCB.Records

            '*** Check to see if something came back
            If Records(LBound(Records)) Is Nothing Then
                ' An empty reply leaves _BusinessRules as it was and _DBErrorSuccess False, with
                ' no message.
                EntryPoint._IsProcessing = False
                Exit Sub

                '*** Process the returned records
            Else

                '*** Break up the records
                Dim HoldRecords() As String = EntryPoint.SplitRecords(Records, CInt(MH.strRec_Size))

                ' The flag is cleared after this Try, so the waiting caller is released even if
                ' parsing throws partway; the rules parsed up to that point stay in the array.
                Try

                    '*** Check the status codes of the returned string
                    '   03 if the dbase connection was made
                    '   05 if there are no records that match the key specified
                    Select Case MH.strStatus
                        Case "03"

                            '*** Get Numbers of rows returned
                            _NumOfRecsReturned = -1
                            For i As Integer = 0 To UBound(HoldRecords)
                                _NumOfRecsReturned += 1
                                ReDim Preserve _BusinessRules(_NumOfRecsReturned)
                                _BusinessRules(_NumOfRecsReturned) = New BusinessRules
                                With _BusinessRules(_NumOfRecsReturned)
                                    ' Fixed layout of each record: type code in characters 8 to
                                    ' 11, description in 12 to 61, one-character flags at 62, 63,
                                    ' 64 and 65, and a two-character level count at 66 to 67.
                                    .TypeCode = Mid(HoldRecords(i), 8, 4)
                                    ' The description keeps its padding to 50 characters. LoadData
                                    ' trims it when writing the Type cell, and the comparison
                                    ' trims it too.
                                    .Description = Mid(HoldRecords(i), 12, 50)
                                    If Mid(HoldRecords(i), 62, 1) = "Y" Then
                                        .RuleFlag = True
                                    Else
                                        .RuleFlag = False
                                    End If

                                    ' ProrateFlag and FTEFlag test for "R", unlike RuleFlag, which
                                    ' tests for "Y"; any other character, including a space, gives
                                    ' False.
                                    If Mid(HoldRecords(i), 63, 1) = "R" Then
                                        .ProrateFlag = True
                                    Else
                                        .ProrateFlag = False
                                    End If

                                    If Mid(HoldRecords(i), 64, 1) = "R" Then
                                        .FTEFlag = True
                                    Else
                                        .FTEFlag = False
                                    End If

                                    .LevelFlag = Mid(HoldRecords(i), 65, 1)

                                    ' The count is converted only when it is numeric, so "05"
                                    ' gives 5 and "12" gives 12, while text such as "AB" gives 0.
                                    If IsNumeric(Mid(HoldRecords(i), 66, 2)) Then
                                        .NumberOfLevels = CInt(Mid(HoldRecords(i), 66, 2))
                                    Else
                                        .NumberOfLevels = 0
                                    End If

                                End With
                            Next

                            '*** Indicate success
                            _DBErrorSuccess = True

                        ' As in the bonus-code handler, every status other than "03" marks the
                        ' request failed and keeps the server text; Load does not display it.
                        Case "04"

                            '*** Database error
                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo

                        Case "05"

                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo

                        Case Else
                            _DBErrorSuccess = False
                            _DBErrorMessage = strInfo
                    End Select

                Catch ex As Exception

                End Try

                '*** Tell the world we are done!
                EntryPoint._IsProcessing = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Timeout handler shared by both requests. It cannot tell which request is pending, so it
    ''' detaches both reply handlers and itself, records a timeout message, and clears the flag,
    ''' which ends whichever wait loop is running. _DBErrorSuccess keeps the False the request set,
    ''' so the caller returns False.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)

        '*** Close Socket and progress system
        Try
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyReceiveComplete, AddressOf ProcessCallForBusinessRules
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        _DBErrorMessage = "Server timed out"
        ' Clearing the flag ends the caller's wait; the caller then repeats the RemoveHandler
        ' calls inside its own Try blocks.
        EntryPoint._IsProcessing = False
        Try
            ' CloseProgress has its own Try, and the flag reset above has already happened, so a
            ' failure here cannot leave the caller waiting.
            CloseProgress()
        Catch ex As Exception
        End Try

    End Sub

End Class
