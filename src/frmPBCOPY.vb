' Lets a user pick a pair of fiscal years, fill a grid with districts and their per-year code
' counts fetched from the server, choose a copy option per district, and send those choices back
' to the server. The add buttons build a BonusCodeInfoBuffer and pass it to GetBonusCodeInfo. They
' then turn the fixed-width PositionControlInfo records that ProcessGetBonusCodeInfo collects in
' _HoldReturnValues into rows of _GridData_DataTable, which grdMain shows through bound columns.
' SaveData packs the rows that have a chosen option into a BonusCodeSaveBuffer for
' SaveBonusCodeInfo, rereads the grid, and prints the SaveInformation records gathered in
' _HoldSaveInfo as a report. Both server calls share the EntryPoint._IsProcessing flag with the
' reply and timeout handlers: the caller sets it, waits in a DoEvents loop, and one of those
' handlers or a failed send clears it. The year combos are locked while the grid has rows, so
' every row stays tied to the year pair that is saved with it.
Imports TELTANORSystem
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.GUI.Controls

''' <summary>
''' PB Bonus Code Screen
''' </summary>
''' <remarks></remarks>
Public Class frmPBCOPY

    ''' <summary>
    ''' Holds the bonus code information request
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BonusCodeInfoBuffer
        ''' <summary>
        ''' Request for GetBonusCodeInfo. ToString turns it into the fixed-width text sent to the
        ''' server: a 31-character header holding the two years and a three-digit entry count, then
        ''' one "from-to," entry per district, or a single entry for the whole range.
        ''' </summary>
        Public FromFY As String = ""
        Public ToFY As String = ""
        ''' <summary>
        ''' District numbers used when UseRange is False; ToString pads each to three digits.
        ''' ToString reads Districts.Length, so a non-range request needs this array set.
        ''' </summary>
        Public Districts() As String
        ''' <summary>
        ''' When True, ToString ignores Districts and sends the single span FromRange to ToRange;
        ''' for example From "1" and To "25" become "001-025,".
        ''' </summary>
        Public UseRange As Boolean = False
        Public FromRange As String = ""
        Public ToRange As String = ""

        Public Overrides Function ToString() As String
            Dim Ret As String = ""

            ' Starts from 31 spaces so the Mid assignments below can write into fixed positions;
            ' positions 12 to 31 stay blank.
            Ret = Ret.PadRight(31, " "c)
            ' Mid replaces at most four characters here, so a longer year is cut to its first four
            ' and a shorter one leaves trailing spaces.
            Mid(Ret, 1, 4) = FromFY
            Mid(Ret, 5, 4) = ToFY
            Dim st As String = ""
            If UseRange Then
                ' A range is sent as one entry, so the count is always "001".
                Mid(Ret, 9, 3) = "001"
                st &= FromRange.PadLeft(3, "0"c)
                st &= "-"
                st &= ToRange.PadLeft(3, "0"c)
                st &= ","
            Else
                ' Each district is sent as a one-number span. Example: FromFY "2023", ToFY "2024"
                ' and Districts {"5", "12"} give "20232024002" plus twenty spaces, followed by
                ' "005-005,012-012,". The count field has room for three digits.
                Mid(Ret, 9, 3) = Districts.Length.ToString.PadLeft(3, "0"c)
                For i As Integer = 0 To UBound(Districts)
                    st &= Districts(i).PadLeft(3, "0"c)
                    st &= "-"
                    st &= Districts(i).PadLeft(3, "0"c)
                    st &= ","
                Next i
            End If
            ' The entry list goes after the 31-character header, so the total length grows with
            ' the number of districts.
            Ret &= st
            Return Ret
        End Function
    End Class

    ''' <summary>
    ''' Section that holds the current save information
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BonusCodeSaveBuffer
        ''' <summary>
        ''' Payload for SaveBonusCodeInfo: the same 31-character header as the request, followed by
        ''' four characters per district, three for the padded number and one for the copy option
        ''' letter.
        ''' </summary>
        Public FromFY As String = ""
        Public ToFY As String = ""

        ''' <summary>
        ''' One district to save; SaveData fills District with the padded number from gNo and
        ''' CopyOption with the option code from gOption.
        ''' </summary>
        Public Structure DistrictData
            Dim District As String
            Dim CopyOption As String
        End Structure

        Public Districts() As DistrictData

        Public Overrides Function ToString() As String
            Dim Ret As String = ""

            Ret = Ret.PadRight(31, " "c)
            Mid(Ret, 1, 4) = FromFY
            Mid(Ret, 5, 4) = ToFY
            ' Districts must hold at least one entry here; SaveData only calls SaveBonusCodeInfo
            ' after adding one.
            Mid(Ret, 9, 3) = Districts.Length.ToString.PadLeft(3, "0"c)
            Dim st As String = ""

            ' Example: districts ("005", "M") and ("012", "R") with years 2023 and 2024 give
            ' "20232024002", twenty spaces, then "005M012R".
            For i As Integer = 0 To UBound(Districts)
                st &= Districts(i).District.PadLeft(3, "0"c)
                ' PadLeft(1) leaves a one-character option as it is and only turns an empty option
                ' into a single space, keeping every entry four characters long.
                st &= Districts(i).CopyOption.PadLeft(1, " "c)
            Next i

            Ret &= st

            Return Ret
        End Function
    End Class

    ''' <summary>
    ''' One record from a GetBonusCodeInfo reply: the district number and three integer counts,
    ''' which fill the gFromCodes, gToCodes and gOverlapping grid cells.
    ''' </summary>
    Private Class PositionControlInfo
        Public District As String = ""
        Public FromCodes As Integer = 0
        Public ToCodes As Integer = 0
        Public Overlapping As Integer = 0

        ''' <summary>
        ''' Reads fixed positions: characters 1-3 are the district, 4-7 the from count, 8-11 the to
        ''' count and 12-15 the overlapping count. Example: "005001200080003" gives District "005",
        ''' FromCodes 12, ToCodes 8 and Overlapping 3. Records arrive 35 characters apart, so
        ''' characters 16-35 are not read. CInt throws on a blank or non-numeric field, and
        ''' ProcessGetBonusCodeInfo wraps the parse in a Try.
        ''' </summary>
        Public Sub FromString(ByVal HoldRec As String)
            District = Mid(HoldRec, 1, 3)
            FromCodes = CInt(Mid(HoldRec, 4, 4))
            ToCodes = CInt(Mid(HoldRec, 8, 4))
            Overlapping = CInt(Mid(HoldRec, 12, 4))
        End Sub
    End Class

    ''' <summary>
    ''' One line of the save result returned by SaveBonusCodeInfo; SaveData prints Message and Total
    ''' for each entry in the update report.
    ''' </summary>
    Private Class SaveInformation
        Public District As String = ""
        Public FromYear As String = ""
        Public ToYear As String = ""
        Public Message As String = ""
        Public Total As String = ""

        ''' <summary>
        ''' Fixed layout: district 1-3, from year 4-7, to year 8-11, an 80-character message 12-91
        ''' and a six-character total 92-97. Records arrive 117 characters apart, so the rest of
        ''' each slice is not read. Total is kept as text and converted only when printed.
        ''' </summary>
        Public Sub FromString(ByVal HoldRec As String)
            District = Mid(HoldRec, 1, 3)
            FromYear = Mid(HoldRec, 4, 4)
            ToYear = Mid(HoldRec, 8, 4)
            Message = Mid(HoldRec, 12, 80)
            Total = Mid(HoldRec, 92, 6)
        End Sub
    End Class

    ''' <summary>
    ''' Private member used to retrieve data for main header form
    ''' </summary>
    ''' <remarks></remarks>
    Private _GridData_DataTable As New DataTable()
    ''' <summary>
    ''' Caller of this form
    ''' </summary>
    ''' <remarks></remarks>
    Private _caller As Object
    ''' <summary>
    ''' Status strip manager of this form
    ''' </summary>
    ''' <remarks></remarks>
    Private _SSManager As TELTANORNetBase.TELTANORStatusStripManager

    ''' <summary>
    ''' Combo column for the copy option, bound to gOption. LoadDropdowns gives it the full option
    ''' list as its DataSource, so any stored code displays with its text.
    ''' </summary>
    Private _OptionCol As New System.Windows.Forms.DataGridViewComboBoxColumn()
    ''' <summary>
    ''' Button columns whose button text comes from the gLookup ("Duplicates") and gLookupAll
    ''' ("All") cells; a click or Enter on them opens the detail dialog through LaunchLookup.
    ''' </summary>
    Private _LookupCol As New System.Windows.Forms.DataGridViewButtonColumn()
    Private _LookupAllCol As New System.Windows.Forms.DataGridViewButtonColumn()

    ''' <summary>
    ''' Set to EntryPoint._MySocketProxy on each server call; the form does not create its own
    ''' proxy.
    ''' </summary>
    Private _MySocket As TELTANORNetBase.TELTANORSocketProxy
    ''' <summary>
    ''' Error text from the last server call. It is filled from the reply on status 04 or an unknown
    ''' status, or from the exception when sending fails, and SaveData shows it when a save fails.
    ''' </summary>
    Private _DBErrorMessage As String = ""
    ''' <summary>
    ''' Result of the last server call. Each call resets it to False, and a reply block with records
    ''' or the end-of-block status sets it True. The add buttons read it after GetBonusCodeInfo
    ''' returns instead of using that function's return value.
    ''' </summary>
    Private _DBErrorSuccess As Boolean = True
    ''' <summary>
    ''' Index of the last record stored by a reply handler. It is reset to -1 when a reply begins
    ''' and is shared by both reply handlers.
    ''' </summary>
    Private _NumOfRecsReturned As Integer = -1
    ''' <summary>
    ''' Records from the latest GetBonusCodeInfo reply; set to Nothing when a reply begins and grown
    ''' one record at a time.
    ''' </summary>
    Private _HoldReturnValues() As PositionControlInfo
    ''' <summary>
    ''' Records from the latest SaveBonusCodeInfo reply. GetBonusCodeInfo does not touch it, so it
    ''' survives the reread that SaveData runs before printing the report.
    ''' </summary>
    Private _HoldSaveInfo() As SaveInformation
    ''' <summary>
    ''' Taken from the reference node in the first constructor and used as the caption of every
    ''' message box; the other constructor leaves it empty.
    ''' </summary>
    Private _ScreenTitle As String = ""

    ''' <summary>
    ''' Option lists that the editing combo switches between: all four choices, or only "No copy"
    ''' for districts with no codes in the from year.
    ''' </summary>
    Private _dtAllOptions As New DataTable
    Private _dtOneOption As New DataTable

    ''' <summary>
    ''' Builds and shows the text report that SaveData writes after a successful save.
    ''' </summary>
    Private WithEvents inpMain As TELTANORSystem.TELTANORInstaPrint = New TELTANORSystem.TELTANORInstaPrint()

    ''' <summary>
    ''' True while Save and Close runs, which tells SaveData to skip the grid reread because the
    ''' form closes right after.
    ''' </summary>
    Dim _FormClosing As Boolean = False

    ''' <summary>
    ''' Column indexes in grdMain. They must match the order in which FormatMainGrid adds the
    ''' columns: Dist, No, FromFY, FromCodes, ToFY, ToCodes, Overlapping, Option, Lookup, LookupAll.
    ''' Users may reorder columns on screen, but that changes the display order, not these indexes.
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
    ''' Public constructor that takes in the forms caller, referencing LinkNode, and custom
    ''' request object.
    ''' </summary>
    ''' <param name="caller">VirtualDataForm object variable that will enables event chaining.</param>
    ''' <param name="referenceNode">LinkNode object defining the first node in the
    ''' treeview control to be selected when navigation occurs.</param>
    ''' <param name="reportReq">Request object containing information about how the report
    ''' should look when and after it is displayed.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        ' The base form takes the caller, node and request; InitializeComponent must run before
        ' any control is touched below.
        MyBase.New(caller, referenceNode, reportReq)

        'The InitializeComponent() call is required for Windows Forms designer support.
        Me.InitializeComponent()
        ' Only this constructor sets the title used in message boxes and in the caption.
        _ScreenTitle = referenceNode.Text()
        'Add any initialization after the InitializeComponent() call.
        Me.PerformStartupChores()

        ' Sets the toolbar and combo states for an empty grid before the form loads.
        EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Public constructor that takes in the forms caller and a request object that defines
    ''' how this report will display differently from its default.
    ''' </summary>
    ''' <param name="caller">VirtualDataForm object variable that will enables event chaining.</param>
    ''' <param name="reportReq">Request object containing information about how the report 
    ''' should look when and after it is displayed.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal caller As Object, ByVal reportReq As Request)
        ' Same setup as the other constructor but without a reference node, so _ScreenTitle stays
        ' empty.
        MyBase.New(caller, reportReq)

        'The InitializeComponent() call is required for Windows Forms designer support.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.PerformStartupChores()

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

    ''' <summary>
    ''' Status strip management object.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SSManager() As TELTANORNetBase.TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property

    ''' <summary>
    ''' Save the selected copy options to the database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function SaveData() As Boolean
        ' In open mode nothing is saved and False is returned, so Save and Close keeps the form
        ' open.
        If Me.Mode = DATA_FORM_MODE.OPEN_MODE Then Return False


        Try
            SetFormDisplayStatus(Me, "Saving Data...")
            ' Commits an edit still open in the option combo so its value is in the DataTable
            ' before the rows are read.
            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim dtb As BonusCodeSaveBuffer = New BonusCodeSaveBuffer()
            Dim DistIdx As Integer = -1

            With dtb
                ' Only rows with a chosen option go into the save buffer; a blank option means "No
                ' copy" and is skipped. Example: three rows with options "", "M" and "R" give two
                ' district entries.
                For Each Row As DataRow In _GridData_DataTable.Rows
                    Dim Option1 As String = ""
                    Try
                        Option1 = Row.Item("gOption").ToString.Trim
                    Catch ex As Exception
                    End Try

                    If Option1.Trim <> "" Then
                        DistIdx += 1
                        ' The years come from the locked combos, the same pair every row was
                        ' loaded with. They are set only on chosen rows, so they stay blank only
                        ' when no row is chosen, and that case is refused below.
                        .FromFY = cboFromFY.SelectedValue.ToString
                        .ToFY = cboToFY.SelectedValue.ToString
                        ' The array grows by one for each chosen row, so its length matches the
                        ' count that BonusCodeSaveBuffer.ToString writes.
                        ReDim Preserve .Districts(DistIdx)
                        .Districts(DistIdx) = New BonusCodeSaveBuffer.DistrictData
                        With .Districts(DistIdx)
                            .District = Row.Item("gNo").ToString.PadLeft(3, "0"c)
                            .CopyOption = Row.Item("gOption").ToString.PadRight(1, " "c)
                        End With
                    End If
                Next
            End With
            ' DistIdx is still -1 when no row has an option, so nothing is sent to the server.
            If DistIdx < 0 Then
                MsgBox("No records selected to update.", MsgBoxStyle.OkOnly, _ScreenTitle)
                SetFormDisplayStatus(Me, "Update failed.")
                Return False
            End If

            ' SaveBonusCodeInfo fills _HoldSaveInfo with the result lines printed below, or fills
            ' _DBErrorMessage on failure.
            If Not SaveBonusCodeInfo(dtb) Then
                MsgBox(_DBErrorMessage, MsgBoxStyle.OkOnly, _ScreenTitle)
                SetFormDisplayStatus(Me, "Update failed.")
                Return False
            End If

            SetFormDisplayStatus(Me, "Update Successful.")
            ' The reread replaces every row and clears all options; it is skipped when the form is
            ' about to close.
            If Not _FormClosing Then
                RereadAllRecords()
            End If

            'Report section
            Try
                ' Uses the temp folder under the user data path when the report has no save
                ' location, whether that location is Nothing or blank.
                If inpMain.FileSaveLocation Is Nothing Then
                    inpMain.FileSaveLocation = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"
                ElseIf inpMain.FileSaveLocation.Trim = "" Then
                    inpMain.FileSaveLocation = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"
                End If
                inpMain.ClearText()
                inpMain.AddLine("                       Position Control Bonus Code Update Report", 0)
                inpMain.AddLine("", 0)
                Dim sPrevDist As String = ""
                ' If the save reply carried no result lines, _HoldSaveInfo is Nothing, the loop
                ' throws, and the surrounding Try ends the report without showing it; the save
                ' still counts as successful.
                For Each SaveRec As SaveInformation In _HoldSaveInfo
                    With SaveRec
                        ' A blank line separates each district's group. Example: lines for 005,
                        ' 005 and 012 print as two lines, a blank line, then the third.
                        If sPrevDist <> .District AndAlso sPrevDist <> "" Then
                            inpMain.AddLine("", 0)
                        End If
                        sPrevDist = .District
                        Dim st As String = ""
                        st &= SaveRec.Message
                        st &= " "
                        Dim sTotal As String = SaveRec.Total
                        ' Turns a zero-padded total into a right-aligned number, for example
                        ' "000042" into "    42"; a total that is not numeric is printed as
                        ' received.
                        Try
                            sTotal = CStr(CInt(SaveRec.Total)).PadLeft(6, " "c)
                        Catch ex As Exception
                        End Try
                        st &= sTotal
                        inpMain.AddLine(st, 0)
                    End With
                Next
                inpMain.ShowInstaPrint(False)
            Catch ex As Exception
            End Try

            ' Report errors are swallowed, so the result reflects only the save.
            Return True
        Catch Ex As Exception
            ' Errors before or during the save are reported only on the status strip.
            SetFormDisplayStatus(Me, "Update setup failed.")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Dismiss form from view. Not used in virtal form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ClearForm()

    End Sub

    ''' <summary>
    ''' Close and remove form from memory.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Close and remove form from memory.
    ''' </summary>
    ''' <param name="caller"></param>
    ''' <remarks></remarks>
    Public Overrides Sub CloseForm(ByVal caller As Object)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Delete form data. Not used in virtal form.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DeleteData() As Boolean

    End Function

    ''' <summary>
    ''' Delete form data by key. Not used in virtal form.
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DeleteData(ByVal data As Object) As Boolean

    End Function

    ''' <summary>
    ''' Not used in virtal form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayData()

    End Sub

    ''' <summary>
    ''' Not used in virtal form.
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayData(ByVal data As Object)

    End Sub

    ''' <summary>
    ''' Not used in virtal form.
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="mode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayData(ByVal data As Object, ByVal mode As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    ''' <summary>
    ''' Display a status message in the status strip.
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayStatus(ByVal msg As String)
        ' Uses the manager that PerformStartupChores creates, which both constructors run before
        ' the form is shown.
        SSManager.setStatusMessage(msg)
    End Sub

    ''' <summary>
    ''' This function initializes the form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupForm()
        ' The form stays disabled while the table and grid are rebuilt and is enabled again at the
        ' end.
        Me.Enabled = False
        Me.ClearForm()

        ' Load the datasets and styles that we will need
        SetupDataSetForItemRecords()
        ' The table is built before the grid columns so the grid can bind to it straight after;
        ' FormatMainGrid also restores the saved grid settings.
        FormatMainGrid()
        ' Assign the data source of the auto refreshing grid
        _GridBindingSource.DataSource = _GridData_DataTable
        ' The grid is bound to the DataTable, so rows added to or removed from _GridData_DataTable
        ' show on screen directly.
        grdMain.DataSource = _GridData_DataTable
        grdMain.ReadOnly = False

        ' Changing the width and restoring it makes the grid go through a resize.
        grdMain.Width = grdMain.Width + 1
        grdMain.Width = grdMain.Width - 1
        EnableDisableFields()

        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Retrieve data from database and display the data.
    ''' </summary>
    ''' <param name="parms"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetData(ByVal parms As Object)
        ' The parameter is not used.
        Call GetData()
    End Sub

    ''' <summary>
    ''' Disables every enabled top-level control when onhold is True, or enables every disabled one
    ''' when it is False, then calls SetFormMode on release. Controls inside containers follow their
    ''' container's state.
    ''' </summary>
    Private Sub FormHolding(ByVal onhold As Boolean)
        Dim ctl As Control

        For Each ctl In Me.Controls
            If ctl.Enabled = onhold Then
                Try
                    ctl.Enabled = Not onhold
                Catch

                End Try
            End If
        Next

        If Not onhold Then SetFormMode()
    End Sub
    ''' <summary>
    ''' Gets or sets the color of the hatching for the form. Not used in this form.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property HatchColor() As System.Drawing.Color
        Get

        End Get
        Set(ByVal value As System.Drawing.Color)
            'Not used
        End Set
    End Property

    ''' <summary>
    ''' Not used in virtal form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetFormMode()

    End Sub

    ''' <summary>
    ''' Not used in virtal form.
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetFormMode(ByVal mode As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    ''' <summary>
    ''' Validates data when the form is in the open, add or edit modes. Not used in virtal form.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ValidateData() As Boolean
        ' The year pair is checked by IsValidFY when rows are added, and SaveData refuses a save
        ' with no chosen rows.
        Return True

    End Function

    ''' <summary>
    ''' Validates data before it is saved. Not used in virtal form.
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function

    ''' <summary>
    ''' Display information to the user in the headers of the form.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DisplayInfo(ByVal str As String)
        Me.Text = str
    End Sub

    Private Sub frmPBCOPY_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Default folder for grid output files.
        grdMain.FileSaveLocation = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"
        ' The dropdowns are filled before SetupForm because FormatMainGrid reads the selected
        ' years to build the count column headers.
        LoadDropdowns()
        SetupForm()
        ' Restores the saved form settings after the grid exists; FormClosing saves them again.
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.LoadFormSettings(Me, 1117, 650, "")
    End Sub

    Private Sub frmPBCOPY_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This grid settings key matches the one FormatMainGrid loads with, so the layout carries
        ' over between sessions.
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.SaveFormSettings(Me, "")
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.SaveGridSettings(grdMain, True, True, True, "frmPBCOPYGrid")
    End Sub

    Private Sub frmPBCOPY_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Any key press passes Nothing to the status strip; errors are ignored.
            DisplayStatus(Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmPBCOPY_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The caption is rebuilt from the user's district and the screen title when the form is
        ' shown and on every resize.
        modGlobal.UpdateFormCaption(Me, TELTANORClass.UserDiNo, _ScreenTitle)
    End Sub

    Private Sub frmPBCOPY_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        modGlobal.UpdateFormCaption(Me, TELTANORClass.UserDiNo, _ScreenTitle)
    End Sub
    ''' <summary>
    ''' Handles both year combos. During LoadDropdowns the grid columns do not exist yet, so the
    ''' lookup throws; the Catch absorbs it, and FormatMainGrid sets the headers itself. Example:
    ''' From 2023 gives the header "FY 2023 Count".
    ''' </summary>
    Private Sub cboFromFY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboToFY.SelectedIndexChanged, cboFromFY.SelectedIndexChanged
        Try

            grdMain.Columns("FromCodes").HeaderText = "FY " & cboFromFY.SelectedValue.ToString & " Count"
            grdMain.Columns("ToCodes").HeaderText = "FY " & cboToFY.SelectedValue.ToString & " Count"
        Catch ex As Exception
        End Try

    End Sub
    Private Function IsValidFY() As Boolean
        Try
            ' Only identical years are refused; a From year later than the To year passes. If a
            ' combo has no selection, the comparison throws and the check passes.
            If cboFromFY.SelectedValue.ToString = cboToFY.SelectedValue.ToString Then
                MsgBox("The From/To year cannot be the same.", MsgBoxStyle.Information, _ScreenTitle)
                Return False
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Limits the choices while an option cell is edited. Rows with a from-year count above zero
    ''' get all four options; other rows get only "No copy". A blank or non-numeric count stays 0.
    ''' </summary>
    Private Sub grdMain_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdMain.EditingControlShowing
        Try

            Dim CurrCol As Integer = grdMain.GetCurrentColumn

            If CurrCol = COption Then
                Try
                    Dim combo As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
                    Dim iAllOptions As Integer = 0

                    Try
                        iAllOptions = CInt(grdMain.GetCellValue(CFromCodes, grdMain.GetCurrentRow))
                    Catch ex As Exception

                    End Try

                    If iAllOptions > 0 Then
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


    Private Sub grdMain_KeyDown(sender As Object, e As KeyEventArgs) Handles grdMain.KeyDown
        ' Enter on the Lookup column calls LaunchLookup(True), and on the LookupAll column
        ' LaunchLookup(False). While the wait cursor is showing, the key is ignored, so a second
        ' dialog is not started.
        If e.KeyValue = Keys.Enter Then
            If grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
                Try
                    If Me.Cursor = Cursors.WaitCursor Then Exit Sub
                    Me.Cursor = Cursors.WaitCursor
                    LaunchLookup(True)
                Catch ex As Exception
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
            If grdMain.ColIndex = grdMain.Columns(CLookupAll).Index Then
                Try
                    If Me.Cursor = Cursors.WaitCursor Then Exit Sub
                    Me.Cursor = Cursors.WaitCursor
                    LaunchLookup(False)
                Catch ex As Exception
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same dispatch as the Enter key, driven by the grid's current column after a click.
    ''' </summary>
    Private Sub grdMain_MouseClick(sender As Object, e As MouseEventArgs) Handles grdMain.MouseClick
        If grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
            Try
                If Me.Cursor = Cursors.WaitCursor Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                LaunchLookup(True)
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        If grdMain.ColIndex = grdMain.Columns(CLookupAll).Index Then
            Try
                If Me.Cursor = Cursors.WaitCursor Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                LaunchLookup(False)
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub



    ''' <summary>
    ''' Merge data don’t overwrite duplicates
    ''' </summary>
    Private Sub tsbMergeAll_Click(sender As Object, e As EventArgs) Handles tsmMergeAll.Click, tsbMergeAll.Click
        Try
            ' Each toolbar and button handler treats the wait cursor as a busy mark: a click that
            ' arrives while it is showing returns at once.
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            ' Commits any open cell edit first so that ending the edit later cannot overwrite the
            ' bulk change.
            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim foundrows() As DataRow
            ' The filter "TRUE" matches every row, and CurrentRows leaves out deleted rows. Taking
            ' an array first means the loop is not disturbed by the changes it makes.
            foundrows = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each row As DataRow In foundrows
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CInt(row.Item("gFromCodes"))
                Catch ex As Exception
                End Try
                ' Only rows whose from-year count is above zero get an option, the same rule the
                ' option editor applies; rows with a blank count are left alone.
                If FromCodes > 0 Then
                    row.Item("gOption") = "M"
                End If
            Next
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Merge data overwrite duplicates
    ''' </summary>
    Private Sub tsbOverwriteAll_Click(sender As Object, e As EventArgs) Handles tsmOverwriteAll.Click, tsbOverwriteAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim foundrows() As DataRow
            foundrows = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each row As DataRow In foundrows
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CInt(row.Item("gFromCodes"))
                Catch ex As Exception
                End Try
                If FromCodes > 0 Then
                    ' Sets "O" under the same rule as Merge All.
                    row.Item("gOption") = "O"
                End If
            Next
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Replace All
    ''' </summary>
    Private Sub tsbReplaceAll_Click(sender As Object, e As EventArgs) Handles tsmReplaceAll.Click, tsbReplaceAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim foundrows() As DataRow
            foundrows = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each row As DataRow In foundrows
                Dim FromCodes As Integer = 0
                Try
                    FromCodes = CInt(row.Item("gFromCodes"))
                Catch ex As Exception
                End Try
                If FromCodes > 0 Then
                    ' Sets "R" under the same rule as Merge All.
                    row.Item("gOption") = "R"
                End If
            Next
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Clear Option
    ''' </summary>
    Private Sub tsbClearOption_Click(sender As Object, e As EventArgs) Handles tsbClearOption.Click, tsmClearOption.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            grdMain.EndEdit()
            DataTableForceChangedRowsToUpdate(_GridData_DataTable)

            Dim foundrows() As DataRow
            foundrows = _GridData_DataTable.Select("TRUE", "", DataViewRowState.CurrentRows)
            For Each row As DataRow In foundrows
                ' Clears the option on every current row whatever its count, so SaveData will skip
                ' them all.
                row.Item("gOption") = ""
            Next

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Adds the district chosen in cboDistrict unless a row with the same district name is already
    ''' present, fetching its counts with a one-district request.
    ''' </summary>
    Private Sub btnAddSingle_Click(sender As Object, e As EventArgs) Handles btnAddSingle.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            ' The year check runs before anything is fetched. Finally still resets the cursor and
            ' the toolbar state when the handler exits early.
            If Not IsValidFY() Then Exit Sub

            Dim District As String = cboDistrict.SelectedValue.ToString
            Dim Dist As String = EntryPoint._DistrictRecord(District)
            ' Doubles single quotes so the name can sit inside a quoted DataView filter; for
            ' example the name A'B becomes 'A''B'.
            Dist = Dist.Replace("'", "''")

            Dim find As String = "gDistrict = '" & Dist & "'"
            ' The duplicate check is by district name in gDistrict and counts only current rows,
            ' so a row deleted earlier does not block a new add.
            If New DataView(_GridData_DataTable, find, "gDistrict", DataViewRowState.CurrentRows).Count = 0 Then

                Dim dtb As New BonusCodeInfoBuffer
                With dtb
                    .FromFY = cboFromFY.SelectedValue.ToString
                    .ToFY = cboToFY.SelectedValue.ToString
                    ReDim .Districts(0)
                    .Districts(0) = District
                End With
                ' The return value is not used; _DBErrorSuccess is read instead, and it is True
                ' only after a reply block with records or the end status has arrived.
                GetBonusCodeInfo(dtb)
                If _DBErrorSuccess Then

                    Dim NewRow As DataRow = _GridData_DataTable.NewRow
                    NewRow("gDistrict") = EntryPoint._DistrictRecord(District)
                    NewRow("gNo") = District.PadLeft(3, "0"c)
                    NewRow("gFromFY") = cboFromFY.SelectedValue.ToString
                    NewRow("gToFY") = cboToFY.SelectedValue.ToString

                    NewRow("gOption") = ""
                    ' The reply is matched by padded district number. If no record matches, the
                    ' count cells stay empty and the option editor treats the row as having no
                    ' codes. If the reply held no records, _HoldReturnValues is Nothing, UBound
                    ' throws, and the Catch ends the click with no row added.
                    For i As Integer = 0 To UBound(_HoldReturnValues)
                        If _HoldReturnValues(i).District = District.PadLeft(3, "0"c) Then
                            NewRow("gFromCodes") = _HoldReturnValues(i).FromCodes
                            NewRow("gToCodes") = _HoldReturnValues(i).ToCodes
                            NewRow("gOverlapping") = _HoldReturnValues(i).Overlapping
                            Exit For
                        End If
                    Next
                    ' These texts become the captions of the two lookup buttons.
                    NewRow("gLookup") = "Duplicates"
                    NewRow("gLookupAll") = "All"
                    _GridData_DataTable.Rows.Add(NewRow)

                End If
            End If
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first row whose district name matches the combo selection. Exit For stops the
    ''' enumeration right after the delete, since deleting can change the Rows collection being
    ''' walked.
    ''' </summary>
    Private Sub btnRemoveSingle_Click(sender As Object, e As EventArgs) Handles btnRemoveSingle.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            Dim DistrictName As String = EntryPoint._DistrictRecord(cboDistrict.SelectedValue.ToString)
            For Each Row As DataRow In _GridData_DataTable.Rows
                If Row.Item("gDistrict").ToString = DistrictName Then
                    Row.Delete()
                    Exit For
                End If
            Next

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    ''' <summary>
    ''' Fetches every district in the typed number range in one request. It adds a row for each
    ''' returned district that the user can access and that is not already present.
    ''' </summary>
    Private Sub btnAddRange_Click(sender As Object, e As EventArgs) Handles btnAddRange.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            If Not IsValidFY() Then Exit Sub
            ' ValidRange requires numeric bounds with From strictly below To.
            If Not ValidRange() Then Exit Sub

            Dim dtb As New BonusCodeInfoBuffer
            With dtb
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString
                ' A range request sends one entry, for example "001" followed by "010-025,",
                ' instead of listing districts.
                .UseRange = True
                .FromRange = txtFrom.Text
                .ToRange = txtTo.Text
            End With
            GetBonusCodeInfo(dtb)
            If _DBErrorSuccess Then
                ' Counts come straight from each returned record, so no matching step is needed
                ' here.
                For i As Integer = 0 To UBound(_HoldReturnValues)
                    With _HoldReturnValues(i)
                        Dim Dist As String = EntryPoint._DistrictRecord(.District)
                        Dist = Dist.Replace("'", "''")
                        Dim find As String = "gDistrict = '" & Dist & "'"
                        If New DataView(_GridData_DataTable, find, "gDistrict", DataViewRowState.CurrentRows).Count = 0 Then
                            ' Districts the user cannot access are skipped even though the server
                            ' returned them.
                            If EntryPoint._DistrictRecord.HasDistrictAccess(.District) Then


                                Dim NewRow As DataRow = _GridData_DataTable.NewRow
                                NewRow("gDistrict") = EntryPoint._DistrictRecord(.District)
                                NewRow("gNo") = .District.PadLeft(3, "0"c)
                                NewRow("gFromFY") = cboFromFY.SelectedValue.ToString
                                NewRow("gToFY") = cboToFY.SelectedValue.ToString

                                NewRow("gOption") = ""
                                NewRow("gFromCodes") = .FromCodes
                                NewRow("gToCodes") = .ToCodes
                                NewRow("gOverlapping") = .Overlapping
                                NewRow("gLookup") = "Duplicates"
                                NewRow("gLookupAll") = "All"
                                _GridData_DataTable.Rows.Add(NewRow)
                            End If
                        End If
                    End With
                Next
            End If

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    ''' <summary>
    ''' Removes rows for every number from From to To inclusive. Example: 3 to 5 looks up gNo "003",
    ''' "004" and "005". Rows.Remove takes each matching row out of the table.
    ''' </summary>
    Private Sub btnRemoveRange_Click(sender As Object, e As EventArgs) Handles btnRemoveRange.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            If Not ValidRange() Then Exit Sub

            For i As Integer = CInt(txtFrom.Text) To CInt(txtTo.Text)
                Dim Foundrows() As DataRow = _GridData_DataTable.Select("gNo = '" & i.ToString.PadLeft(3, "0"c) & "'")
                For j As Integer = 0 To Foundrows.Length - 1
                    _GridData_DataTable.Rows.Remove(Foundrows(j))
                Next
            Next

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    ''' <summary>
    ''' Requests counts for every district in the district table, then adds rows only for districts
    ''' the user can access that are not yet in the grid.
    ''' </summary>
    Private Sub btnAddAll_Click(sender As Object, e As EventArgs) Handles btnAddAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            If Not IsValidFY() Then Exit Sub

            Dim dtb As New BonusCodeInfoBuffer
            With dtb
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString

                ' Starts at -1 so the first ReDim makes a one-element array; each district number
                ' is padded to three digits.
                Dim districtIdx As Integer = -1
                For Each Districtrec As DataRow In EntryPoint._DistrictRecord.DistrictDataTable.Rows
                    districtIdx += 1
                    ReDim Preserve .Districts(districtIdx)
                    .Districts(districtIdx) = CStr(Districtrec("No")).PadLeft(3, "0"c)
                Next
            End With
            GetBonusCodeInfo(dtb)
            If _DBErrorSuccess Then

                For Each Districtrec As DataRow In EntryPoint._DistrictRecord.DistrictDataTable.Rows

                    Dim Dist As String = EntryPoint._DistrictRecord(CStr(Districtrec("No")))
                    Dist = Dist.Replace("'", "''")

                    Dim find As String = "gDistrict = '" & Dist & "'"
                    ' Same name-based duplicate check as Add Single.
                    If New DataView(_GridData_DataTable, find, "gDistrict", DataViewRowState.CurrentRows).Count = 0 Then
                        If EntryPoint._DistrictRecord.HasDistrictAccess(CStr(Districtrec("No"))) Then
                            Dim NewRow As DataRow = _GridData_DataTable.NewRow
                            NewRow("gDistrict") = EntryPoint._DistrictRecord(CStr(Districtrec("No")))
                            NewRow("gNo") = CStr(Districtrec("No")).PadLeft(3, "0"c)
                            NewRow("gFromFY") = cboFromFY.SelectedValue.ToString
                            NewRow("gToFY") = cboToFY.SelectedValue.ToString

                            NewRow("gOption") = ""
                            ' Matched by padded number as in Add Single; a district with no
                            ' matching record gets empty count cells.
                            For i As Integer = 0 To UBound(_HoldReturnValues)
                                If _HoldReturnValues(i).District = CStr(Districtrec("No")).PadLeft(3, "0"c) Then
                                    NewRow("gFromCodes") = _HoldReturnValues(i).FromCodes
                                    NewRow("gToCodes") = _HoldReturnValues(i).ToCodes
                                    NewRow("gOverlapping") = _HoldReturnValues(i).Overlapping
                                    Exit For
                                End If
                            Next
                            NewRow("gLookup") = "Duplicates"
                            NewRow("gLookupAll") = "All"
                            _GridData_DataTable.Rows.Add(NewRow)
                        End If
                    End If
                Next

            End If

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            ' Clear empties the table, so EnableDisableFields in Finally unlocks the year combos
            ' again.
            _GridData_DataTable.Clear()

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
            EnableDisableFields()
        End Try
    End Sub

    Private Sub tsbGridOutput_Click(sender As Object, e As EventArgs) Handles tsmGridOutput.Click, tsbGridOutput.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            grdMain.OutputGrid()

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click, tsmSave.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' False so that SaveData rereads the grid after a successful save.
            _FormClosing = False
            Call SaveData()
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbSaveClose_Click(sender As Object, e As EventArgs) Handles tsbSaveClose.Click, tsmSaveClose.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Set before saving so SaveData skips the reread; the form closes only if the save
            ' returns True.
            _FormClosing = True
            If Not Me.SaveData Then Exit Sub
            Me.CloseForm(Me)
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbClose_Click(sender As Object, e As EventArgs) Handles tsbClose.Click, tsmClose.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            Me.CloseForm(Me)

            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbPrintForm_Click(sender As Object, e As EventArgs) Handles tsbPrintForm.Click, tsmPrintForm.Click
        Try
            If Me.Cursor = Cursors.WaitCursor Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            TELTANORFormPrinter.PrintForm(Me, True, True)
            Return
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Refetches counts for every district now in the grid and rebuilds the table from the reply,
    ''' resetting every option. SaveData calls it only after a save that needed at least one row, so
    ''' the district array is never empty here.
    ''' </summary>
    Private Sub RereadAllRecords()
        Try
            Dim dtb As New BonusCodeInfoBuffer
            With dtb
                .FromFY = cboFromFY.SelectedValue.ToString
                .ToFY = cboToFY.SelectedValue.ToString

                ' Each row's gNo is sent as a one-number span, and the server reply decides which
                ' rows come back.
                Dim districtIdx As Integer = -1
                For Each Row As DataRow In _GridData_DataTable.Rows
                    districtIdx += 1
                    ReDim Preserve .Districts(districtIdx)
                    .Districts(districtIdx) = CStr(Row("gNo")).PadLeft(3, "0"c)
                Next
            End With
            GetBonusCodeInfo(dtb)

            Try
                ' The table is cleared only after a successful reread, which rebuilds every row
                ' with the option reset to "". A failed reread leaves the grid as it was.
                If _DBErrorSuccess Then _GridData_DataTable.Clear()
            Catch ex As Exception
            End Try

            ' Rows come back in reply order and only for districts the user can access; a district
            ' the server does not return drops out of the grid.
            If _DBErrorSuccess Then

                For i As Integer = 0 To UBound(_HoldReturnValues)
                    With _HoldReturnValues(i)
                        If EntryPoint._DistrictRecord.HasDistrictAccess(.District) Then
                            Dim NewRow As DataRow = _GridData_DataTable.NewRow
                            NewRow("gDistrict") = EntryPoint._DistrictRecord(.District)
                            NewRow("gNo") = .District.PadLeft(3, "0"c)
                            NewRow("gFromFY") = cboFromFY.SelectedValue.ToString
                            NewRow("gToFY") = cboToFY.SelectedValue.ToString

                            NewRow("gOption") = ""
                            NewRow("gFromCodes") = .FromCodes
                            NewRow("gToCodes") = .ToCodes
                            NewRow("gOverlapping") = .Overlapping
                            NewRow("gLookup") = "Duplicates"
                            NewRow("gLookupAll") = "All"
                            _GridData_DataTable.Rows.Add(NewRow)
                        End If
                    End With
                Next
            End If

            Return
        Catch ex As Exception
        Finally
            EnableDisableFields()
        End Try

    End Sub

    ''' <summary>
    ''' Opens frmPBCOPYDetail modally for the current row's district and years, passing Overlapping
    ''' through. Any value that cannot be read is sent as an empty string.
    ''' </summary>
    Private Sub LaunchLookup(Overlapping As Boolean)
        Try
            Dim selectedDistrict As String = ""
            Try
                ' The column constants used here must match the order set in FormatMainGrid. No,
                ' FromFY and ToFY are hidden columns but still hold their values.
                selectedDistrict = grdMain.GetCellValue(CNo, grdMain.GetCurrentRow()).ToString
            Catch ex As Exception
            End Try
            Dim fromFY As String = ""
            Try
                fromFY = grdMain.GetCellValue(CFromFY, grdMain.GetCurrentRow()).ToString
            Catch ex As Exception
            End Try
            Dim ToFY As String = ""
            Try
                ToFY = grdMain.GetCellValue(CToFY, grdMain.GetCurrentRow()).ToString
            Catch ex As Exception
            End Try

            Dim dtl As New frmPBCOPYDetail(_ScreenTitle, selectedDistrict, fromFY, ToFY, Overlapping)
            ' ShowDialog blocks until the detail form closes. A form shown modally is not disposed
            ' on close, so it is disposed here.
            dtl.ShowDialog(Me)
            dtl.Dispose()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enable/Disable fields based on user security flags
    ''' </summary>
    Private Sub EnableDisableFields()
        ' With rows present, the save and option tools are enabled and the year combos locked, so
        ' rows loaded for one year pair are saved with that pair; with no rows, the reverse
        ' applies.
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

        ' Without write access, either globally or on this screen's node, every save and option
        ' tool and both year combos are disabled whatever the row count. The add and remove
        ' buttons are not touched.
        If Not TELTANORGlobal.GlobalWriteAccess Or Not CurrReferenceLinkNode.Writable Then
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
    ''' Returns False with a message, and focus on the box at fault, when a bound is not numeric or
    ''' From is not below To; for example 10 and 10 is refused. A value too large for an Integer
    ''' throws in CInt and returns False with no message.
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
            If CInt(txtFrom.Text) >= CInt(txtTo.Text) Then
                MsgBox("TO range value must be larger than the FROM range value.", MsgBoxStyle.Information, _ScreenTitle)
                txtFrom.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' This subroutine perform the basic startup chores.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PerformStartupChores()

        ' The toolbar is set up first, then the status strip manager that SSManager and
        ' DisplayStatus rely on.
        Me.SetupToolbarAndMenus()
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.FormFunctions, DATA_FORM_MODE.OPEN_MODE)

    End Sub

    ''' <summary>
    ''' Setup for the toolbar.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupToolbarAndMenus()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")

        Me.tsbSave.ToolTipText = "Save [F9]"
        Me.tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap

        Me.tsbClose.ToolTipText = "Close [F12]"
        Me.tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

        Me.tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]"
        Me.tsbSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap

        Me.tsbPrintForm.ToolTipText = "Print this Form [F11]"
        Me.tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        Me.tsmSave.ToolTipText = "Save"
        Me.tsmSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap

        Me.tsmSaveClose.ToolTipText = "Save and Close"
        Me.tsmSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap

        Me.tsmPrintForm.ToolTipText = "Print this Form"
        Me.tsmPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        Me.tsmClose.ToolTipText = "Close this Form"
        Me.tsmClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

        Me.tsbOverwriteAll.ToolTipText = "Overwrite All [Ctrl + F7]"
        Me.tsbOverwriteAll.Image = TELTANORGlobal.GetTELTANORIcon("icoOPEN24").ToBitmap

        Me.tsmOverwriteAll.ToolTipText = "Overwrite All District"
        Me.tsmOverwriteAll.Image = TELTANORGlobal.GetTELTANORIcon("icoOPEN24").ToBitmap

        Me.tsbMergeAll.ToolTipText = "Merge All[Ctrl + F6]"
        Me.tsbMergeAll.Image = TELTANORGlobal.GetTELTANORIcon("icoCLOSEALLOPEN24").ToBitmap

        Me.tsmMergeAll.ToolTipText = "Merge All"
        Me.tsmMergeAll.Image = TELTANORGlobal.GetTELTANORIcon("icoCLOSEALLOPEN24").ToBitmap

        Me.tsbReplaceAll.ToolTipText = "Replace All [Ctrl + F8]"
        Me.tsbReplaceAll.Image = TELTANORGlobal.GetTELTANORIcon("icoDeleteReqn_24").ToBitmap

        Me.tsmReplaceAll.ToolTipText = "Replace All"
        Me.tsmReplaceAll.Image = TELTANORGlobal.GetTELTANORIcon("icoDeleteReqn_24").ToBitmap

        Me.tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]"
        Me.tsbGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap

        Me.tsmGridOutput.ToolTipText = "Grid Output"
        Me.tsmGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap

        Me.tsbClearOption.ToolTipText = "Clear Option [F3]"
        Me.tsbClearOption.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap

        Me.tsmClearOption.ToolTipText = "Clear Option"
        Me.tsmClearOption.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap

    End Sub

    ''' <summary>
    ''' Fills the district combo, both year combos and the two option tables. Each part has its own
    ''' Try, so one failure does not stop the rest.
    ''' </summary>
    Private Sub LoadDropdowns()
        Try
            cboDistrict.DataSource = EntryPoint._DistrictRecord.DistrictDropdown(False, True)
            cboDistrict.DisplayMember = "Display"
            cboDistrict.ValueMember = "No"
            ' Defaults to the user's own district.
            cboDistrict.SelectedValue = TELTANORClass.UserDiNo

        Catch ex As Exception
        End Try

        Try
            ' Each year combo gets its own table, because two combos bound to one table in the
            ' same binding context would move their selection together.
            Dim dtF As New DataTable("FromFYDataSet")
            dtF.Clear()
            Try
                dtF.Columns.Add("No", Type.GetType("System.String"))
                dtF.Columns.Add("Display", Type.GetType("System.String"))
            Catch ex As Exception
            End Try

            ' fy is incremented before use, so the list runs from 1995 to 2094, 100 years stored
            ' as text.
            Dim fy As Integer = 1994
            For i As Integer = 0 To 99
                fy += 1
                Dim row As DataRow = dtF.NewRow()
                row("No") = fy.ToString
                row("Display") = fy.ToString
                dtF.Rows.Add(row)
            Next

            With cboFromFY
                .DataSource = dtF
                .DisplayMember = "Display"
                .ValueMember = "No"
                ' The From year defaults to getFullYear of the user's year.
                .SelectedValue = getFullYear(TELTANORClass.UserYear.ToString)
            End With
        Catch ex As Exception
        End Try

        Try
            Dim dtF As New DataTable("ToFYDataSet")
            dtF.Clear()
            Try
                dtF.Columns.Add("No", Type.GetType("System.String"))
                dtF.Columns.Add("Display", Type.GetType("System.String"))
            Catch ex As Exception
            End Try

            Dim fy As Integer = 1994
            For i As Integer = 0 To 99
                fy += 1
                Dim row As DataRow = dtF.NewRow()
                row("No") = fy.ToString
                row("Display") = fy.ToString
                dtF.Rows.Add(row)
            Next

            With cboToFY
                .DataSource = dtF
                .DisplayMember = "Display"
                .ValueMember = "No"
                ' The To year defaults to one after the user's year, padded to two digits before
                ' getFullYear; for example a user year of 23 passes "24".
                .SelectedValue = getFullYear((CInt(TELTANORClass.UserYear.ToString) + 1).ToString.PadLeft(2, "0"c))
            End With
        Catch ex As Exception
        End Try

        Try
            With _dtAllOptions
                .Clear()
                .Columns.Add("No", Type.GetType("System.String"))
                .Columns.Add("Display", Type.GetType("System.String"))

                Dim row As DataRow
                row = .NewRow()
                ' The empty code means "No copy", and SaveData skips rows with it. M, O and R are
                ' the codes that the toolbar buttons set and SaveData sends.
                row("No") = ""
                row("Display") = "No copy"
                .Rows.Add(row)

                row = .NewRow()
                row("No") = "M"
                row("Display") = "Merge data, don’t overwrite duplicates"
                .Rows.Add(row)

                row = .NewRow()
                row("No") = "O"
                row("Display") = "Merge data, overwrite duplicates"
                .Rows.Add(row)

                row = .NewRow()
                row("No") = "R"
                row("Display") = "Replace all"
                .Rows.Add(row)

            End With

            ' The column's own list is the full set, so a stored M, O or R displays its text even
            ' when the editor offers only "No copy".
            With _OptionCol
                .DataSource = _dtAllOptions
                .ValueMember = "No"
                .DisplayMember = "Display"
            End With

        Catch ex As Exception
        End Try

        Try
            ' The single-choice list that the editor uses for rows with no from-year codes.
            With _dtOneOption
                .Clear()
                .Columns.Add("No", Type.GetType("System.String"))
                .Columns.Add("Display", Type.GetType("System.String"))

                Dim row As DataRow
                row = .NewRow()
                row("No") = ""
                row("Display") = "No copy"
                .Rows.Add(row)

            End With

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the empty table the grid binds to. Every column is text, including the counts, so
    ''' integers assigned to them are stored as strings and read back with CInt.
    ''' </summary>
    Friend Sub SetupDataSetForItemRecords()

        Try
            ' A new table replaces the field, and SetupForm binds the grid to it right after.
            _GridData_DataTable = New DataTable()

            Dim _col As DataColumn = New DataColumn()
            _col.ColumnName = "gDistrict"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gNo"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gFromFY"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gFromCodes"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gToFY"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gToCodes"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gOverlapping"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gOption"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gLookup"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            _col = New DataColumn()
            _col.ColumnName = "gLookupAll"
            _col.DataType = System.Type.GetType("System.String")
            _GridData_DataTable.Columns.Add(_col)

            ' Commits the empty schema so the table starts with no pending changes.
            _GridData_DataTable.AcceptChanges()

        Catch ex As Exception
            ' Don't allow a form load to crash, but don't show error messages.

            _GridData_DataTable = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Adds the grid's ten columns in the order the C constants expect and binds each one to a
    ''' table column through DataPropertyName.
    ''' </summary>
    Private Sub FormatMainGrid()
        With grdMain
            ' Only the columns added here are shown; the table's columns are not turned into grid
            ' columns on their own.
            .AutoGenerateColumns = False
            .GridFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)
            .HeaderFont = New Font("Courier New", 9, FontStyle.Regular, GraphicsUnit.Point, 0)

            .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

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
            ' The selected year may be missing, in which case a placeholder header is used;
            ' cboFromFY_SelectedIndexChanged rewrites the header when the year changes.
            Try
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

            'Option column
            .Columns.Add(_OptionCol)
            ' The option column lands at index 7 because seven columns come before it, so it is
            ' named through COption.
            .Columns(COption).Name = "Option"
            .Columns(COption).HeaderText = "Option"
            .Columns("Option").Width = 300
            .Columns("Option").ReadOnly = False
            .Columns("Option").Visible = True
            .Columns("Option").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Option").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Option").DataPropertyName = "gOption"

            'Lookup column
            .Columns.Add(_LookupCol)
            ' Both lookup columns are headed "Lookup"; the button text from gLookup or gLookupAll
            ' tells them apart.
            .Columns(CLookup).Name = "Lookup"
            .Columns(CLookup).HeaderText = "Lookup"
            .Columns("Lookup").Width = 100
            .Columns("Lookup").ReadOnly = False
            .Columns("Lookup").Visible = True
            .Columns("Lookup").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").DataPropertyName = "gLookup"

            'Lookup all column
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

        ' Restores the saved layout after the columns exist, using the same key that FormClosing
        ' saves under.
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.LoadGridSettings(grdMain, True, True, False, "frmPBCOPYGrid")
    End Sub
#Region "Database functions"

    ''' <summary>
    ''' Sends the request as command 07, option 01, then blocks and pumps messages until a reply
    ''' handler, the timeout or a failed send clears EntryPoint._IsProcessing. The result is left in
    ''' _HoldReturnValues, _DBErrorSuccess and _DBErrorMessage.
    ''' </summary>
    Friend Function GetBonusCodeInfo(ByVal Buffer As BonusCodeInfoBuffer) As Boolean

        _DBErrorMessage = ""
        _DBErrorSuccess = False
        ' The buffer is turned into text before the busy flag is claimed, so a failure here leaves
        ' the flag as it was.
        Dim sTranString As String = Buffer.ToString

        ' Waits for any other request using the shared flag to finish before claiming it, so this
        ' request does not overlap another that uses the flag.
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        EntryPoint._IsProcessing = True
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = True

        ' Hook our notify process to the Notify handlers. They are probably
        ' already hooked, but to be safe they are hooked here and unhooked below.
        AddHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessGetBonusCodeInfo
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Try
            _MySocket = EntryPoint._MySocketProxy
            _MySocket.TaskInfo = New TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
            With _MySocket
                ' The buffer text travels as the last argument of the command.
                .CommandInfo = New TELTANORDataStructures.ServerCommandInfo(.TaskInfo, "07", "01", "00", "N", sTranString)
                .SendCommand(.TaskInfo, .CommandInfo)
            End With
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are unhooked below.
            _DBErrorMessage = ex.Message
            EntryPoint._IsProcessing = False
        End Try

        ' The reply comes back through ProcessGetBonusCodeInfo, which clears the flag on status
        ' 03, 04 or any other unknown status; HandleTimeout and a failed send also clear it. This
        ' loop does not return until one of those runs.
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        ' Try to Unhook Our Events so that they won't keep notifying us when 
        ' processing occurs while we're gone.  If these are not hooked, then
        ' a trappable error will occur, so we should ignore all errors.
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        ' False unless a reply block with records or the end status arrived. After a timeout it
        ' stays False unless records had already come in.
        Return _DBErrorSuccess
    End Function
    ''' <summary>
    ''' Reply handler for GetBonusCodeInfo. Replies for any other command or option are ignored,
    ''' since the callback object is shared with other requests.
    ''' </summary>
    Private Sub ProcessGetBonusCodeInfo(ByVal sender As Object, ByRef MH As TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "07" And MH.strOption = "01" Then
            Dim intNumberRecsReceived As Integer = CInt(MH.strNum_Recs)
            Select Case MH.strStatus
                Case "01"
                    'Begin a block of records

                    EntryPoint._IsProcessing = True

                    ' empty the return Values
                    _NumOfRecsReturned = -1
                    ' Clearing here lets each reply start a fresh list; the next block appends
                    ' from index 0.
                    _HoldReturnValues = Nothing


                Case "02"
                    'Continue a block of records

                    EntryPoint._IsProcessing = True

                    Try
                        If intNumberRecsReceived > 0 Then
                            ' Success is set as soon as records arrive, before the end status.
                            _DBErrorSuccess = True
                            Dim BeginIdx As Integer = 1
                            ' Each record takes 35 characters. Example: a 70-character block holds
                            ' records at positions 1 and 36, and the loop stops at 71.
                            Dim DataLen As Integer = 35

                            While BeginIdx < strInfo.Length
                                _NumOfRecsReturned += 1

                                ReDim Preserve _HoldReturnValues(_NumOfRecsReturned)
                                _HoldReturnValues(_NumOfRecsReturned) = New PositionControlInfo
                                ' Mid returns fewer characters when the block ends early. A short
                                ' or malformed record makes FromString throw, and the Try drops
                                ' the rest of the block.
                                _HoldReturnValues(_NumOfRecsReturned).FromString(Mid(strInfo, BeginIdx, DataLen))
                                BeginIdx += DataLen
                            End While


                        End If

                    Catch ex As Exception
                    End Try

                Case "03"
                    'End a block of records

                    EntryPoint._IsProcessing = False

                    'Set the Return Value to Command Successful or Not
                    _DBErrorSuccess = True

                Case "04"
                    'Function terminated because of data base error
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    EntryPoint._IsProcessing = False

                Case Else
                    'invalid function status passed back to client
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    EntryPoint._IsProcessing = False

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Same request pattern as GetBonusCodeInfo, sending the save buffer as command 07, option 03;
    ''' the result lines go to _HoldSaveInfo.
    ''' </summary>
    Friend Function SaveBonusCodeInfo(ByVal Buffer As BonusCodeSaveBuffer) As Boolean

        _DBErrorMessage = ""
        _DBErrorSuccess = False
        Dim sTranString As String = Buffer.ToString

        ' Same wait-then-claim use of the shared flag as in GetBonusCodeInfo.
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        EntryPoint._IsProcessing = True
        EntryPoint._SCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint._SCB.ResetRecords()
        EntryPoint._SCB.SuppressStatus = True

        ' Hook our notify process to the Notify handlers. They are probably
        ' already hooked, but to be safe they are hooked here and unhooked below.
        AddHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo
        AddHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout

        Try
            _MySocket = EntryPoint._MySocketProxy
            _MySocket.TaskInfo = New TELTANORDataStructures.ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")
            With _MySocket
                .CommandInfo = New TELTANORDataStructures.ServerCommandInfo(.TaskInfo, "07", "03", "00", "N", sTranString)
                .SendCommand(.TaskInfo, .CommandInfo)
            End With
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are unhooked below.
            _DBErrorMessage = ex.Message
            EntryPoint._IsProcessing = False
        End Try

        ' Waits until ProcessSaveBonusCodeInfo or HandleTimeout clears the flag, unless the failed
        ' send above has already cleared it.
        While EntryPoint._IsProcessing = True
            Application.DoEvents()
        End While

        ' Try to Unhook Our Events so that they won't keep notifying us when 
        ' processing occurs while we're gone.  If these are not hooked, then
        ' a trappable error will occur, so we should ignore all errors.
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        Return _DBErrorSuccess
    End Function
    ''' <summary>
    ''' Reply handler for SaveBonusCodeInfo. It follows the same status steps as
    ''' ProcessGetBonusCodeInfo but stores 117-character SaveInformation records.
    ''' </summary>
    Private Sub ProcessSaveBonusCodeInfo(ByVal sender As Object, ByRef MH As TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        If MH.strCmd = "07" And MH.strOption = "03" Then
            Dim intNumberRecsReceived As Integer = CInt(MH.strNum_Recs)
            Select Case MH.strStatus
                Case "01"
                    'Begin a block of records

                    EntryPoint._IsProcessing = True

                    ' empty the return Values
                    _NumOfRecsReturned = -1
                    _HoldSaveInfo = Nothing


                Case "02"
                    'Continue a block of records

                    EntryPoint._IsProcessing = True

                    Try
                        If intNumberRecsReceived > 0 Then
                            ' Set as soon as result lines arrive, before the end status.
                            _DBErrorSuccess = True
                            Dim BeginIdx As Integer = 1
                            ' Example: a 234-character block holds two records, starting at
                            ' positions 1 and 118.
                            Dim DataLen As Integer = 117

                            While BeginIdx < strInfo.Length
                                _NumOfRecsReturned += 1

                                ReDim Preserve _HoldSaveInfo(_NumOfRecsReturned)
                                _HoldSaveInfo(_NumOfRecsReturned) = New SaveInformation
                                _HoldSaveInfo(_NumOfRecsReturned).FromString(Mid(strInfo, BeginIdx, DataLen))
                                BeginIdx += DataLen
                            End While


                        End If

                    Catch ex As Exception
                    End Try

                Case "03"
                    'End a block of records

                    EntryPoint._IsProcessing = False

                    'Set the Return Value to Command Successful or Not
                    _DBErrorSuccess = True

                Case "04"
                    'Function terminated because of data base error
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    EntryPoint._IsProcessing = False

                Case Else
                    'invalid function status passed back to client
                    _DBErrorSuccess = False
                    _DBErrorMessage = strInfo
                    EntryPoint._IsProcessing = False

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Timeout handler shared by both server calls. It unhooks both reply handlers and itself, then
    ''' clears the busy flag so the waiting loop returns. It does not set _DBErrorSuccess, which
    ''' keeps the value the call started with or that a reply gave it.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)
        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint._SCB.NotifyProcessCommand, AddressOf ProcessSaveBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint._SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        EntryPoint._IsProcessing = False

        Try
            ' Closes any progress display; errors are ignored.
            TELTANORGlobal.CloseProgress()
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
