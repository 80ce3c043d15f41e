' Shows, for one district, how each bonus code compares between two fiscal years. On load the form
' builds its grid columns and an empty DataTable of string columns. LoadData then packs the
' district, both years and the overlap flag into a fixed-width request and sends it through the
' socket proxy. It pumps window messages until ProcessGetBonusCodeInfo or HandleTimeout clears the
' _IsProcessing flag. The reply handler turns each returned record into a table row of readable
' text, and LoadData folds those rows by code into one grid line that shows which years hold the
' code and whether both years' rows match. Pressing Enter on, or clicking, the lookup column opens
' a modal detail view that receives the whole table and the selected code.
Imports TELTANORSystem.TELTANORNetBase.TELTANORGlobal
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations, System.Windows.Forms
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures, System.Threading
Imports TELTANORSystem.Communications, TELTANORSystem.Databases
Imports System.Data

''' <summary>
''' The values handed to the constructor stay fixed for the life of the form, and the grid is filled
''' once, from Load; no shown handler reloads it.
''' </summary>
Public Class frmBCCOPYDetail
    'Private members
    Private _SSManager As TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager

    ''' <summary>
    ''' Is True only while Form1_Load is running LoadData, and False at every other time.
    ''' </summary>
    Private _InitialLoad As Boolean = False

    Private _ScreenTitle As String = ""

    Private _District As String = ""
    ''' <summary>
    ''' One entry of the _BusinessRules array, which GetBusinessRule searches by TypeCode.
    ''' </summary>
    Private Class BusinessRules
        Public TypeCode As String
        Public Description As String
        Public RuleFlag As Boolean
        Public ProrateFlag As Boolean
        Public FTEFlag As Boolean
        Public LevelFlag As String
        Public NumberOfLevels As Integer
    End Class
    ''' <summary>
    ''' Holds the request parameters; GetBonusCodeInfo sends the text from ToString as the command
    ''' payload.
    ''' </summary>
    Public Class BonusCodeInfoBuffer
        Public FromFY As String = ""
        Public ToFY As String = ""
        Public District As String = ""
        Public Overlapping As Boolean = False
        ''' <summary>
        ''' Builds a fixed 32-character record: district in columns 1-3, FromFY in 4-7, ToFY in
        ''' 8-11, an overlap flag in 12, and spaces after that.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim _string As String = ""

            ' A Mid assignment only overwrites characters that already exist, so the string must
            ' be padded to full length first or the later assignments would have nothing to
            ' replace.
            _string = _string.PadRight(32, " "c)
            ' A district of "7" becomes "007". A district longer than 3 characters is not trimmed
            ' by PadLeft, but Mid writes only its first 3 characters.
            Mid(_string, 1, 3) = District.PadLeft(3, "0"c)
            ' Mid copies at most 4 characters. A shorter FromFY leaves the remaining spaces in
            ' place, and a longer one is cut to its first 4 characters; ToFY on the next line
            ' works the same way.
            Mid(_string, 4, 4) = FromFY
            Mid(_string, 8, 4) = ToFY
            ' True writes "Y" and False writes "N" in column 12. With district "7" and Overlapping
            ' True, the result starts "007", then the two 4-character years, then "Y", then 20
            ' spaces.
            If Overlapping Then
                Mid(_string, 12, 1) = "Y"
            Else
                Mid(_string, 12, 1) = "N"
            End If
            Return _string
        End Function
    End Class
    ''' <summary>
    ''' These three values come from the constructor. They label the year column headers, fill the
    ''' request, and decide whether a row counts as the From year or the To year.
    ''' </summary>
    Private _FromFY As String = ""
    Private _ToFY As String = ""
    Private _Overlap As Boolean = False
    ''' <summary>
    ''' SetupDataSetForItemRecords replaces this instance during Load. The reply handler adds rows
    ''' to the replacement, and LoadData and the detail view read it.
    ''' </summary>
    Private _BonusCode_DataTable As New DataTable
    ''' <summary>
    ''' Set from _MySocketProxy on each call to GetBonusCodeInfo.
    ''' </summary>
    Private _MySocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy
    ''' <summary>
    ''' Cleared at the start of every GetBonusCodeInfo call. The reply or timeout handler fills it,
    ''' and LoadData shows it when the call fails.
    ''' </summary>
    Private _DBErrorMessage As String = ""
    ''' <summary>
    ''' Starts each call as False and only becomes True when a success reply's records are
    ''' processed, so a timeout or send failure reports failure.
    ''' </summary>
    Private _DBErrorSuccess As Boolean = True

    'Members of the Buffer Grid
    Private _NumOfRecsReturned As Integer = -1
    Private _BusinessRules() As BusinessRules
    ''' <summary>
    ''' Kept as fields so that FormatMainGrid adds these exact image-column instances at positions
    ''' 0, 1 and 3.
    ''' </summary>
    Private _FYFromCol As New DataGridViewImageColumn
    Private _FYToCol As New DataGridViewImageColumn
    Private _LookupCol As New DataGridViewImageColumn

    ''' <summary>
    ''' Column positions used by SetCellValue and GetCellValue. They must match the order in which
    ''' FormatMainGrid adds the columns; letting the user reorder columns changes only the display
    ''' order, not these indices.
    ''' </summary>
    Private Const CFYFrom As Integer = 0
    Private Const CFYTo As Integer = 1
    Private Const CComparison As Integer = 2
    Private Const CLookup As Integer = 3
    Private Const CCode As Integer = 4
    Private Const CName As Integer = 5
    Private Const CDP As Integer = 6
    Private Const CBonusAmount As Integer = 7
    Private Const CUseFTE As Integer = 8
    Private Const CRetLoad As Integer = 9
    Private Const CBonusRate As Integer = 10
    Private Const CManuallyEnter As Integer = 11

    ''' <summary>
    ''' Sets the display status bar to blank.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub frmBCCOPYDetail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Me.KeyPress
        ' Any keystroke or click on the form clears the status text left by an earlier message.
        SetFormDisplayStatus(Me, "")
    End Sub
    ''' <summary>
    ''' Sets the display status bar to blank.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub frmBCCOPYDetail_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles Me.MouseClick
        SetFormDisplayStatus(Me, "")
    End Sub

    ''' <summary>
    ''' Loads 
    ''' </summary>
    ''' <param name="pFormName"></param>
    ''' <param name="pDistrict"></param>
    ''' <param name="pFromFY"></param>
    ''' <param name="pToFY"></param>
    ''' <param name="pOverlap"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal pFormName As String,
                   ByRef pDistrict As String,
                   ByRef pFromFY As String,
                   ByRef pToFY As String,
                   ByRef pOverlap As Boolean)
        ' The ByRef parameters are only read: their values are copied into fields, and the
        ' caller's variables are never changed.
        MyBase.New()
        InitializeComponent()
        _ScreenTitle = pFormName
        _District = pDistrict
        _FromFY = pFromFY
        _ToFY = pToFY
        _Overlap = pOverlap
        ' The group box caption comes from EntryPoint._DistrictRecord, looked up with the district
        ' passed in.
        grpGrid.Text = EntryPoint._DistrictRecord(_District)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' Order matters here. Saved form settings and the caption are applied first, the grid
        ' columns must exist before LoadData writes cells by index, and the DataTable must exist
        ' before the reply handler adds rows to it.
        SetupIcons()
        Me.LoadSettings()
        setupFormCaption()

        _SSManager = New TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True,
                                     True,
                                     True,
                                     False,
                                     False,
                                     False,
                                     True,
                                     True,
                                     True,
                                     TELTANORStatusStripMode.Auto,
                                     DATA_FORM_MODE.ADD_MODE)

        ' The folder that grdMain.OutputGrid uses when the grid output command runs.
        grdMain.FileSaveLocation = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"

        ' Grid settings are loaded at the end of FormatMainGrid, so saved widths apply to columns
        ' that already exist.
        FormatMainGrid()
        SetupDataSetForItemRecords()

        ' LoadData runs inside Load, so the form first appears with the grid already filled, or
        ' with an error already shown.
        _InitialLoad = True
        LoadData()
        _InitialLoad = False
    End Sub

    ''' <summary>
    ''' Saves the user settings when the form closes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub frmBCCOPYDetail_FormClosing(sender As Object,
                                            e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        ' Closing by any route, including the Return button, saves the form and grid layout under
        ' the same key that FormatMainGrid loads.
        Me.SaveSettings()
    End Sub

    ''' <summary>
    ''' Opens the detail view of the bonus code when Enter is pressed in the lookup column.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub grdMain_KeyDown(ByVal sender As Object,
                                ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles grdMain.KeyDown

        ' Only Enter pressed while the current column is the binoculars column opens the detail
        ' view; Enter in any other column is left to the grid.
        If e.KeyValue = Keys.Enter AndAlso grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
            Try
                ' The wait cursor acts as a busy flag. While a detail view is open, or another
                ' action is running, a second request is ignored.
                If (Me.Cursor = Cursors.WaitCursor) Then Exit Sub
                Me.Cursor = Cursors.WaitCursor

                ' The code is read from the Code column of the current row. The detail view
                ' receives the whole table and filters it itself using this code.
                Dim pBonusCode As String = grdMain.GetCellValue(CCode, grdMain.GetCurrentRow).ToString
                Dim objAccountView As New frmViewDataTable(_ScreenTitle,
                                                           _District,
                                                           _FromFY,
                                                           _ToFY,
                                                           _BonusCode_DataTable,
                                                           pBonusCode)
                ' ShowDialog blocks until the view closes. Dispose then frees it, because a form
                ' shown modally is not disposed when it closes.
                objAccountView.ShowDialog(Me)
                objAccountView.Dispose()
            Catch ex As Exception
                ' Any failure opening the view is shown in a message box titled with the screen
                ' name, and the cursor is restored in the Finally block.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, _ScreenTitle)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Executes when user clicks on a cell in the grid.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub grdMain_MouseClick(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles grdMain.MouseClick

        ' Behaves like the Enter key handler, but no key check is needed: any click is acted on
        ' whenever the current column is the lookup column.
        If grdMain.ColIndex = grdMain.Columns(CLookup).Index Then
            Try
                If (Me.Cursor = Cursors.WaitCursor) Then Exit Sub
                Me.Cursor = Cursors.WaitCursor

                Dim pBonusCode As String = grdMain.GetCellValue(CCode, grdMain.GetCurrentRow).ToString
                Dim objAccountView As New frmViewDataTable(_ScreenTitle,
                                                           _District,
                                                           _FromFY,
                                                           _ToFY,
                                                           _BonusCode_DataTable,
                                                           pBonusCode)
                objAccountView.ShowDialog(Me)
                objAccountView.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, _ScreenTitle)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Executes on the tsbReturnMain Button Click Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub tsbReturn_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) _
    Handles tsbReturnMain.Click, mnuReturnMain.Click


        ' The same wait-cursor guard as the grid handlers, so Close cannot run while another
        ' action is still busy.
        If (Me.Cursor = Cursors.WaitCursor) Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Close raises FormClosing, which saves the settings.
            Me.Close()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Executes on the Grid Output S Click event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub mnuGridOutput_Click(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) _
    Handles mnuGridOutput.Click, tsbGridOutput.Click

        If (Me.Cursor = Cursors.WaitCursor) Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Exports the grid's contents. Any error is swallowed and only the cursor is reset.
            grdMain.OutputGrid()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Executes on the printscreen Click event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub tsbPrintScreen_Click(ByVal sender As System.Object,
                                     ByVal e As System.EventArgs) _
    Handles tsbPrintScreen.Click, mnuPrint.Click

        If (Me.Cursor = Cursors.WaitCursor) Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            'Print Form
            TELTANORSystem.TELTANORNetBase.TELTANORFormPrinter.PrintForm(Me, True, True)

        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Executes to setup the grid and bring in all of the records from the files that were just 
    ''' copied. These records will allow the user to tell which records were copied.
    ''' </summary>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub LoadData()

        Try

            ' The request is built from the constructor values; the buffer's ToString turns it
            ' into the 32-character payload.
            Dim pBuffer As New BonusCodeInfoBuffer
            pBuffer.District = _District
            pBuffer.FromFY = _FromFY
            pBuffer.ToFY = _ToFY
            pBuffer.Overlapping = _Overlap

            ' On failure or timeout the table has no rows and the loop below adds nothing; the
            ' server's text or the timeout is shown.
            If Not GetBonusCodeInfo(pBuffer) AndAlso _DBErrorMessage <> "" Then MsgBox(_DBErrorMessage, MsgBoxStyle.OkOnly, _ScreenTitle)

            ' The grid is cleared before the loop. Even when the request fails, any earlier rows
            ' are gone and the grid stays empty.
            grdMain.ClearGrid()

            Dim pBonusCodes As New List(Of String)
            Dim RowIdx As Integer = -1

            ' Each distinct code gives one grid line. The first row seen for a code decides which
            ' year is the primary row, and a DataView search then finds the row for the other
            ' year.
            For Each _row As DataRow In _BonusCode_DataTable.Rows
                Try
                    Dim pCode As String = ""
                    ' Codes are compared after Trim, so "A1" and "A1 " count as the same code.
                    pCode = _row("Code").ToString.Trim

                    ' Any later row for a code that already has a line is skipped. For example,
                    ' with rows (A, From), (A, To), (B, To), the second A row is skipped and B
                    ' gets its own line.
                    If pBonusCodes.Contains(pCode) Then
                        Continue For
                    Else
                        pBonusCodes.Insert(0, pCode)
                    End If

                    ' Any Year value other than _FromFY is treated as the To-year row, even when
                    ' it does not equal _ToFY.
                    Dim pYr As String = _row("Year").ToString.Trim

                    Dim pFromRowExists As Boolean = False
                    Dim pFromRow As DataRow = Nothing

                    Dim pToRowExists As Boolean = False
                    Dim pToRow As DataRow = Nothing
                    If pYr = _FromFY Then
                        pFromRowExists = True
                        pFromRow = _row
                    Else
                        pToRowExists = True
                        pToRow = _row
                    End If

                    ' Repeat thru the rows in the data table to find the other row
                    Dim FilterString As String = ""
                    ' The filter looks for the opposite year: a From row searches for the To year,
                    ' and a To row searches for the From year. In the example, B's To row searches
                    ' for the From year, finds nothing, and is shown with a delete icon under the
                    ' From column.
                    If pFromRowExists Then
                        'This is the reverse case, the above search did not catch this case.
                        FilterString = "Code = '" & pCode & "' AND Year = '" & _ToFY & "'"
                    Else
                        FilterString = "Code = '" & pCode & "' AND Year = '" & _FromFY & "'"
                    End If
                    ' CurrentRows includes every row the reply handler added. The sort by Code has
                    ' no effect on which row comes first, because every match has the same code
                    ' and year.
                    Dim _view As New DataView(_BonusCode_DataTable,
                                              FilterString,
                                              "Code",
                                              DataViewRowState.CurrentRows)

                    ' Count is used as a Boolean, so any nonzero count means found. Only the first
                    ' match is used.
                    If _view.Count Then

                        If pFromRowExists Then
                            pToRowExists = True
                            pToRow = _view(0).Row
                        Else
                            pFromRowExists = True
                            pFromRow = _view(0).Row
                        End If
                    End If

                    ' RowIdx counts the grid lines added so far and is used as the row index for
                    ' every SetCellValue call. It starts at -1, so the first line is row 0.
                    With grdMain
                        .AddRow()
                        RowIdx = RowIdx + 1

                        ' A check icon means the year has the code and a delete icon means it does
                        ' not. Each icon is an Icon object that the image column renders.
                        If pFromRowExists Then
                            'Set the initial value in the first column to something
                            .SetCellValue(CFYFrom, RowIdx, GetTELTANORIcon("icoCHECKSINGLE24"))
                        Else
                            'Set the initial value in the first column to something
                            .SetCellValue(CFYFrom, RowIdx, GetTELTANORIcon("icoDELETE24"))
                        End If

                        If pToRowExists Then
                            'Set the initial value in the first column to something
                            .SetCellValue(CFYTo, RowIdx, GetTELTANORIcon("icoCHECKSINGLE24"))
                        Else
                            'Set the initial value in the first column to something
                            .SetCellValue(CFYTo, RowIdx, GetTELTANORIcon("icoDELETE24"))
                        End If

                        ' Starts as True. Only a field difference found in the loop below turns it
                        ' False, and it is only used when both years are present.
                        Dim pSame As Boolean = True

                        If pFromRowExists And pToRowExists Then
                            Try
                                ' Every column except Year is compared as trimmed text, in table
                                ' order. For example, if the two rows match everywhere except
                                ' BonusAmount "$10.00" against "$12.00", the line reads
                                ' "Different". A column added in SetupDataSetForItemRecords is
                                ' therefore included in the comparison automatically.
                                For Idx As Integer = 0 To _BonusCode_DataTable.Columns.Count - 1
                                    ' The match is on Caption. The columns never set a Caption, so
                                    ' it equals the ColumnName.
                                    If _BonusCode_DataTable.Columns(Idx).Caption <> "Year" AndAlso
                                        Not pFromRow(Idx).ToString.Trim = pToRow(Idx).ToString.Trim Then
                                        pSame = False
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        End If

                        ' When only one year has the code, the Comparison cell is left empty.
                        If pFromRowExists And pToRowExists Then
                            If pSame Then
                                .SetCellValue(CComparison, RowIdx, "Same")
                            Else
                                .SetCellValue(CComparison, RowIdx, "Different")
                            End If
                        End If

                        'Drill Down with the magnifying glass
                        .SetCellValue(CLookup, RowIdx, GetTELTANORIcon("icoBINOCULR24"))

                        ' The displayed values come from the From row when it exists, and from the
                        ' To row otherwise. A "Different" line therefore shows the From-year
                        ' values.
                        If pFromRowExists Then
                            .SetCellValue(CCode, RowIdx, pFromRow("Code").ToString.Trim)
                            .SetCellValue(CName, RowIdx, pFromRow("Name").ToString.Trim)
                            .SetCellValue(CDP, RowIdx, pFromRow("DP").ToString.Trim)
                            .SetCellValue(CBonusAmount, RowIdx, pFromRow("BonusAmount").ToString.Trim)
                            .SetCellValue(CRetLoad, RowIdx, pFromRow("RetLoad").ToString.Trim)
                            .SetCellValue(CBonusRate, RowIdx, pFromRow("BonusRate").ToString.Trim)
                            .SetCellValue(CUseFTE, RowIdx, pFromRow("UseFTE").ToString.Trim)
                            .SetCellValue(CManuallyEnter, RowIdx, pFromRow("ManuallyEnter").ToString.Trim)
                        Else
                            .SetCellValue(CCode, RowIdx, pToRow("Code").ToString.Trim)
                            .SetCellValue(CName, RowIdx, pToRow("Name").ToString.Trim)
                            .SetCellValue(CDP, RowIdx, pToRow("DP").ToString.Trim)
                            .SetCellValue(CBonusAmount, RowIdx, pToRow("BonusAmount").ToString.Trim)
                            .SetCellValue(CRetLoad, RowIdx, pToRow("RetLoad").ToString.Trim)
                            .SetCellValue(CBonusRate, RowIdx, pToRow("BonusRate").ToString.Trim)
                            .SetCellValue(CUseFTE, RowIdx, pToRow("UseFTE").ToString.Trim)
                            .SetCellValue(CManuallyEnter, RowIdx, pToRow("ManuallyEnter").ToString.Trim)
                        End If

                    End With

                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enable and disable fields
    ''' </summary>
    ''' <remarks>
    '''
    ''' </remarks>
    Private Sub EnableDisableFields()

    End Sub

    ''' <summary>
    ''' Loads the user settings for this screen
    ''' </summary>
    ''' <remarks>
    ''' Loads form settings.
    ''' </remarks>
    Private Sub LoadSettings()
        'Set form position
        LoadFormSettings(Me, 1189, 598, "")
    End Sub

    ''' <summary>
    ''' Saves the user settings for this screen
    ''' </summary>
    ''' <remarks>
    ''' Saves grid and form settings.
    ''' </remarks>
    Private Sub SaveSettings()
        'Save form position
        SaveFormSettings(Me, "")

        'Save grid position and column widths
        SaveGridSettings(grdMain, True, True, True, "frmBCCOPYDetailGrid")
    End Sub


    Private Sub setupFormCaption()
        Try
            Dim pDistrictName = _DistrictRecord.Item(TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo)
            TELTANORSystem.TELTANORNetBase.CoreRoutines.SetupFormCaption(Me, _ScreenTitle, pDistrictName)
        Catch ex As Exception
            TELTANORSystem.TELTANORNetBase.CoreRoutines.SetupFormCaption(Me, _ScreenTitle, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo & " - NO NAME")
        End Try
    End Sub

    ''' <summary>
    ''' This method sets up the main grid with the columns needed for the data to be displayed 
    ''' on the screen. 
    ''' The Icon fields are used to disply the magnifying glass to launch the additonal Real Pay and Bonus Codes.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormatMainGrid()

        ' A fixed-width Courier New font is used for both the cells and the headers.
        With grdMain
            .AutoGenerateColumns = False
            .GridFont = New Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            .HeaderFont = New Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            ' Columns are added in the order that the index constants expect: two year icon
            ' columns, Comparison, the lookup icon, then the data columns.
            .Columns.Add(_FYFromCol)
            .Columns(CFYFrom).Name = "FromYear"
            ' The header shows the year value passed to the constructor, prefixed with "FY ".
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

            ' Text columns are added by name and header text, then set up through their names.
            .Columns.Add("Comparison", "Comparison")
            .Columns("Comparison").HeaderText = "Comparison"
            .Columns("Comparison").Width = 85
            .Columns("Comparison").ReadOnly = True
            .Columns("Comparison").Visible = True
            .Columns("Comparison").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Comparison").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Comparison").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Comparison").DataPropertyName = "Comparison"

            'This Icon Column allows a magnifying glass to be shown for the Drill Down to get additional records
            .Columns.Add(_LookupCol)
            .Columns(CLookup).Name = "Lookup"
            .Columns(CLookup).HeaderText = ""
            .Columns("Lookup").Width = 40
            .Columns("Lookup").ReadOnly = False
            .Columns("Lookup").Visible = True
            .Columns("Lookup").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Lookup").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Lookup").DataPropertyName = "Lookup"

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
            .Columns("Name").Width = 257
            .Columns("Name").ReadOnly = True
            .Columns("Name").Visible = True
            .Columns("Name").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Name").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Name").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Name").DataPropertyName = "Name"

            .Columns.Add("DP", "DP")
            .Columns("DP").HeaderText = "D/P"
            .Columns("DP").Width = 80
            .Columns("DP").ReadOnly = True
            .Columns("DP").Visible = True
            .Columns("DP").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DP").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DP").DataPropertyName = "DP"

            .Columns.Add("BonusAmount", "BonusAmount")
            .Columns("BonusAmount").HeaderText = "Bonus Amount"
            .Columns("BonusAmount").Width = 110
            .Columns("BonusAmount").ReadOnly = True
            .Columns("BonusAmount").Visible = True
            .Columns("BonusAmount").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("BonusAmount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("BonusAmount").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("BonusAmount").DataPropertyName = "BonusAmount"

            .Columns.Add("UseFTE", "UseFTE")
            .Columns("UseFTE").HeaderText = "Use FTE"
            .Columns("UseFTE").Width = 40
            .Columns("UseFTE").ReadOnly = True
            .Columns("UseFTE").Visible = True
            .Columns("UseFTE").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("UseFTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("UseFTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("UseFTE").DataPropertyName = "UseFTE"

            .Columns.Add("RetLoad", "RetLoad")
            .Columns("RetLoad").HeaderText = "Ret Load"
            .Columns("RetLoad").Width = 150
            .Columns("RetLoad").ReadOnly = True
            .Columns("RetLoad").Visible = True
            .Columns("RetLoad").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("RetLoad").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("RetLoad").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("RetLoad").DataPropertyName = "RetLoad"

            .Columns.Add("BonusRate", "BonusRate")
            .Columns("BonusRate").HeaderText = "Bonus Rate"
            .Columns("BonusRate").Width = 80
            .Columns("BonusRate").ReadOnly = True
            .Columns("BonusRate").Visible = True
            .Columns("BonusRate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("BonusRate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("BonusRate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("BonusRate").DataPropertyName = "BonusRate"

            .Columns.Add("ManuallyEnter", "ManuallyEnter")
            .Columns("ManuallyEnter").HeaderText = "Manually Enter"
            .Columns("ManuallyEnter").Width = 65
            .Columns("ManuallyEnter").ReadOnly = True
            .Columns("ManuallyEnter").Visible = True
            .Columns("ManuallyEnter").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("ManuallyEnter").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("ManuallyEnter").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("ManuallyEnter").DataPropertyName = "ManuallyEnter"

            ' Restores saved column settings under the same key that SaveSettings writes. This
            ' must come after every column has been added, or there would be nothing to apply them
            ' to.
            LoadGridSettings(grdMain,
                             True,
                             True,
                             False,
                             "frmBCCOPYDetailGrid")
        End With
    End Sub

    ''' <summary>
    ''' Every column is a string, so the reply handler stores display text such as "Yes" or
    ''' "$10.00". LoadData and the detail view read these columns by name.
    ''' </summary>
    Friend Sub SetupDataSetForItemRecords()
        'This method will set up the data set for the main grid that is used to 
        'hold a copy of the data returned from the various server calls to change the screen
        'mode.  It will be filled with records from various server calls.

        Try

            'Reset the data table..
            _BonusCode_DataTable = New DataTable

            ' One DataColumn variable is reused. Each New creates a fresh column before it is
            ' added, since a column cannot belong to a table twice.
            Dim col As DataColumn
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
            col.ColumnName = "StubName"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "DP"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "BonusAmount"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "UseFTE"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "RetLoad"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "BonusRate"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "ManuallyEnter"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "LoadedFromPC"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "RetPC"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "RetCC"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "RFU9"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "RFU10"
            col.DataType = System.Type.GetType("System.String")
            _BonusCode_DataTable.Columns.Add(col)

            ' AcceptChanges is called on the schema only; the table has no rows at this point.
            _BonusCode_DataTable.AcceptChanges()

        Catch ex As Exception
            ' If building the schema fails, the table becomes Nothing. The reply handler's row
            ' adds then fail inside its own Try, and LoadData's loop throws into its outer Catch,
            ' which leaves the grid empty.
            _BonusCode_DataTable = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' This method sets up the icons for the forms main toolbar
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupIcons()
        'Create Toolstrip Items.
        mnuReturnMain.ToolTipText = "Close [F12]"
        ' The menu items and toolbar buttons that run the same action get the same icon; the
        ' tooltips list the key shown to the user.
        mnuReturnMain.Image = GetTELTANORIcon("icoEXITS24").ToBitmap
        mnuPrint.ToolTipText = "Print this Form [F11]"
        mnuPrint.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        mnuGridOutput.Image = GetTELTANORIcon("icoTABLE24").ToBitmap
        'Create Toolstrip Items.
        tsbReturnMain.ToolTipText = "Close [F12]"
        tsbReturnMain.Image = GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbPrintScreen.ToolTipText = "Print this Form [F11]"
        tsbPrintScreen.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]"
        tsbGridOutput.Image = GetTELTANORIcon("icoTABLE24").ToBitmap

        ' The window icon is also taken from the same icon lookup.
        Me.Icon = GetTELTANORIcon("icoQSSCHARTOFACCOUNTS24")

    End Sub

    ''' <summary>
    ''' Searches _BusinessRules in a straight line, comparing trimmed type codes, and returns the
    ''' first match.
    ''' </summary>
    Private Function GetBusinessRule(ByVal HoldType As String) As BusinessRules
        'Returns the bussiness rule information for a hold type.
        Try

            ' UBound fails on an array that was never assigned. The Catch turns that case into
            ' Nothing, the same result as no match.
            For idx As Integer = 0 To UBound(_BusinessRules, 1)
                If HoldType.Trim = _BusinessRules(idx).TypeCode.Trim Then
                    Return _BusinessRules(idx)
                End If
            Next
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#Region " PC Communication Routines "

    ''' <summary>
    ''' Executes the server side code to see what is out there..
    ''' </summary>
    ''' <param name="Buffer">
    ''' Structure for what is being passed to the server
    ''' 
    ''' District - district number
    ''' 
    ''' FromFY - The From fiscal year
    ''' 
    ''' ToFY - The To fiscal year
    ''' 
    ''' Overlapping - overlap flag
    ''' </param>
    ''' <returns> 
    ''' A Return success or failure.
    ''' </returns>
    ''' <remarks> 
    ''' 
    ''' </remarks>
    Friend Function GetBonusCodeInfo(ByVal Buffer As BonusCodeInfoBuffer) As Boolean
        ' The error state is reset before anything else, so a message or success flag from an
        ' earlier call cannot leak into this one.
        _DBErrorMessage = ""
        _DBErrorSuccess = False

        ' The payload is fixed before the wait, so any later change to the buffer does not affect
        ' this request.
        Dim SendString As String = Buffer.ToString

        'assign message processor
        While _IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        ' The wait above lets any request already in flight finish first. The flag is then held
        ' until ProcessGetBonusCodeInfo, HandleTimeout or a failed send clears it.
        _IsProcessing = True

        ' Cached records are cleared so that the handler only sees this reply's records. Both
        ' handlers are attached before the send, so a fast reply cannot arrive with nothing
        ' listening.
        With _SCB
            .Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
            .ResetRecords()
            .SuppressStatus = True
            AddHandler .NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
            AddHandler .NotifyServerTimeout, AddressOf HandleTimeout
        End With

        Try
            ' The command codes and the task text are passed as they are; only SendString carries
            ' values from this form.
            _MySocket = _MySocketProxy

            _MySocket.TaskInfo = New ServerTaskInfo("QPERSONNEL", "HRUTL", "GENERAL")

            With _MySocket
                .CommandInfo = New ServerCommandInfo(.TaskInfo,
                                                     "08",
                                                     "02",
                                                     "00",
                                                     "N",
                                                     SendString)
                .SendCommand(.TaskInfo, .CommandInfo)
            End With
        Catch ex As Exception
            ' No reply comes for a command that could not be sent, so the flag is cleared here
            ' and the handlers are removed below.
            _DBErrorMessage = ex.Message
            _IsProcessing = False
        End Try

        ' Pumps window messages until the reply handler, the timeout handler or the send-failure
        ' Catch clears the flag. This method sets no time limit of its own, so it returns only
        ' after one of those runs.
        While _IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        ' Handlers are removed after every call; otherwise the next call's AddHandler would attach
        ' them again and each reply would be processed twice. Each removal is wrapped separately
        ' so that one failure does not stop the other.
        Try
            RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        ' True only when a success reply's records were processed; the table rows are the real
        ' output.
        Return _DBErrorSuccess

    End Function

    ''' <summary>
    ''' Wait for calling form to tell us to process the records..
    ''' Then set out initial values and process the server handshaking.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="MH"></param>
    ''' <param name="strInfo"></param>
    ''' <param name="ServerReqStatus"></param>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub ProcessGetBonusCodeInfo(ByVal sender As Object,
                                        ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET,
                                        ByVal strInfo As String,
                                        ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        ' Replies for any other command or option are ignored. The flag then stays set and the
        ' wait in GetBonusCodeInfo goes on.
        If MH.strCmd = "08" And MH.strOption = "02" Then
            Dim Records() As String = _SCB.Records
            ' An empty first slot means the server returned no records. The flag is cleared so the
            ' wait ends, and _DBErrorSuccess stays False, so the call reports failure and the grid
            ' stays empty. A failure reply keeps the server's text as the error message.
            If Records(LBound(Records)) Is Nothing Then
                'No records were returned
                If MH.strStatus <> "03" Then _DBErrorMessage = strInfo
                _IsProcessing = False
                Exit Sub
            Else
                ' The cached records are split into individual records of the size given in the
                ' reply header.
                Dim PassedRecords() As String = SplitRecords(Records, MH.strRec_Size)
                'Process the records
                Try
                    ' Only status "03" builds rows. Every other status, including "04" and "05",
                    ' records failure with the server's text.
                    Select Case MH.strStatus
                        Case "03"
                            ' Each split record is cut to the record length reported for the
                            ' server's data type before parsing. A shorter record is passed on
                            ' whole.
                            Dim recsize As Integer = PERPAY.M_BONUS_CODE.GetSize(_MySocketProxy.ServerDataType)

                            For idx As Integer = 0 To UBound(PassedRecords)
                                Dim PERPAY_BonusCodeRecord As PERPAY.M_BONUS_CODE
                                PERPAY_BonusCodeRecord = New PERPAY.M_BONUS_CODE
                                ' A record that fails to parse throws out of the loop into the
                                ' outer Catch. Records after it are lost, and the flag is still
                                ' cleared below.
                                PERPAY_BonusCodeRecord = PERPAY_BonusCodeRecord.FromString(Mid(PassedRecords(idx), 1, recsize), _MySocketProxy.ServerDataType)

                                Try
                                    Dim NewRow As DataRow = _BonusCode_DataTable.NewRow()
                                    With PERPAY_BonusCodeRecord
                                        ' Year holds whatever getFullYear returns. LoadData
                                        ' matches it against _FromFY and _ToFY as exact trimmed
                                        ' text.
                                        NewRow("Year") = getFullYear(.MbcYrNo)
                                        NewRow("Code") = .MbcCode
                                        NewRow("Name") = .MbcName
                                        NewRow("StubName") = .MbcStubName
                                        NewRow("Abbrev") = .MbcAbbr
                                        ' Flag letters are turned into words. An unknown flag
                                        ' becomes a single space, which the grid's Trim turns into
                                        ' an empty cell.
                                        Select Case .MbcDPFlag
                                            Case "D"
                                                NewRow("DP") = "Dollar"
                                            Case "P"
                                                NewRow("DP") = "Percent"
                                            Case Else
                                                NewRow("DP") = " "
                                        End Select
                                        ' Currency format with two decimals in the current
                                        ' culture, for example 1500 becomes "$1,500.00" under US
                                        ' settings. Comparison checks this formatted text, not the
                                        ' number.
                                        NewRow("BonusAmount") = .MbcAmount.ToString("C2")
                                        If .MbcFteFactor = "Y" Then
                                            NewRow("UseFTE") = "Yes"
                                        Else
                                            NewRow("UseFTE") = "No"
                                        End If

                                        Select Case .MbcRetLoadFlag
                                            Case "S"
                                                NewRow("RetLoad") = "Separate"
                                            Case "X"
                                                NewRow("RetLoad") = "Separate Same Base"
                                            Case Else
                                                NewRow("RetLoad") = " "
                                        End Select

                                        Select Case .MbcRateType
                                            Case "A"
                                                NewRow("BonusRate") = "Annual"
                                            Case "L"
                                                NewRow("BonusRate") = "Lump sum"
                                            Case "H"
                                                NewRow("BonusRate") = "Hourly"
                                            Case "D"
                                                NewRow("BonusRate") = "Daily"
                                            Case "U"
                                                NewRow("BonusRate") = "Units"
                                            Case Else
                                                NewRow("BonusRate") = " "
                                        End Select

                                        If .MbcManualFlag = "Y" Then
                                            NewRow("ManuallyEnter") = "Yes"
                                        Else
                                            NewRow("ManuallyEnter") = "No"
                                        End If

                                        If .MbcLoadPcFlag = "Y" Then
                                            NewRow("LoadedFromPC") = "Yes"
                                        Else
                                            NewRow("LoadedFromPC") = "No"
                                        End If

                                        NewRow("RetPC") = .MbcRetLoadPc
                                        NewRow("RetCC") = .MbcRetLoadCc
                                        NewRow("RFU9") = .MbcRfuFlag9
                                        NewRow("RFU10") = .MbcRfuFlag10
                                        _BonusCode_DataTable.Rows.Add(NewRow)
                                    End With

                                Catch ex As Exception
                                End Try

                                ' Set after each record even when building its row failed and was
                                ' swallowed, so one processed record is enough for success. An
                                ' empty record list skips the loop and stays False.
                                _DBErrorSuccess = True

                            Next
                        ' Keeps the server text for LoadData to display; the result is the same as
                        ' the Case Else branch.
                        Case "04"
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
                ' Cleared whatever the status, or after a swallowed error, so the wait in
                ' GetBonusCodeInfo always ends once a matching reply arrives.
                _IsProcessing = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Detaches both handlers first, so a reply that comes in after the timeout is not processed
    ''' into the table.
    ''' </summary>
    Private Sub HandleTimeout(ByVal sender As Object)
        Try
            RemoveHandler _SCB.NotifyReceiveComplete, AddressOf ProcessGetBonusCodeInfo
        Catch ex As Exception
        End Try
        Try
            RemoveHandler _SCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' _DBErrorSuccess is still False from the start of the call, so LoadData shows this
        ' message.
        _DBErrorMessage = "Server timed out"
        _IsProcessing = False
        Try
            ' Any error from closing a progress display is ignored, so the timeout still ends the
            ' wait.
            CloseProgress()
        Catch ex As Exception
        End Try
    End Sub


#End Region

End Class
