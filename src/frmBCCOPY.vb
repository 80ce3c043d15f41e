' Lets the user build a list of districts and see three counts for each: payroll bonus codes in a
' source fiscal year, codes in a target fiscal year, and codes that overlap. The user picks a copy
' option per district, sends the choices to the server, and then gets a printed report of the
' server's results. Rows live in _GridData_DataTable, which the grid reads through fixed column
' positions. The add buttons fill it from GetPayrollCodeInfo, whose reply handler parses
' fixed-width records into _HoldReturnValues. SaveData packs the rows that have an option into a
' BonusCodeSaveBuffer, and SaveBonusCodeInfo sends it and fills _HoldSaveInfo. Both server calls
' share _IsProcessing, the error fields and one record counter, and each blocks by pumping
' messages until its handler or HandleTimeout clears the flag, which is why every UI handler
' refuses to run while the wait cursor shows.
Imports System.Windows.Forms
Imports TELTANORSystem
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures
Imports TELTANORSystem.TELTANORNetBase
Public Class frmBCCOPY : Inherits VirtualDataForm
    ''' <summary>
    ''' One row per listed district. Every column is a string, so counts go through CType before any
    ''' comparison. SetupDataSetForItemRecords replaces this table with a new one, and it runs
    ''' before the grid is bound.
    ''' </summary>
    Private _GridData_DataTable As New DataTable

    Private _caller As Object
    Private _SSManager As TELTANORStatusStripManager
    Private _OptionCol As New DataGridViewComboBoxColumn
    Private _LookupCol As New DataGridViewButtonColumn
    Private _LookupAllCol As New DataGridViewButtonColumn

    Private _MySocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy
    ''' <summary>
    ''' Reset at the start of each server call and set by the reply handlers. Callers read
    ''' _DBErrorSuccess after the call returns; on failure _DBErrorMessage holds the reply text or
    ''' the send exception's message.
    ''' </summary>
    Private _DBErrorMessage As String = ""
    Private _DBErrorSuccess As Boolean = True
    ''' <summary>
    ''' Last filled index in whichever result array the current reply fills. Status 01 resets it to
    ''' -1, so the next record lands at index 0.
    ''' </summary>
    Private _NumOfRecsReturned As Integer = -1

    ''' <summary>
    ''' One district's counts parsed from a reply record: the district number in characters 1-3,
    ''' then three 4-digit counts in 4-7, 8-11 and 12-15. For example, a record starting
    ''' 007001200080003 gives district 007 with counts 12, 8 and 3.
    ''' </summary>
    Private Class PayrollCodeInfo
        Public District As String
        Public FromCodes As Integer
        Public ToCodes As Integer
        Public Overlapping As Integer

        Public Sub New()
            District = ""
            FromCodes = 0
            ToCodes = 0
            Overlapping = 0
        End Sub

        Public Sub FromString(ByVal HoldRec As String)
            District = Mid(HoldRec, 1, 3)
            ' A non-numeric count makes CType throw. The Try in ProcessGetPayrollCodeInfo catches
            ' it, and the remaining records of that message are not parsed.
            FromCodes = CType(Mid(HoldRec, 4, 4), Integer)
            ToCodes = CType(Mid(HoldRec, 8, 4), Integer)
            Overlapping = CType(Mid(HoldRec, 12, 4), Integer)
        End Sub
    End Class
    ''' <summary>
    ''' Filled by ProcessGetPayrollCodeInfo and read by the add buttons and RereadAllRecords. It is
    ''' erased when a new reply starts, so it only ever holds the latest request's results.
    ''' </summary>
    Private _HoldReturnValues() As PayrollCodeInfo


    ''' <summary>
    ''' One line of the save result, all kept as text: district in 1-3, two 4-character years in
    ''' 4-11, an 80-character message in 12-91 and a 6-character total in 92-97.
    ''' </summary>
    Private Class SaveInformation
        Public District As String
        Public FromYear As String
        Public ToYear As String
        Public Message As String
        Public Total As String

        Public Sub New()
            District = ""
            FromYear = ""
            ToYear = ""
            Message = ""
            Total = ""
        End Sub

        Public Sub FromString(ByVal HoldRec As String)
            District = Mid(HoldRec, 1, 3)
            FromYear = Mid(HoldRec, 4, 4)
            ToYear = Mid(HoldRec, 8, 4)
            Message = Mid(HoldRec, 12, 80)
            Total = Mid(HoldRec, 92, 6)
        End Sub
    End Class
    ''' <summary>
    ''' Filled by ProcessSaveBonusCodeInfo and read only by the report in SaveData.
    ''' GetPayrollCodeInfo never touches it, so the reread after a save leaves it intact for the
    ''' report.
    ''' </summary>
    Private _HoldSaveInfo() As SaveInformation

    Private _ScreenTitle As String = ""
    ''' <summary>
    ''' _dtAllOptions holds every option code and serves as the option column's list, so any stored
    ''' code can be displayed. _dtOneOption holds only No copy and is swapped into the cell editor
    ''' alone, for districts with nothing to copy.
    ''' </summary>
    Private _dtAllOptions As New DataTable
    Private _dtOneOption As New DataTable
    ''' <summary>
    ''' Report printer reused across saves; its text is cleared before each report is built.
    ''' </summary>
    Private WithEvents inpMain As New TELTANORSystem.TELTANORInstaPrint
    ''' <summary>
    ''' Set by the two save buttons before they call SaveData. When True, SaveData skips rebuilding
    ''' the grid because the form is about to close.
    ''' </summary>
    Private _FormClosing As Boolean = False

    ''' <summary>
    ''' Grid column positions, which must match the order in which FormatMainGrid adds columns,
    ''' since cells and columns are looked up by these numbers. The hidden columns No, FromFY and
    ''' ToFY still occupy positions 1, 2 and 4.
    ''' </summary>
    Private Const CDist As Integer = 0
    Private Const CNo As Integer = 1
    Private Const CFromFY As Integer = 2
    Private Const CFromCodes As Integer = 3
    Private Const CToFY As Integer = 4
    Private Const CToCodes As Integer = 5
    Private Const COverlapping As Integer = 6
    Private Const COption As Integer = 7
    Private Const CLookup As Integer = 8
    Private Const CLookupAll As Integer = 9

    ''' <summary>
    ''' Takes the screen title from the node's text for message box captions. The other constructor
    ''' never sets _ScreenTitle, so it stays an empty string there.
    ''' </summary>
    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        MyBase.New(caller, referenceNode, reportReq)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _ScreenTitle = referenceNode.Text
        ' Add any initialization after the InitializeComponent() call.
        PerformStartupChores()
        ' The grid has no rows yet at this point. This call therefore unlocks the year combos and
        ' turns off save and bulk option buttons, subject to the write-access check.
        EnableDisableFields()
    End Sub

    Public Sub New(ByVal caller As Object, ByVal reportReq As Request)
        MyBase.New(caller, reportReq)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PerformStartupChores()
        EnableDisableFields()
    End Sub

    Public Property Caller() As Object
        Get
            Return _caller
        End Get
        Private Set(ByVal value As Object)
            _caller = value
        End Set
    End Property
    Public ReadOnly Property SSManager() As TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property

    ''' <summary>
    ''' Sends a copy request for every row whose option is not blank. When nothing is selected or
    ''' the server reports failure, it shows a message and returns False. On success it rebuilds the
    ''' grid unless the form is closing, shows a results report, and returns True even if the report
    ''' cannot be built.
    ''' </summary>
    Public Overrides Function SaveData() As Boolean
        Try
            ' Nothing is saved while the form mode is None.
            If Me.Mode = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE.None Then Return False

            SetFormDisplayStatus(Me, "Saving Data...")
            ' Commits any open cell edit, so an option just picked in the combo is in the table
            ' before the rows are read.
            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim LoadRec As New BonusCodeSaveBuffer
            Dim LastDist As Integer = -1
            With LoadRec
                For Each row As DataRow In _GridData_DataTable.Rows
                    Dim TestValue As String = ""
                    Try
                        ' A DBNull option reads as an empty string here. Only rows holding M, O or
                        ' R pass the test below.
                        TestValue = row.Item("gOption").ToString.Trim
                    Catch ex As Exception
                    End Try
                    If TestValue.Trim <> "" Then
                        ' LastDist counts up from -1, so after the loop it is the last index used,
                        ' and -1 means no row had an option. Two rows with options M and R give
                        ' Districts(0) and Districts(1) and leave LastDist at 1.
                        LastDist = LastDist + 1
                        .FromFY = cboFromFY.SelectedValue.ToString
                        .ToFY = cboToFY.SelectedValue.ToString
                        ReDim Preserve .Districts(LastDist)
                        .Districts(LastDist) = New BonusCodeSaveBuffer.DistrictData
                        With .Districts(LastDist)
                            ' District numbers go out as three digits, so 7 becomes 007; the
                            ' option is a single character.
                            .District = row.Item("gNo").ToString.PadLeft(3, "0")
                            .CopyOption = row.Item("gOption").ToString.PadRight(1, " ")
                        End With
                    End If
                Next
            End With
            If LastDist < 0 Then
                MsgBox("No records selected to update.", MsgBoxStyle.OkOnly, _ScreenTitle)
                SetFormDisplayStatus(Me, "Update failed.")
                Return False
            End If

            ' SaveBonusCodeInfo blocks until the server's reply ends, a timeout fires or the send
            ' fails.
            If SaveBonusCodeInfo(LoadRec) = False Then
                MsgBox(_DBErrorMessage, MsgBoxStyle.OkOnly, _ScreenTitle)
                SetFormDisplayStatus(Me, "Update failed.")
                Return False
            End If
            SetFormDisplayStatus(Me, "Update Successful.")

            ' The reread sets every option back to No copy and shows current counts. It uses only
            ' _HoldReturnValues, so _HoldSaveInfo is still available for the report below.
            If Not _FormClosing Then RereadAllRecords()

            'Print Report
            Try
                ' A blank save location falls back to a temp folder under the user data path.
                If inpMain.FileSaveLocation Is Nothing OrElse inpMain.FileSaveLocation.Trim = "" Then
                    inpMain.FileSaveLocation = TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser + "\temp\"
                End If
                inpMain.ClearText()
                inpMain.AddLine("                                Payroll Bonus Code Update Report", 0)
                inpMain.AddLine("", 0)
                Dim HoldDist As String = ""
                ' One report line per returned record: the message, a space, then the total
                ' right-aligned in six places. A total of 000042 prints as four spaces and 42, and
                ' a total that does not convert to an integer stays as received.
                For Each row As SaveInformation In _HoldSaveInfo
                    With row
                        ' A blank line separates groups of consecutive records with different
                        ' districts. HoldDist starts empty, so no blank line comes before the
                        ' first group.
                        If HoldDist <> .District AndAlso HoldDist <> "" Then inpMain.AddLine("", 0)
                        HoldDist = .District
                        Dim Hold As String = ""
                        Hold = Hold & row.Message & " "
                        Dim TmpValue As String = row.Total
                        Try
                            TmpValue = Convert.ToString(CType(row.Total, Integer)).PadLeft(6, " ")
                        Catch ex As Exception
                        End Try
                        Hold = Hold & TmpValue
                        inpMain.AddLine(Hold, 0)
                    End With
                Next
                ' Shows the finished report. Any error while building or showing it is swallowed,
                ' since the save itself has already gone through.
                inpMain.ShowInstaPrint(False)
            Catch ex As Exception
            End Try

            Return True
        Catch ex As Exception
            ' An unexpected error, such as a year combo with no selection, returns False without a
            ' message box.
            SetFormDisplayStatus(Me, "Update setup failed.")
            Return False
        End Try
    End Function
    Public Overrides Sub ClearForm()
    End Sub
    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub
    Public Overrides Sub CloseForm(ByVal caller As Object)
        Me.Close()
    End Sub
    ''' <summary>
    ''' These overrides have empty bodies, so the DeleteData functions return the default False.
    ''' </summary>
    Public Overrides Function DeleteData() As Boolean
    End Function
    Public Overrides Function DeleteData(ByVal data As Object) As Boolean
    End Function
    Public Overrides Sub DisplayData()
    End Sub
    Public Overrides Sub DisplayData(ByVal data As Object)
    End Sub
    Public Overrides Sub DisplayData(ByVal data As Object, ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
    End Sub
    ''' <summary>
    ''' Relies on the status strip manager that PerformStartupChores creates in both constructors.
    ''' </summary>
    Public Overrides Sub DisplayStatus(ByVal msg As String)
        SSManager.setStatusMessage(msg)
    End Sub
    ''' <summary>
    ''' Builds the grid table and columns and binds them; the form is disabled meanwhile so no user
    ''' input reaches a half-built grid. It needs LoadDropdowns to run first, because FormatMainGrid
    ''' reads the year combos for headers and the option column needs its list.
    ''' </summary>
    Private Sub SetupForm()
        Me.Enabled = False
        ClearForm()
        SetupDataSetForItemRecords()
        FormatMainGrid()
        _GridBindingSource.DataSource = _GridData_DataTable
        grdMain.DataSource = _GridData_DataTable
        grdMain.ReadOnly = False
        ' Widening by one pixel and back puts the grid through a resize, refreshing its layout
        ' after binding.
        grdMain.Width = grdMain.Width + 1
        grdMain.Width = grdMain.Width - 1
        EnableDisableFields()
        Me.Enabled = True
    End Sub
    Public Overrides Sub GetData(ByVal parms As Object)
        GetData()
    End Sub
    ''' <summary>
    ''' Flips the enabled state of each top-level control whose state equals onhold. True disables
    ''' the enabled ones, and False enables the disabled ones, including any that were disabled
    ''' before the hold. Per-control errors are ignored.
    ''' </summary>
    Private Sub FormHolding(ByVal onhold As Boolean)
        For Each ctrl As Control In Me.Controls
            If ctrl.Enabled = onhold Then
                Try
                    ctrl.Enabled = Not onhold
                Catch ex As Exception
                End Try
            End If
        Next
        If Not onhold Then SetFormMode()
    End Sub

    Public Overrides Property HatchColor As System.Drawing.Color
        Get

        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property
    Public Overrides Sub SetFormMode()
    End Sub
    Public Overrides Sub SetFormMode(ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
    End Sub
    Public Overrides Function ValidateData() As Boolean
        Return True
    End Function
    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function
    Public Overrides Sub DisplayInfo(ByVal str As String)
        Me.Text = str
    End Sub

    ''' <summary>
    ''' Order matters: dropdowns first, then the grid (see SetupForm), then the saved window
    ''' settings.
    ''' </summary>
    Private Sub frmBCCOPY_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        grdMain.FileSaveLocation = TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser + "\temp\"
        LoadDropdowns()
        SetupForm()
        Call TELTANORNetBase.SaveCustomSettings.LoadFormSettings(Me, 1117, 650, "")
    End Sub
    Private Sub frmBCCOPY_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call TELTANORNetBase.SaveCustomSettings.SaveFormSettings(Me, "")
        ' Grid layout is saved under frmBCCOPYGrid, the same key FormatMainGrid loads from.
        Call TELTANORNetBase.SaveCustomSettings.SaveGridSettings(grdMain, True, True, True, "frmBCCOPYGrid")
    End Sub
    Private Sub frmBCCOPY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Any key press clears the status message.
        Try : DisplayStatus(Nothing) : Catch ex As Exception : End Try
    End Sub
    Private Sub frmBCCOPY_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        UpdateFormCaption(Me, TELTANORClass.UserDiNo, _ScreenTitle)
    End Sub
    Private Sub frmBCCOPY_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        UpdateFormCaption(Me, TELTANORClass.UserDiNo, _ScreenTitle)
    End Sub
    ''' <summary>
    ''' Handles both year combos, keeping the two count column headers in step with the selected
    ''' years. Errors while the combos are still being filled are ignored.
    ''' </summary>
    Private Sub cboFromFY_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFromFY.SelectedIndexChanged, cboToFY.SelectedIndexChanged
        Try
            grdMain.Columns("FromCodes").HeaderText = "FY " & cboFromFY.SelectedValue.ToString & " Count"
            grdMain.Columns("ToCodes").HeaderText = "FY " & cboToFY.SelectedValue.ToString & " Count"
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rejects only identical years, so a From year later than the To year passes. It shows its own
    ''' message, so callers just return on False.
    ''' </summary>
    Private Function IsValidFY() As Boolean
        Try
            If cboFromFY.SelectedValue.ToString = cboToFY.SelectedValue.ToString Then
                MsgBox("The From/To year cannot be the same.", MsgBoxStyle.Information, _ScreenTitle)
                Return False
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' When an option cell starts editing, a district whose source-year count is above zero gets
    ''' all four options; otherwise it gets only No copy. A count that is blank or not a number
    ''' counts as zero, so a count of 0 offers only No copy. Only the editor's list changes, not the
    ''' column's.
    ''' </summary>
    Private Sub grdMain_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdMain.EditingControlShowing
        Try
            Dim Column As Integer = grdMain.GetCurrentColumn
            If Column = COption Then
                Try
                    Dim combo As DataGridViewComboBoxEditingControl = e.Control
                    Dim i As Integer = 0
                    Try
                        i = CType(grdMain.GetCellValue(CFromCodes, grdMain.GetCurrentRow), Integer)
                    Catch ex As Exception
                    End Try
                    If i > 0 Then
                        combo.DataSource = _dtAllOptions
                    Else
                        combo.DataSource = _dtOneOption
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Enter in the Lookup column opens the duplicates view for the current row, and Enter in the
    ''' LookupAll column opens the full view. The wait-cursor check blocks a second launch while a
    ''' dialog is open.
    ''' </summary>
    Private Sub grdMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grdMain.KeyDown
        If e.KeyValue = Keys.Enter Then
            If grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
                Try
                    If Me.Cursor = Cursors.WaitCursor Then Return
                    Me.Cursor = Cursors.WaitCursor

                    LaunchLookup(True)
                Catch ex As Exception
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
            If grdMain.ColIndex = grdMain.Columns(CLookupAll).Index Then
                Try
                    If Me.Cursor = Cursors.WaitCursor Then Return
                    Me.Cursor = Cursors.WaitCursor

                    LaunchLookup(False)
                    Return
                Catch ex As Exception
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like the Enter key: a click that leaves the current cell in either lookup column opens
    ''' the matching detail dialog.
    ''' </summary>
    Private Sub grdMain_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grdMain.MouseClick
        If grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
            Try
                If Me.Cursor = Cursors.WaitCursor Then Return
                Me.Cursor = Cursors.WaitCursor

                LaunchLookup(True)
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        If grdMain.ColIndex = grdMain.Columns(CLookupAll).Index Then
            Try
                If Me.Cursor = Cursors.WaitCursor Then Return
                Me.Cursor = Cursors.WaitCursor

                LaunchLookup(False)
                Return
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sets option M on every row whose source-year count is above zero and leaves the other rows
    ''' as they are. Select with the filter TRUE and CurrentRows returns an array of all rows that
    ''' are not deleted, so each one can take a new value.
    ''' </summary>
    Private Sub tsbMergeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMergeAll.Click, tsmMergeAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            ' Commits any open cell edit before the bulk change is applied.
            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)
            Dim row() As DataRow = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each r As DataRow In row
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CType(r.Item("gFromCodes"), Integer)
                Catch ex As Exception
                End Try
                If FromCodes > 0 Then
                    r.Item("gOption") = "M"
                End If
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Works like Merge All but sets option O.
    ''' </summary>
    Private Sub tsbOverwriteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOverwriteAll.Click, tsmOverwriteAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)
            Dim row() As DataRow = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each r As DataRow In row
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CType(r.Item("gFromCodes"), Integer)
                Catch ex As Exception
                End Try
                If FromCodes > 0 Then
                    r.Item("gOption") = "O"
                End If
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Works like Merge All but sets option R.
    ''' </summary>
    Private Sub tsbReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReplaceAll.Click, tsmReplaceAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)
            Dim row() As DataRow = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each r As DataRow In row
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CType(r.Item("gFromCodes"), Integer)
                Catch ex As Exception
                End Try
                If FromCodes > 0 Then
                    r.Item("gOption") = "R"
                End If
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Resets every current row to No copy, whatever its counts.
    ''' </summary>
    Private Sub tsbClearOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClearOption.Click, tsmClearOption.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)
            Dim row() As DataRow = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each r As DataRow In row
                r.Item("gOption") = ""
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds the district chosen in cboDistrict with fresh counts, unless a row with the same
    ''' district name is already listed. The new row starts at No copy.
    ''' </summary>
    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            If Not IsValidFY() Then Return

            Dim sDist As String = cboDistrict.SelectedValue.ToString
            Dim sDistName As String = _DistrictRecord.Item(sDist)
            ' Single quotes are doubled so the name can sit inside the quoted row-filter literal;
            ' each ' becomes ''.
            sDistName = sDistName.Replace("'", "''")
            Dim TempWhere As String = "gDistrict = '" & sDistName & "'"
            ' Duplicates are detected by district name, not by number.
            Dim DistDuplicates As Integer = (New DataView(_GridData_DataTable, TempWhere, "gDistrict", DataViewRowState.CurrentRows)).Count
            If DistDuplicates = 0 Then

                'get data
                Dim LoadRec As New PayrollCodeInfoBuffer
                With LoadRec
                    .FromFY = cboFromFY.SelectedValue.ToString
                    .ToFY = cboToFY.SelectedValue.ToString
                    ReDim .Districts(0)
                    .Districts(0) = sDist
                End With
                ' Asks the server for counts for this one district. On a server failure or timeout
                ' nothing is added and no message is shown.
                GetPayrollCodeInfo(LoadRec)
                If Not _DBErrorSuccess Then Return

                Dim NewRow = _GridData_DataTable.NewRow()

                'get data saved as single district
                NewRow.Item("gDistrict") = _DistrictRecord.Item(sDist)
                NewRow.Item("gNo") = sDist.PadLeft(3, "0")
                NewRow.Item("gFromFY") = cboFromFY.SelectedValue.ToString
                NewRow.Item("gToFY") = cboToFY.SelectedValue.ToString
                NewRow.Item("gOption") = ""
                ' The reply is matched by three-digit number. If no record matches, the three
                ' count cells stay empty.
                For i As Integer = 0 To UBound(_HoldReturnValues)
                    If _HoldReturnValues(i).District = sDist.PadLeft(3, "0") Then
                        NewRow.Item("gFromCodes") = _HoldReturnValues(i).FromCodes
                        NewRow.Item("gToCodes") = _HoldReturnValues(i).ToCodes
                        NewRow.Item("gOverlapping") = _HoldReturnValues(i).Overlapping
                        Exit For
                    End If
                Next
                ' Captions shown in the button cells; which column was hit decides what
                ' LaunchLookup opens.
                NewRow.Item("gLookup") = "Duplicates"
                NewRow.Item("gLookupAll") = "All"
                _GridData_DataTable.Rows.Add(NewRow)
            End If
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the first row whose district name matches the combo's district. Exit For ends the
    ''' loop at once, because Delete on a row added since the table was built can remove it from the
    ''' collection being enumerated.
    ''' </summary>
    Private Sub btnRemoveSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSingle.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            Dim sDist As String = _DistrictRecord.Item(cboDistrict.SelectedValue.ToString)
            For Each Record As DataRow In _GridData_DataTable.Rows
                If Record.Item("gDistrict").ToString = sDist Then
                    Record.Delete()
                    Exit For
                End If
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    ''' <summary>
    ''' Validates years and range, then asks the server for counts across the typed district range.
    ''' It adds a row for each returned district that is not listed yet and that the user has access
    ''' to; new rows start at No copy.
    ''' </summary>
    Private Sub btnAddRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRange.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            If Not IsValidFY() Then Return
            If Not ValidRange() Then Return

            Dim LoadRec As New PayrollCodeInfoBuffer
            With LoadRec
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString
                .UseRange = True
                .FromRange = txtFrom.Text 'from district#
                .ToRange = txtTo.Text     'to district#
            End With
            GetPayrollCodeInfo(LoadRec)
            If Not _DBErrorSuccess Then Return

            'current district must be between those values
            For Each CodeInfo As PayrollCodeInfo In _HoldReturnValues
                ' Rows come from the server reply rather than the district list, so only districts
                ' the server returns can be added.
                Dim sDistName As String = _DistrictRecord.Item(CodeInfo.District)
                sDistName = sDistName.Replace("'", "''")
                Dim TempWhere As String = "gDistrict = '" & sDistName & "'"
                Dim DistDuplicates As Integer = (New DataView(_GridData_DataTable, TempWhere, "gDistrict", DataViewRowState.CurrentRows)).Count
                If DistDuplicates = 0 AndAlso _DistrictRecord.HasDistrictAccess(CodeInfo.District) Then
                    Dim NewRow = _GridData_DataTable.NewRow()
                    NewRow.Item("gDistrict") = _DistrictRecord.Item(CodeInfo.District)
                    'get data saved as range district
                    NewRow.Item("gNo") = CodeInfo.District.PadLeft(3, "0")
                    NewRow.Item("gFromFY") = cboFromFY.SelectedValue.ToString
                    NewRow.Item("gToFY") = cboToFY.SelectedValue.ToString
                    NewRow.Item("gOption") = ""
                    NewRow.Item("gFromCodes") = CodeInfo.FromCodes
                    NewRow.Item("gToCodes") = CodeInfo.ToCodes
                    NewRow.Item("gOverlapping") = CodeInfo.Overlapping
                    NewRow.Item("gLookup") = "Duplicates"
                    NewRow.Item("gLookupAll") = "All"
                    _GridData_DataTable.Rows.Add(NewRow)
                End If
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    ''' <summary>
    ''' Removes listed rows whose number falls in the typed range, compared as three digits; From 5
    ''' and To 12 checks 005 through 012. Select returns an array, so removing its rows from the
    ''' table does not disturb the loop.
    ''' </summary>
    Private Sub btnRemoveRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRange.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            ' No year check here, since removing rows needs no server call.
            If Not ValidRange() Then Return
            For i As Integer = CType(txtFrom.Text, Integer) To CType(txtTo.Text, Integer)
                Dim Row() As DataRow = _GridData_DataTable.Select("gNo = '" & i.ToString.PadLeft(3, "0") & "'")
                For j As Integer = 0 To Row.Length - 1
                    _GridData_DataTable.Rows.Remove(Row(j))
                Next
            Next
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    ''' <summary>
    ''' Requests counts for every district in the district table in one call. It then adds the
    ''' districts that are not already listed and that the user has access to.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            If Not IsValidFY() Then Return

            'get data
            Dim LoadRec As New PayrollCodeInfoBuffer
            With LoadRec
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString
                'loop tru all districts to be used
                Dim iCount As Integer = -1
                ' Each district becomes a one-district span in the request; see
                ' PayrollCodeInfoBuffer.ToString.
                For Each drTable As DataRow In _DistrictRecord.DistrictDataTable.Rows
                    iCount = iCount + 1
                    ReDim Preserve .Districts(iCount)
                    .Districts(iCount) = CType(drTable.Item("No"), String).PadLeft(3, "0")
                Next
            End With
            GetPayrollCodeInfo(LoadRec)
            If Not _DBErrorSuccess Then Return


            For Each r As DataRow In _DistrictRecord.DistrictDataTable.Rows
                Dim sDistName As String = _DistrictRecord.Item(CType(r.Item("No"), String))
                sDistName = sDistName.Replace("'", "''")
                Dim TempWhere As String = "gDistrict = '" & sDistName & "'"
                Dim DistDuplicates As Integer = (New DataView(_GridData_DataTable, TempWhere, "gDistrict", DataViewRowState.CurrentRows)).Count
                If DistDuplicates = 0 AndAlso _DistrictRecord.HasDistrictAccess(CType(r.Item("No"), String)) Then
                    Dim NewRow = _GridData_DataTable.NewRow()

                    'get data to be used for processing
                    NewRow.Item("gDistrict") = _DistrictRecord.Item(CType(r.Item("No"), String))
                    NewRow.Item("gNo") = CType(r.Item("No"), String).PadLeft(3, "0")
                    NewRow.Item("gFromFY") = cboFromFY.SelectedValue.ToString
                    NewRow.Item("gToFY") = cboToFY.SelectedValue.ToString
                    NewRow.Item("gOption") = ""
                    ' Same three-digit match as Add Single; with no matching record the count
                    ' cells stay empty.
                    For i As Integer = 0 To UBound(_HoldReturnValues)
                        If _HoldReturnValues(i).District = CType(r.Item("No"), String).PadLeft(3, "0") Then
                            NewRow.Item("gFromCodes") = _HoldReturnValues(i).FromCodes
                            NewRow.Item("gToCodes") = _HoldReturnValues(i).ToCodes
                            NewRow.Item("gOverlapping") = _HoldReturnValues(i).Overlapping
                            Exit For
                        End If
                    Next
                    NewRow.Item("gLookup") = "Duplicates"
                    NewRow.Item("gLookupAll") = "All"
                    _GridData_DataTable.Rows.Add(NewRow)
                End If
            Next

        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    ''' <summary>
    ''' Clear empties the table, and with no rows left EnableDisableFields unlocks the year combos.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            'delete rows
            _GridData_DataTable.Clear()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub
    Private Sub tsbGridOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tsbGridOutput.Click, tsmGridOutput.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            grdMain.OutputGrid()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tsbSave.Click, tsmSave.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            ' The form stays open, so SaveData rebuilds the grid after a successful save.
            _FormClosing = False
            SaveData()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub tsbSaveClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveClose.Click, tsmSaveClose.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            ' Skips the rebuild. The form closes only when SaveData returns True, so a failed save
            ' leaves the form open with its rows.
            _FormClosing = True
            If Not SaveData() Then Return
            CloseForm(Me)
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tsbClose.Click, tsmClose.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            CloseForm(Me)
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub tsbPrintForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintForm.Click, tsmPrintForm.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Return
            Me.Cursor = Cursors.WaitCursor

            TELTANORFormPrinter.PrintForm(Me, True, True)
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from fresh server counts for the districts currently listed. On success all
    ''' rows are removed and re-created, so every option returns to "No copy"; a failed reread leaves
    ''' the grid as it was.
    ''' </summary>
    Private Sub RereadAllRecords()
        Try
            'get data, used to set state, must be valid
            'get data
            Dim LoadRec As New PayrollCodeInfoBuffer
            With LoadRec
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString
                'loop tru all districts in dataview
                Dim iCount As Integer = -1
                ' Every listed district is requested again, including rows with no option chosen,
                ' so the rebuilt list holds those of the same districts the server returns.
                For Each r As DataRow In _GridData_DataTable.Rows
                    iCount = iCount + 1
                    ReDim Preserve .Districts(iCount)
                    .Districts(iCount) = CType(r.Item("gNo"), String).PadLeft(3, "0")
                Next
            End With
            GetPayrollCodeInfo(LoadRec)
            Try
                If _DBErrorSuccess Then _GridData_DataTable.Clear()
            Catch ex As Exception
            End Try


            If _DBErrorSuccess Then
                For Each CodeInfo As PayrollCodeInfo In _HoldReturnValues
                    ' Districts the user has no access to are left out of the rebuilt list.
                    If _DistrictRecord.HasDistrictAccess(CodeInfo.District) Then
                        Dim NewRow = _GridData_DataTable.NewRow()
                        NewRow.Item("gDistrict") = _DistrictRecord.Item(CodeInfo.District)
                        NewRow.Item("gNo") = CodeInfo.District.PadLeft(3, "0")
                        NewRow.Item("gFromFY") = cboFromFY.SelectedValue.ToString
                        NewRow.Item("gToFY") = cboToFY.SelectedValue.ToString
                        NewRow.Item("gOption") = ""
                        NewRow.Item("gFromCodes") = CodeInfo.FromCodes
                        NewRow.Item("gToCodes") = CodeInfo.ToCodes
                        NewRow.Item("gOverlapping") = CodeInfo.Overlapping
                        NewRow.Item("gLookup") = "Duplicates"
                        NewRow.Item("gLookupAll") = "All"
                        _GridData_DataTable.Rows.Add(NewRow)
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            EnableDisableFields()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the district number and both years from the current row's hidden cells and opens the
    ''' detail dialog modally. Overlapping is True from the Duplicates column and False from the All
    ''' column. An unreadable cell is passed on as an empty string, and the dialog is disposed once
    ''' closed.
    ''' </summary>
    Private Sub LaunchLookup(ByVal Overlapping As Boolean)
        Try
            Dim Dist As String = ""
            Try
                Dist = grdMain.GetCellValue(CNo, grdMain.GetCurrentRow).ToString
            Catch ex As Exception
            End Try
            Dim FromFY As String = ""
            Try
                FromFY = grdMain.GetCellValue(CFromFY, grdMain.GetCurrentRow).ToString
            Catch ex As Exception
            End Try
            Dim ToFY As String = ""
            Try
                ToFY = grdMain.GetCellValue(CToFY, grdMain.GetCurrentRow).ToString
            Catch ex As Exception
            End Try

            Dim Lookup As New frmBCCOPYDetail(_ScreenTitle, Dist, FromFY, ToFY, Overlapping)
            Lookup.ShowDialog(Me)
            Lookup.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With rows listed, the save and bulk option buttons are on and the year combos are locked,
    ''' because every row already carries the years it was fetched with; with no rows it is the
    ''' reverse. The write-access check then overrides both cases, turning all of them off, year
    ''' combos included.
    ''' </summary>
    Private Sub EnableDisableFields()
        If grdMain.RowCount > 0 Then
            tsbSave.Enabled = True
            tsbSaveClose.Enabled = True
            tsmSave.Enabled = True
            tsmSaveClose.Enabled = True
            tsbClearOption.Enabled = True
            tsbMergeAll.Enabled = True
            tsbReplaceAll.Enabled = True
            tsbOverwriteAll.Enabled = True
            cboFromFY.Enabled = False
            cboToFY.Enabled = False
        Else
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
            tsbClearOption.Enabled = False
            tsbMergeAll.Enabled = False
            tsbReplaceAll.Enabled = False
            tsbOverwriteAll.Enabled = False
            cboFromFY.Enabled = True
            cboToFY.Enabled = True
        End If

        If Not TELTANORNetBase.TELTANORGlobal.GlobalWriteAccess Or Not _
        CurrReferenceLinkNode.Writable Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
            tsbClearOption.Enabled = False
            tsbMergeAll.Enabled = False
            tsbReplaceAll.Enabled = False
            tsbOverwriteAll.Enabled = False
            cboFromFY.Enabled = False
            cboToFY.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Both bounds must be numeric and From must be strictly less than To, so From 10 with To 10 is
    ''' refused. Each failure shows a message and moves focus to the box at fault.
    ''' </summary>
    Private Function ValidRange() As Boolean
        Try
            If Not IsNumeric(txtFrom.Text) Then
                MsgBox("The from range must be a numeric value.", MsgBoxStyle.Information, _ScreenTitle)
                txtFrom.Focus()
                Return False
            End If
            If Not IsNumeric(txtTo.Text) Then
                MsgBox("The to range must be a numeric value.", MsgBoxStyle.Information, _ScreenTitle)
                txtTo.Focus()
                Return False
            End If
            If CType(txtFrom.Text, Integer) >= CType(txtTo.Text, Integer) Then
                MsgBox("TO range value must be larger than the FROM range value.", MsgBoxStyle.Information, _ScreenTitle)
                txtFrom.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "data"
    ''' <summary>
    ''' Called from both constructors before the form loads. It creates the status strip manager
    ''' that DisplayStatus relies on.
    ''' </summary>
    Private Sub PerformStartupChores()
        'Toolbar Icons
        SetupToolbarAndMenus()

        'Create the status strip object
        _SSManager = New TELTANORStatusStripManager(Me)

        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.CustomMessages, TELTANOREnumerations.DATA_FORM_MODE.EditMode)

    End Sub

    ''' <summary>
    ''' Only sets tooltips and icons, giving each toolbar button and its menu item the same icon.
    ''' </summary>
    Private Sub SetupToolbarAndMenus()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")
        tsbSave.ToolTipText = "Save [F9]" : tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]" : tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]" : tsbSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsbPrintForm.ToolTipText = "Print this Form [F11]" : tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        tsmSave.ToolTipText = "Save" : tsmSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsmSaveClose.ToolTipText = "Save and Close" : tsmSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsmPrintForm.ToolTipText = "Print this Form" : tsmPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsmClose.ToolTipText = "Close this Form" : tsmClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

        tsbOverwriteAll.ToolTipText = "Overwrite All [Ctrl + F7]" : tsbOverwriteAll.Image = TELTANORGlobal.GetTELTANORIcon("icoOPEN24").ToBitmap
        tsmOverwriteAll.ToolTipText = "Overwrite All District" : tsmOverwriteAll.Image = TELTANORGlobal.GetTELTANORIcon("icoOPEN24").ToBitmap
        tsbMergeAll.ToolTipText = "Merge All[Ctrl + F6]" : tsbMergeAll.Image = TELTANORGlobal.GetTELTANORIcon("icoCLOSEALLOPEN24").ToBitmap
        tsmMergeAll.ToolTipText = "Merge All" : tsmMergeAll.Image = TELTANORGlobal.GetTELTANORIcon("icoCLOSEALLOPEN24").ToBitmap
        tsbReplaceAll.ToolTipText = "Replace All [Ctrl + F8]" : tsbReplaceAll.Image = TELTANORGlobal.GetTELTANORIcon("icoDeleteReqn_24").ToBitmap
        tsmReplaceAll.ToolTipText = "Replace All" : tsmReplaceAll.Image = TELTANORGlobal.GetTELTANORIcon("icoDeleteReqn_24").ToBitmap

        tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]" : tsbGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap
        tsmGridOutput.ToolTipText = "Grid Output" : tsmGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap
        tsbClearOption.ToolTipText = "Clear Option [F3]" : tsbClearOption.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
        tsmClearOption.ToolTipText = "Clear Option" : tsmClearOption.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
    End Sub

    ''' <summary>
    ''' Fills the district list, both year lists and both option lists. Each part has its own Try,
    ''' so a failure in one does not stop the others.
    ''' </summary>
    Private Sub LoadDropdowns()
        'District Dropdown
        Try
            cboDistrict.DataSource = _DistrictRecord.DistrictDropdown(False, True)
            cboDistrict.DisplayMember = "Display"
            cboDistrict.ValueMember = "No"
            ' Preselects the user's own district.
            cboDistrict.SelectedValue = TELTANORClass.UserDiNo
        Catch ex As Exception
        End Try

        'from fy
        Try
            Dim FromFY As New DataTable("FromFYDataSet")
            FromFY.Clear()
            Try
                FromFY.Columns.Add("No", Type.GetType("System.String"))
                FromFY.Columns.Add("Display", Type.GetType("System.String"))
            Catch ex As Exception
            End Try
            Dim holdYear As Integer = 1994
            Dim dr As DataRow
            ' holdYear is incremented before use, so the 100 entries run from 1995 to 2094. The To
            ' list below is built the same way.
            For i As Integer = 0 To 99
                holdYear = holdYear + 1
                dr = FromFY.NewRow
                dr("No") = holdYear.ToString
                dr("Display") = holdYear.ToString
                FromFY.Rows.Add(dr)
            Next
            With cboFromFY
                .DataSource = FromFY
                .DisplayMember = "Display"
                .ValueMember = "No"
                .SelectedValue = getFullYear(TELTANORClass.UserYear.ToString)
            End With
        Catch ex As Exception
        End Try

        'to fy
        Try
            Dim ToFY As New DataTable("ToFYDataSet")
            ToFY.Clear()
            Try
                ToFY.Columns.Add("No", Type.GetType("System.String"))
                ToFY.Columns.Add("Display", Type.GetType("System.String"))
            Catch ex As Exception
            End Try
            Dim holdYear As Integer = 1994
            Dim dr As DataRow
            For i As Integer = 0 To 99
                holdYear = holdYear + 1
                dr = ToFY.NewRow
                dr("No") = holdYear.ToString
                dr("Display") = holdYear.ToString
                ToFY.Rows.Add(dr)
            Next
            With cboToFY
                .DataSource = ToFY
                .DisplayMember = "Display"
                .ValueMember = "No"
                ' The default To year is the user's year plus one, padded to two digits before
                ' getFullYear; 8 gives 09.
                .SelectedValue = getFullYear((CType(TELTANORClass.UserYear.ToString, Integer) + 1).ToString.PadLeft(2, "0"))
            End With
        Catch ex As Exception
        End Try

        'grid option dropdown 
        Try
            With _dtAllOptions
                .Clear()
                .Columns.Add("No", Type.GetType("System.String"))
                .Columns.Add("Display", Type.GetType("System.String"))
                Dim dr As DataRow
                ' The code is what gets stored in gOption and sent to the server. The blank code
                ' is No copy, and rows holding it are never sent.
                dr = .NewRow : dr("No") = "" : dr("Display") = "No copy" : .Rows.Add(dr)
                dr = .NewRow : dr("No") = "M" : dr("Display") = "Merge data, don’t overwrite duplicates" : .Rows.Add(dr)
                dr = .NewRow : dr("No") = "O" : dr("Display") = "Merge data, overwrite duplicates" : .Rows.Add(dr)
                dr = .NewRow : dr("No") = "R" : dr("Display") = "Replace all" : .Rows.Add(dr)
                ' The column uses the full list so every stored code has display text, even in
                ' rows whose editor offers only No copy.
                With _OptionCol
                    .DataSource = _dtAllOptions
                    .ValueMember = "No"
                    .DisplayMember = "Display"
                End With
            End With
        Catch ex As Exception
        End Try

        'grid option dropdown 
        Try
            With _dtOneOption
                .Clear()
                .Columns.Add("No", Type.GetType("System.String"))
                .Columns.Add("Display", Type.GetType("System.String"))
                Dim dr As DataRow
                dr = .NewRow : dr("No") = "" : dr("Display") = "No copy" : .Rows.Add(dr)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates a fresh table with ten string columns. The grid's DataPropertyName values and all
    ''' row code in this class use these names. On any error the table is set to Nothing.
    ''' </summary>
    Friend Sub SetupDataSetForItemRecords()
        Try
            'Clear dataTables
            _GridData_DataTable = New DataTable

            Dim col1 As DataColumn
            col1 = New DataColumn
            col1.ColumnName = "gDistrict"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gNo"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gFromFY"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gFromCodes"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gToFY"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gToCodes"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gOverlapping"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gOption"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gLookup"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            col1 = New DataColumn
            col1.ColumnName = "gLookupAll"
            col1.DataType = Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(col1)

            _GridData_DataTable.AcceptChanges()
        Catch ex As Exception
            _GridData_DataTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' AutoGenerateColumns is off, so only these columns show, each bound to a table column by
    ''' DataPropertyName. Columns are added in the order of the position constants. The option and
    ''' lookup columns are added without names, so they are named through those constants first.
    ''' </summary>
    Private Sub FormatMainGrid()
        With grdMain
            .AutoGenerateColumns = False

            'Format Grid
            .GridFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)
            .HeaderFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)

            .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            'Position
            .Columns.Add("Dist", "Dist")
            .Columns("Dist").HeaderText = "District"
            .Columns("Dist").Width = 250
            .Columns("Dist").ReadOnly = True
            .Columns("Dist").Visible = True
            .Columns("Dist").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Dist").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Dist").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Dist").DataPropertyName = "gDistrict"

            .Columns.Add("No", "No")
            .Columns("No").HeaderText = "No"
            .Columns("No").Width = 50
            .Columns("No").ReadOnly = True
            .Columns("No").Visible = False
            .Columns("No").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("No").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("No").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("No").DataPropertyName = "gNo"

            .Columns.Add("FromFY", "FromFY")
            .Columns("FromFY").HeaderText = "From FY"
            .Columns("FromFY").Width = 80
            .Columns("FromFY").ReadOnly = True
            .Columns("FromFY").Visible = False
            .Columns("FromFY").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("FromFY").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("FromFY").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FromFY").DataPropertyName = "gFromFY"

            .Columns.Add("FromCodes", "FromCodes")
            Try
                ' The header shows the selected source year, and falls back to a placeholder when
                ' nothing is selected yet.
                .Columns("FromCodes").HeaderText = "FY " & cboFromFY.SelectedValue.ToString & " Count"
            Catch ex As Exception
                .Columns("FromCodes").HeaderText = "FY #### Count"
            End Try
            .Columns("FromCodes").Width = 90
            .Columns("FromCodes").ReadOnly = True
            .Columns("FromCodes").Visible = True
            .Columns("FromCodes").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("FromCodes").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("FromCodes").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FromCodes").DataPropertyName = "gFromCodes"

            .Columns.Add("ToFY", "ToFY")
            .Columns("ToFY").HeaderText = "To FY"
            .Columns("ToFY").Width = 80
            .Columns("ToFY").ReadOnly = True
            .Columns("ToFY").Visible = False
            .Columns("ToFY").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("ToFY").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("ToFY").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("ToFY").DataPropertyName = "gToFY"

            .Columns.Add("ToCodes", "ToCodes")
            Try
                .Columns("ToCodes").HeaderText = "FY " & cboToFY.SelectedValue.ToString & " Count"
            Catch ex As Exception
                .Columns("ToCodes").HeaderText = "FY #### Count"
            End Try
            .Columns("ToCodes").Width = 90
            .Columns("ToCodes").ReadOnly = True
            .Columns("ToCodes").Visible = True
            .Columns("ToCodes").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("ToCodes").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("ToCodes").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("ToCodes").DataPropertyName = "gToCodes"

            .Columns.Add("Overlapping", "Overlapping")
            .Columns("Overlapping").HeaderText = "Duplicate Count"
            .Columns("Overlapping").Width = 90
            .Columns("Overlapping").ReadOnly = True
            .Columns("Overlapping").Visible = True
            .Columns("Overlapping").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Overlapping").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Overlapping").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Overlapping").DataPropertyName = "gOverlapping"

            .Columns.Add(_OptionCol)
            .Columns(COption).Name = "Option"
            .Columns(COption).HeaderText = "Option"
            .Columns("Option").Width = 300
            .Columns("Option").ReadOnly = False
            .Columns("Option").Visible = True
            .Columns("Option").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Option").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Option").DataPropertyName = "gOption"

            .Columns.Add(_LookupCol)
            .Columns(CLookup).Name = "Lookup"
            .Columns(CLookup).HeaderText = "Lookup"
            .Columns("Lookup").Width = 100
            .Columns("Lookup").ReadOnly = False
            .Columns("Lookup").Visible = True
            .Columns("Lookup").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").DataPropertyName = "gLookup"

            .Columns.Add(_LookupAllCol)
            .Columns(CLookupAll).Name = "LookupAll"
            .Columns(CLookupAll).HeaderText = "Lookup"
            .Columns("LookupAll").Width = 100
            .Columns("LookupAll").ReadOnly = False
            .Columns("LookupAll").Visible = True
            .Columns("LookupAll").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LookupAll").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LookupAll").DataPropertyName = "gLookupAll"
        End With

        ' Saved layout, stored under the same key used when closing, is applied last, over these
        ' defaults.
        SaveCustomSettings.LoadGridSettings(grdMain, True, True, False, "frmBCCOPYGrid")
    End Sub

    ''' <summary>
    ''' Sends one counts request and blocks until the reply ends. Results land in _HoldReturnValues,
    ''' and success goes to _DBErrorSuccess, which is also returned. Because the flag starts as
    ''' False, a timeout or a failed send returns False.
    ''' </summary>
    Friend Function GetPayrollCodeInfo(ByVal Buffer As PayrollCodeInfoBuffer) As Boolean
        _DBErrorMessage = ""
        _DBErrorSuccess = False

        Dim strInfo As String = Buffer.ToString
        ' Waits for any earlier request holding the shared flag to finish before taking it.
        ' DoEvents keeps the window responsive, which is why the UI handlers guard on the wait
        ' cursor.
        Do While _IsProcessing
            Application.DoEvents()
        Loop

        _IsProcessing = True
        _SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        _SCB.ResetRecords()
        _SCB.SuppressStatus = True
        AddHandler _SCB.NotifyProcessCommand, AddressOf ProcessGetPayrollCodeInfo   'Connects ProcessGetPayrollCodeInfo to NotifyProcessCommand
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout   'Connects HandleTimeout to NotifyServerTimeout

        Try
            _MySocket = _MySocketProxy
            _MySocket.TaskInfo = New ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
            ' Command 08 with option 01 is the counts request; ProcessGetPayrollCodeInfo accepts
            ' only replies carrying that same pair.
            _MySocket.CommandInfo = New ServerCommandInfo(_MySocket.TaskInfo, "08", "01", "00", "N", strInfo)
            _MySocket.SendCommand(_MySocket.TaskInfo, _MySocket.CommandInfo)
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are removed below.
            _DBErrorMessage = ex.Message
            _IsProcessing = False
        End Try

        ' _IsProcessing is cleared only by a closing status in ProcessGetPayrollCodeInfo, by
        ' HandleTimeout or by a failed send. Until then this loop keeps pumping messages.
        Do While _IsProcessing
            Application.DoEvents()
        Loop

        Try : RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessGetPayrollCodeInfo : Catch ex As Exception : End Try 'Disconnects ProcessGetPayrollCodeInfo from NotifyProcessCommand
        Try : RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout : Catch ex As Exception : End Try  'Disconnects HandleTimeout from NotifyServerTimeout
        Return _DBErrorSuccess
    End Function
    ''' <summary>
    ''' Reply handler for the counts request. Status 01 starts a result set, 02 carries records and
    ''' 03 ends with success. Status 04 or any other ends with failure and uses the reply text as
    ''' the message. Only 03, 04 and other statuses clear _IsProcessing, which releases the wait
    ''' loop.
    ''' </summary>
    Private Sub ProcessGetPayrollCodeInfo(ByVal sender As Object, ByRef MH As TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, _
   ByVal strInfo As String, ByVal ServerReqStatus As TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "08" And MH.strOption = "01" Then
            Dim Num_Recs As Integer = CType(MH.strNum_Recs, Integer)
            Select Case MH.strStatus
                Case "01" 'Completed - At least one record.
                    _IsProcessing = True
                    _NumOfRecsReturned = -1
                    ' Erase sets the array to Nothing, so results from an earlier request never
                    ' mix with these.
                    Erase _HoldReturnValues
                Case "02" 'Completed with buffer containing the last record.
                    _IsProcessing = True
                    Try
                        If Num_Recs > 0 Then
                            ' Success is set only when records arrived; a closing 03 also sets it.
                            _DBErrorSuccess = True
                            Dim LocationPointer As Integer = 1
                            Dim RecLength As Integer = 35
                            ' Records are 35 characters each and are appended after any from an
                            ' earlier 02 message in the same reply, since the counter resets only
                            ' on 01. A 70-character payload gives two records, at positions 1 and
                            ' 36, and the loop stops when the pointer reaches 71.
                            Do While LocationPointer < strInfo.Length
                                _NumOfRecsReturned += 1
                                ReDim Preserve _HoldReturnValues(_NumOfRecsReturned)
                                _HoldReturnValues(_NumOfRecsReturned) = New PayrollCodeInfo()
                                _HoldReturnValues(_NumOfRecsReturned).FromString(Mid(strInfo, LocationPointer, RecLength))
                                LocationPointer = LocationPointer + RecLength
                            Loop
                        End If
                    Catch ex As Exception
                    End Try
                Case "03" 'Record(s) added, modified or deleted without warning.
                    _IsProcessing = False
                    _DBErrorSuccess = True
                Case "04" 'Record(s) added, modified or deleted with warning.
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    _IsProcessing = False
                Case Else 'Error, Msg returned.
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    _IsProcessing = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same request-and-wait pattern as GetPayrollCodeInfo, sending command 08 with option 03 and
    ''' the save buffer. Results land in _HoldSaveInfo.
    ''' </summary>
    Friend Function SaveBonusCodeInfo(ByVal Buffer As BonusCodeSaveBuffer) As Boolean
        _DBErrorMessage = ""
        _DBErrorSuccess = False

        Dim strInfo As String = Buffer.ToString
        Do While _IsProcessing
            Application.DoEvents()
        Loop

        _IsProcessing = True
        _SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        _SCB.ResetRecords()
        _SCB.SuppressStatus = True
        AddHandler _SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo   'Connects ProcessSaveBonusCodeInfo to NotifyProcessCommand
        AddHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout   'Connects HandleTimeout to NotifyServerTimeout

        Try
            _MySocket = _MySocketProxy
            _MySocket.TaskInfo = New ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
            _MySocket.CommandInfo = New ServerCommandInfo(_MySocket.TaskInfo, "08", "03", "00", "N", strInfo)
            _MySocket.SendCommand(_MySocket.TaskInfo, _MySocket.CommandInfo)
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are removed below.
            _DBErrorMessage = ex.Message
            _IsProcessing = False
        End Try

        Do While _IsProcessing
            Application.DoEvents()
        Loop

        Try : RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo : Catch ex As Exception : End Try 'Disconnects ProcessSaveBonusCodeInfo from NotifyProcessCommand
        Try : RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout : Catch ex As Exception : End Try  'Disconnects HandleTimeout from NotifyServerTimeout
        Return _DBErrorSuccess
    End Function
    ''' <summary>
    ''' Same status handling as ProcessGetPayrollCodeInfo, for option 03 replies, parsing
    ''' 117-character records into _HoldSaveInfo. It shares _NumOfRecsReturned with the counts
    ''' handler, so both depend on status 01 resetting it.
    ''' </summary>
    Private Sub ProcessSaveBonusCodeInfo(ByVal sender As Object, ByRef MH As TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, _
   ByVal strInfo As String, ByVal ServerReqStatus As TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "08" And MH.strOption = "03" Then
            Dim Num_Recs As Integer = CType(MH.strNum_Recs, Integer)
            Select Case MH.strStatus
                Case "01" 'Completed - At least one record.
                    _IsProcessing = True
                    _NumOfRecsReturned = -1
                    Erase _HoldSaveInfo
                Case "02" 'Completed with buffer containing the last record.
                    _IsProcessing = True
                    Try
                        If Num_Recs > 0 Then
                            _DBErrorSuccess = True
                            Dim LocationPointer As Integer = 1
                            Dim RecLength As Integer = 117
                            Do While LocationPointer < strInfo.Length
                                _NumOfRecsReturned += 1
                                ReDim Preserve _HoldSaveInfo(_NumOfRecsReturned)
                                _HoldSaveInfo(_NumOfRecsReturned) = New SaveInformation()
                                _HoldSaveInfo(_NumOfRecsReturned).FromString(Mid(strInfo, LocationPointer, RecLength))
                                LocationPointer = LocationPointer + RecLength
                            Loop
                        End If
                    Catch ex As Exception
                    End Try
                Case "03" 'Record(s) added, modified or deleted without warning.
                    _IsProcessing = False
                    _DBErrorSuccess = True
                Case "04" 'Record(s) added, modified or deleted with warning.
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    _IsProcessing = False
                Case Else 'Error, Msg returned.
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    _IsProcessing = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Detaches both reply handlers and itself, then clears _IsProcessing, which releases whichever
    ''' wait loop is running. _DBErrorSuccess keeps the False set at the start of the request, so
    ''' the call reports failure. Errors while closing the progress display are ignored.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)
        Try : RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessGetPayrollCodeInfo : Catch ex As Exception : End Try
        Try : RemoveHandler _SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo : Catch ex As Exception : End Try
        Try : RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout : Catch ex As Exception : End Try
        _IsProcessing = False
        Try
            TELTANORGlobal.CloseProgress()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Counts request: a 31-character header with the From year in 1-4, the To year in 5-8 and a
    ''' three-digit span count in 9-11, followed by one fff-ttt, span per entry.
    ''' </summary>
    Public Class PayrollCodeInfoBuffer
        Public FromFY As String = ""
        Public ToFY As String = ""
        Public Districts() As String
        Public UseRange As Boolean = False  'if true then fromrange/torange must be properly filled
        Public FromRange As String = ""
        Public ToRange As String = ""

        Public Overrides Function ToString() As String
            Dim temp As String = ""
            ' Mid assignment overwrites in place and never changes the length. A year shorter than
            ' 4 characters leaves spaces after it, and a longer one is cut to 4.
            temp = temp.PadRight(31, " ")
            Mid(temp, 1, 4) = FromFY
            Mid(temp, 5, 4) = ToFY
            Dim DistData As String = ""
            If UseRange Then
                'only one block sent in, contains district range
                Mid(temp, 9, 3) = "001"
                ' Range mode always sends one span; From 5 and To 40 gives count 001 and 005-040,.
                DistData = DistData & FromRange.PadLeft(3, "0")
                DistData = DistData & "-"
                DistData = DistData & ToRange.PadLeft(3, "0")
                DistData = DistData & ","
            Else
                'all districts
                'used to transmit actual number of districts in dataset
                Mid(temp, 9, 3) = Districts.Length.ToString.PadLeft(3, "0")
                'loops thru all the districts in dataset
                For i As Integer = 0 To UBound(Districts)
                    ' List mode sends each district as a span from itself to itself; districts 7
                    ' and 12 give count 002 and 007-007,012-012,.
                    DistData = DistData & Districts(i).PadLeft(3, "0")
                    DistData = DistData & "-"
                    DistData = DistData & Districts(i).PadLeft(3, "0")
                    DistData = DistData & ","
                Next
            End If
            temp = temp & DistData
            Return temp
        End Function
    End Class
    ''' <summary>
    ''' Save request: the same 31-character header with the district count in 9-11, then four
    ''' characters per district, three digits plus the one-letter option. District 7 with M and
    ''' district 12 with R give count 002 followed by 007M012R.
    ''' </summary>
    Public Class BonusCodeSaveBuffer
        Public FromFY As String = ""
        Public ToFY As String = ""
        Public Districts() As DistrictData
        Public Structure DistrictData
            Public District As String
            Public CopyOption As String
        End Structure

        Public Overrides Function ToString() As String
            Dim temp As String = ""
            temp = temp.PadRight(31, " ")
            Mid(temp, 1, 4) = FromFY
            Mid(temp, 5, 4) = ToFY
            Mid(temp, 9, 3) = Districts.Length.ToString.PadLeft(3, "0")

            'loops thru all the districts in dataset
            Dim DistData As String = ""
            For i As Integer = 0 To UBound(Districts)
                DistData = DistData & Districts(i).District.PadLeft(3, "0")
                ' PadLeft(1) leaves a one-letter option unchanged, and SaveData has already padded
                ' the option to at least one character.
                DistData = DistData & Districts(i).CopyOption.PadLeft(1, " ")
            Next
            temp = temp & DistData
            Return temp
        End Function
    End Class
End Class
