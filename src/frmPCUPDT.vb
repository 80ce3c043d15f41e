' Edits, for one two-character year, a grid of districts that each carry up to three pay-name and
' date pairs, backed by a PCUPDT record set that loads, validates and saves them. On load a
' BackgroundWorker fetches the PERPAY.DISTRICT MF into _DistrictsDictionary while the form spins
' on DoEvents until _BackgroundMFReceived is set. Only then does GetRecord rebuild the pay-name
' lists, the grid columns and the rows. Save, refresh and set defaults first copy every grid row
' back into _CurrentRecords, then work on the records and redraw the grid from them.
' _LoadingRecords suppresses dirty tracking while code fills the grid, and _IsDirty, together with
' write access, decides whether the save commands are enabled.
Imports TELTANORSystem
Imports TELTANORSystem.Databases
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.TELTANORNetBase

Public Class frmPCUPDT
    Inherits VirtualDataForm

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Builds the form for a given link node. InitializeComponent must run first because the
    ''' startup steps set icons and tooltips on designer controls. EnableDisableFields then starts
    ''' the save commands disabled, since _IsDirty is still False.
    ''' </summary>
    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        MyBase.New(caller, referenceNode, reportReq)
        InitializeComponent()
        PerformStartupChores()
        EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Same startup sequence as the other constructor, for a request with no reference node passed
    ''' in.
    ''' </summary>
    Public Sub New(ByVal caller As Object, ByVal reportReq As Request)
        MyBase.new(caller, reportReq)
        InitializeComponent()

        PerformStartupChores()
        EnableDisableFields()
    End Sub
#End Region

#Region "Constructor Items"

    ''' <summary>
    ''' Save and Save-and-Close, on both the toolbar and the menu, follow _IsDirty. The second block
    ''' then forces them off when global write access is missing or the current link node is not
    ''' writable, so they stay disabled even after edits. It has to be called again after every
    ''' change to _IsDirty.
    ''' </summary>
    Private Sub EnableDisableFields()
        tsbSave.Enabled = _IsDirty
        tsbSaveClose.Enabled = _IsDirty
        tsmSave.Enabled = _IsDirty
        tsmSaveClose.Enabled = _IsDirty

        If Not TELTANORNetBase.TELTANORGlobal.GlobalWriteAccess Or Not Me.CurrReferenceLinkNode.Writable Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
        End If
    End Sub

    Private Sub PerformStartupChores()

        SetupToolbarAndMenus()

        _SSManager = New TELTANORNetBase.TELTANORStatusStripManager(Me)
        ' The boolean flags choose which status strip parts appear; the last two arguments put the
        ' strip in designated form mode and the form in update mode.
        _SSManager.SetUpStatusStrips(True,
                                    True,
                                    True,
                                    False,
                                    False,
                                    False,
                                    True,
                                    True,
                                    True,
                                    ConstantsAndStructures.TELTANOREnumerations.TELTANORStatusStripMode.DesignatedFormMode,
                                    ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE.UpdateMode)
    End Sub

    ''' <summary>
    ''' Sets the form icon and gives each toolbar button and its matching menu item the same image.
    ''' Toolbar tooltips name a key in brackets, and menu tooltips do not.
    ''' </summary>
    Private Sub SetupToolbarAndMenus()
        Me.Icon = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")

        tsbSave.ToolTipText = "Save [F9]"
        tsbSave.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]"
        tsbClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]"
        tsbSaveClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsbPrintForm.ToolTipText = "Print this Form [F11]"
        tsbPrintForm.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        tsmSave.ToolTipText = "Save"
        tsmSave.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsmSaveClose.ToolTipText = "Save and Close"
        tsmSaveClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsmPrintForm.ToolTipText = "Print this Form"
        tsmPrintForm.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsmClose.ToolTipText = "Close this Form"
        tsmClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

        btnFiscalDown.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoPREVIOUS16").ToBitmap
        btnFiscalUp.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoNEXT16").ToBitmap

        tsbDeleteRow.ToolTipText = "Delete District [Ctrl + F7]"
        tsbDeleteRow.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap
        tsmDeleteRow.ToolTipText = "Delete District"
        tsmDeleteRow.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap

        tsbAddRow.ToolTipText = "Add District [Ctrl + F6]"
        tsbAddRow.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoCREATE24").ToBitmap
        tsmAddRow.ToolTipText = "Add District"
        tsmAddRow.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoCREATE24").ToBitmap

        tsbInitAll.ToolTipText = "Initialize All Districts [Ctrl + F8]"
        tsbInitAll.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
        tsmInitAll.ToolTipText = "Initialize All Districts"
        tsmInitAll.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap

        tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]"
        tsbGridOutput.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap
        tsmGridOutput.ToolTipText = "Grid Output"
        tsmGridOutput.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap

        tsbRefresh.ToolTipText = "Refresh [F3]"
        tsbRefresh.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoGO2LEFTRETURN_24").ToBitmap
        tsmRefresh.ToolTipText = "Refresh"
        tsmRefresh.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoGO2LEFTRETURN_24").ToBitmap
    End Sub
#End Region

#Region "Globals "
    ''' <summary>
    ''' True while code is filling or clearing the grid, so the cell change and content click
    ''' handlers ignore those changes instead of marking the form dirty.
    ''' </summary>
    Private _LoadingRecords As Boolean = False

    ''' <summary>
    ''' Set by any edit, add, delete, default or initialize action, and cleared only in GetRecord.
    ''' It drives the save commands and the unsaved-changes prompts.
    ''' </summary>
    Private _IsDirty As Boolean = False
    ''' <summary>
    ''' Initialized straight from UserYear, so this first value skips the two-character padding that
    ''' the CurrentYear setter applies.
    ''' </summary>
    Private _CurrentYear As String = TELTANORNetBase.TELTANORClass.UserYear
    Private _PayNames As New Dictionary(Of String, TELTANORNetBase.IMasterfileRetriever)
    Private _caller As Object
    Private _SSManager As TELTANORNetBase.TELTANORStatusStripManager
#End Region

    Public Property Caller As Object
        Private Set(ByVal value As Object)
            _caller = value
        End Set
        Get
            Return _caller
        End Get
    End Property

    Public ReadOnly Property SSManager() As TELTANORNetBase.TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property

    Private Property CurrentYear() As String
        Get
            Return _CurrentYear
        End Get
        Set(ByVal value As String)
            ' Pads to at least two characters, so "5" becomes "05"; longer values are kept whole.
            _CurrentYear = value.PadLeft(2, "0"c)
        End Set
    End Property

#Region "Background MF Retreiver"
    ''' <summary>
    ''' Runs bgrLongProcess_DoWork, which fetches the district MF before the form loads its records.
    ''' </summary>
    Private WithEvents _InternalBackgroundWorker As New ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Raises DoneGettingMF when the requested MF data has arrived.
    ''' </summary>
    Private WithEvents _XDSCBBackground As New MyXDSCallBack
    ''' <summary>
    ''' Set once the district MF is ready, either by DoneGettingBackgroundMF or directly by
    ''' BackgroundMasterFiles when no request was needed. frmPCUPDT_Load and DoWork both spin until
    ''' it is True.
    ''' </summary>
    Private _BackgroundMFReceived As Boolean = False

#End Region

#Region " FORM EVENTS "
    ''' <summary>
    ''' Re-reads the year's records and, if they differ from what the grid holds, asks before
    ''' replacing them. The cursor check turns away a second click while a refresh is already
    ''' running. Finally restores the cursor and Enabled on every exit path, including the early
    ''' Exit Sub when the re-read fails.
    ''' </summary>
    Private Sub tsbRefresh_Click(ByVal sender As Object,
                                 ByVal e As System.EventArgs) _
                                Handles tsbRefresh.Click,
                                        tsmRefresh.Click
        Try
            If Cursor = Cursors.WaitCursor Then Exit Sub
            Cursor = Cursors.WaitCursor

            Enabled = False

            ' A separate PCUPDT is read from storage, so the stored state can be compared with
            ' _CurrentRecords without disturbing it.
            Dim tempRec As New PCUPDT
            If Not tempRec.GetProgramOptionRecords(_DistrictsDictionary, CurrentYear) Then Exit Sub

            ' Copies every grid row into _CurrentRecords first, so the comparison below sees edits
            ' made in the grid and not only what was last loaded.
            If grdMain.RowCount > 0 Then

                Dim rPosition As Integer

                For rPosition = 0 To grdMain.RowCount - 1
                    ' The district cell shows "code - name", so its first two characters give the
                    ' code; "07 - North" yields "07".
                    Dim tmpDis As String = Mid(CType(grdMain.GetCellValue(CDistrict, rPosition), String), 1, 2)
                    ' Pay names are padded to six characters, so "REG" becomes "REG   " and an
                    ' empty cell becomes six spaces.
                    Dim tmpPayName1 As String = Convert.ToString(grdMain.GetCellValue(CPayName1, rPosition)).PadRight(6, " ")
                    Dim tmpDate1S As String = ""
                    Try
                        tmpDate1S = CType(grdMain.GetCellValue(CDate1, rPosition), String)
                    Catch ex As Exception

                    End Try
                    ' A date that is missing or cannot be converted keeps ZERO_DATE instead of
                    ' raising an error.
                    Dim tmpDate1 As Date = TELTANORDateTimePicker2.ZERO_DATE
                    Try
                        tmpDate1 = tmpDate1S
                    Catch ex As Exception

                    End Try
                    Dim tmpPayName2 As String = Convert.ToString(grdMain.GetCellValue(CPayName2, rPosition)).PadRight(6, " ")
                    Dim tmpDate2S As String = ""
                    Try
                        tmpDate2S = CType(grdMain.GetCellValue(CDate2, rPosition), String)
                    Catch ex As Exception

                    End Try
                    Dim tmpDate2 As Date = TELTANORDateTimePicker2.ZERO_DATE
                    Try
                        tmpDate2 = tmpDate2S
                    Catch ex As Exception

                    End Try
                    Dim tmpPayName3 As String = Convert.ToString(grdMain.GetCellValue(CPayName3, rPosition)).PadRight(6, " ")
                    Dim tmpDate3S As String = ""
                    Try
                        tmpDate3S = CType(grdMain.GetCellValue(CDate3, rPosition), String)
                    Catch ex As Exception

                    End Try
                    Dim tmpDate3 As Date = TELTANORDateTimePicker2.ZERO_DATE
                    Try
                        tmpDate3 = tmpDate3S
                    Catch ex As Exception

                    End Try

                    ' Hands this row's district code and its three pay-name and date pairs to
                    ' _CurrentRecords.
                    _CurrentRecords.MoveValuesToRecord(tmpDis, tmpPayName1, tmpDate1, tmpPayName2, tmpDate2, tmpPayName3, tmpDate3)

                Next

            End If
            Dim tempDirty As Boolean = False

            ' A different record count counts as a change. Otherwise the records are compared
            ' index by index, so both sets must list districts in the same order, and the first
            ' differing field stops the scan.
            If UBound(_CurrentRecords.Records) <> UBound(tempRec.Records) Then
                tempDirty = True
            Else
                For i As Integer = 0 To UBound(_CurrentRecords.Records)
                    If _CurrentRecords.Records(i).District <> tempRec.Records(i).District Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).DistUsed <> tempRec.Records(i).DistUsed Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).Date1 <> tempRec.Records(i).Date1 Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).Date2 <> tempRec.Records(i).Date2 Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).Date3 <> tempRec.Records(i).Date3 Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).PayName1 <> tempRec.Records(i).PayName1 Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).PayName2 <> tempRec.Records(i).PayName2 Then
                        tempDirty = True
                        Exit For
                    End If
                    If _CurrentRecords.Records(i).PayName3 <> tempRec.Records(i).PayName3 Then
                        tempDirty = True
                        Exit For
                    End If

                Next
            End If

            If tempDirty Then
                ' Any answer but Yes leaves the grid and the records as they are.
                If MessageBox.Show("The current displayed records are different than those being re-read.  Are you sure you want to overwrite your current records?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If

            ' GetRecord reads into _CurrentRecords itself, redraws the grid and clears _IsDirty.
            GetRecord()

        Catch ex As Exception
        Finally
            Enabled = True
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Applies the three default rows (pay name, date and clear box) to every district at once. A
    ''' chosen pay name without a date is refused before anything changes. The blank combo entry has
    ''' Value "", so an unchosen combo passes the checks and is skipped below.
    ''' </summary>
    Private Sub btnDefaults_Click(ByVal sender As Object,
                                  ByVal e As System.EventArgs) _
                                Handles btnDefaults.Click

        If Not chkClear1.Checked AndAlso
                cboDefault1.SelectedValue.ToString().Trim <> "" AndAlso
                dtpDate1.DateOnScreen = TELTANORDateTimePicker2.ZERO_DATE Then

            MessageBox.Show("A date must be entered for default 1 pay name.", "Set Defaults", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If Not chkClear2.Checked AndAlso
                cboDefault2.SelectedValue.ToString().Trim <> "" AndAlso
                dtpDate2.DateOnScreen = TELTANORDateTimePicker2.ZERO_DATE Then

            MessageBox.Show("A date must be entered for default 2 pay name.", "Set Defaults", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If Not chkClear3.Checked AndAlso
                cboDefault3.SelectedValue.ToString().Trim <> "" AndAlso
                dtpDate3.DateOnScreen = TELTANORDateTimePicker2.ZERO_DATE Then

            MessageBox.Show("A date must be entered for default 3 pay name.", "Set Defaults", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Moving focus to the year box takes it off the grid, so a cell still being edited ends
        ' before its value is read. A failure to focus is ignored.
        Try : txtFY.Focus() : Catch ex As Exception : End Try
        Enabled = False

        'encapsulate whatever is in grid in our objects
        If grdMain.RowCount > 0 Then

            Dim rPosition As Integer

            ' Grid edits must reach _CurrentRecords before the defaults are applied, because the
            ' grid is rebuilt from the records below; anything not copied would be lost.
            For rPosition = 0 To grdMain.RowCount - 1
                Dim tmpDis As String = Mid(CType(grdMain.GetCellValue(CDistrict, rPosition), String), 1, 2)
                Dim tmpPayName1 As String = Convert.ToString(grdMain.GetCellValue(CPayName1, rPosition)).PadRight(6, " ")
                Dim tmpDate1S As String = ""
                Try
                    tmpDate1S = CType(grdMain.GetCellValue(CDate1, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate1 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate1 = tmpDate1S
                Catch ex As Exception

                End Try
                Dim tmpPayName2 As String = Convert.ToString(grdMain.GetCellValue(CPayName2, rPosition)).PadRight(6, " ")
                Dim tmpDate2S As String = ""
                Try
                    tmpDate2S = CType(grdMain.GetCellValue(CDate2, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate2 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate2 = tmpDate2S
                Catch ex As Exception

                End Try
                Dim tmpPayName3 As String = Convert.ToString(grdMain.GetCellValue(CPayName3, rPosition)).PadRight(6, " ")
                Dim tmpDate3S As String = ""
                Try
                    tmpDate3S = CType(grdMain.GetCellValue(CDate3, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate3 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate3 = tmpDate3S
                Catch ex As Exception

                End Try

                _CurrentRecords.MoveValuesToRecord(tmpDis, tmpPayName1, tmpDate1, tmpPayName2, tmpDate2, tmpPayName3, tmpDate3)

            Next


        End If
        ' A checked clear box takes priority over that row's combo and date: the column is cleared
        ' for every district, and the chosen default is ignored.
        If chkClear1.Checked Then
            _CurrentRecords.ClearColumn(1)
        Else
            If cboDefault1.SelectedValue.ToString().Trim() <> "" Then
                _CurrentRecords.SetDefaults(1, cboDefault1.SelectedValue.ToString, dtpDate1.DateOnScreen)
            End If
        End If
        If chkClear2.Checked Then
            _CurrentRecords.ClearColumn(2)
        Else
            If cboDefault2.SelectedValue.ToString().Trim() <> "" Then
                _CurrentRecords.SetDefaults(2, cboDefault2.SelectedValue.ToString, dtpDate2.DateOnScreen)
            End If
        End If
        If chkClear3.Checked Then
            _CurrentRecords.ClearColumn(3)
        Else
            If cboDefault3.SelectedValue.ToString().Trim() <> "" Then
                _CurrentRecords.SetDefaults(3, cboDefault3.SelectedValue.ToString, dtpDate3.DateOnScreen)
            End If
        End If

        Enabled = False
        ' From here the grid is cleared and refilled from the records. Only DistUsed records
        ' become rows, so grid row numbers come from grdRowPtr and not from the record index i.
        _LoadingRecords = True
        grdMain.ClearGrid()
        _IsDirty = True
        ' grdRowPtr starts at -1 and is bumped after each AddRow, so it always names the row just
        ' added, even when unused records are skipped.
        Dim grdRowPtr As Integer = -1


        For i As Integer = 0 To UBound(_CurrentRecords.Records)
            With _CurrentRecords.Records(i)
                If .DistUsed Then
                    grdMain.AddRow()
                    grdRowPtr += 1

                    grdMain.SetCellValue(CDistrict, grdRowPtr, .District & " - " & .Name)
                    ' A pay name is written only when it is in the pay-name list; otherwise the
                    ' combo cell stays empty, since the grid does not accept a combo cell value
                    ' outside its list. Dates are written as they are.
                    If IsValidPayName(.PayName1) Then grdMain.SetCellValue(CPayName1, grdRowPtr, .PayName1)
                    grdMain.SetCellValue(CDate1, grdRowPtr, .Date1)
                    If IsValidPayName(.PayName2) Then grdMain.SetCellValue(CPayName2, grdRowPtr, .PayName2)
                    grdMain.SetCellValue(CDate2, grdRowPtr, .Date2)
                    If IsValidPayName(.PayName3) Then grdMain.SetCellValue(CPayName3, grdRowPtr, .PayName3)
                    grdMain.SetCellValue(CDate3, grdRowPtr, .Date3)

                End If
            End With
        Next
        ' The net width is unchanged; the round trip only makes the grid go through a resize and
        ' redraw after the bulk fill.
        grdMain.Width += 1
        grdMain.Width -= 1

        _LoadingRecords = False
        ' Resets the default combos, dates and clear boxes once their values have been applied.
        ClearForm()
        EnableDisableFields()
        Enabled = True
    End Sub

    Private Sub tsbGridOutput_Click(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) _
                                Handles tsmGridOutput.Click,
                                        tsbGridOutput.Click
        grdMain.OutputGrid()
    End Sub

    ''' <summary>
    ''' Adds one district chosen in frmPCUPDTDist, which is given _CurrentRecords. DistrictToAdd is
    ''' blanked first, so if it is still blank when the dialog closes nothing changes. The new row
    ''' is appended and the grid is then sorted on the district column. On any failure the loading
    ''' flag and Enabled are restored, so the form is not left locked.
    ''' </summary>
    Private Sub tsbAddRow_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) _
                            Handles tsbAddRow.Click,
                                    tsmAddRow.Click
        Try
            DistrictToAdd = ""
            _frmPCUPDTDist = New frmPCUPDTDist(_CurrentRecords)
            _frmPCUPDTDist.ShowDialog(Me)
            If DistrictToAdd.Trim <> "" Then
                _CurrentRecords.AddDistrict(DistrictToAdd)

                Enabled = False
                _LoadingRecords = True

                _IsDirty = True

                ' Finds the record that AddDistrict just created by matching its code and writes
                ' only that row, which leaves existing grid rows and their unsaved edits in place.
                For i As Integer = 0 To UBound(_CurrentRecords.Records)
                    With _CurrentRecords.Records(i)
                        If .District = DistrictToAdd Then
                            grdMain.AddRow()
                            Dim tempRow As Integer = grdMain.RowCount - 1

                            grdMain.SetCellValue(CDistrict, tempRow, .District & " - " & .Name)
                            If IsValidPayName(.PayName1) Then grdMain.SetCellValue(CPayName1, tempRow, .PayName1)
                            grdMain.SetCellValue(CDate1, tempRow, .Date1)
                            If IsValidPayName(.PayName2) Then grdMain.SetCellValue(CPayName2, tempRow, .PayName2)
                            grdMain.SetCellValue(CDate2, tempRow, .Date2)
                            If IsValidPayName(.PayName3) Then grdMain.SetCellValue(CPayName3, tempRow, .PayName3)
                            grdMain.SetCellValue(CDate3, tempRow, .Date3)

                            Exit For
                        End If
                    End With
                Next
                grdMain.Width += 1
                grdMain.Width -= 1
                grdMain.SortByColumn(CDistrict, SortOrder.None)
                _LoadingRecords = False
                EnableDisableFields()
                Enabled = True
            End If
        Catch ex As Exception
            _LoadingRecords = False
            EnableDisableFields()
            Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' The value of the cell when it was entered. CellValueChanged compares against it to decide
    ''' whether an edit really changed anything.
    ''' </summary>
    Private _holdCellValue As String = ""
    Private Sub grdMain_CellEnter(ByVal sender As Object,
                                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                  Handles grdMain.CellEnter
        Try
            _holdCellValue = CType(grdMain.GetCellValue(e.ColumnIndex, e.RowIndex), String)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private _DistToAdd As String = ""
    ''' <summary>
    ''' Marks the form dirty only for real user changes. The handler does nothing while
    ''' _LoadingRecords is set, and nothing when the new value equals _holdCellValue.
    ''' </summary>
    Private Sub grdMain_CellValueChanged(ByVal sender As Object,
                                         ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                         Handles grdMain.CellValueChanged
        If Not _LoadingRecords Then
            Dim currentValue As String = ""
            Try
                currentValue = CType(grdMain.GetCellValue(e.ColumnIndex, e.RowIndex), String)
            Catch ex As Exception

            End Try

            ' Date cells are compared as dates, so two text forms of the same day do not count as
            ' a change. Values that fail to convert both become ZERO_DATE and therefore compare
            ' equal.
            If e.ColumnIndex = CDate1 Or e.ColumnIndex = CDate2 Or e.ColumnIndex = CDate3 Then
                Try
                    Dim tmpDate1 As Date = TELTANORDateTimePicker2.ZERO_DATE
                    Try
                        tmpDate1 = currentValue
                    Catch ex As Exception

                    End Try
                    Dim tmpDate2 As Date = TELTANORDateTimePicker2.ZERO_DATE
                    Try
                        tmpDate2 = _holdCellValue
                    Catch ex As Exception

                    End Try

                    If tmpDate1 <> tmpDate2 Then
                        _IsDirty = True
                        EnableDisableFields()
                    End If
                Catch ex As Exception

                End Try
            Else

                ' Other columns are compared as text, so "REG" against "REG   " counts as a
                ' change.
                If _holdCellValue <> currentValue Then
                    _IsDirty = True
                    EnableDisableFields()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the form dirty on any click in cell content, such as opening a pay-name combo, even if
    ''' no value ends up changing.
    ''' </summary>
    Private Sub grdMain_CellContentClick(ByVal sender As Object,
                                         ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                         Handles grdMain.CellContentClick
        If Not _LoadingRecords Then
            _IsDirty = True
            EnableDisableFields()
        End If
    End Sub

    Private Sub tsbSave_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                                Handles tsbSave.Click,
                                        tsmSave.Click
        SaveData()
    End Sub

    Private Sub tsbSaveClose_Click(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs) _
                                Handles tsbSaveClose.Click,
                                        tsmSaveClose.Click
        ' Closes only when the save succeeded; a failed save leaves the form open with its message
        ' shown.
        If SaveData() Then CloseForm(Me)
    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                                Handles tsbClose.Click,
                                        tsmClose.Click
        ' Yes closes only after a successful save, No closes and drops the changes, and Cancel
        ' keeps the form open.
        If _IsDirty Then
            Select Case MessageBox.Show("You have unsaved changes in this form. Do you want to save them before closing?", _
                                        "Save Dialog", _
                                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case Windows.Forms.DialogResult.Cancel : Exit Sub
                Case Windows.Forms.DialogResult.Yes : If Not SaveData() Then Exit Sub
                Case Else 'do nothing

            End Select
        End If

        CloseForm(Me)
    End Sub

    Private Sub tsbPrintForm_Click(ByVal sender As Object,
                                   ByVal e As System.EventArgs) _
                                Handles tsbPrintForm.Click,
                                        tsmPrintForm.Click
        ' Prints the form itself through TELTANORFormPrinter.
        TELTANORNetBase.TELTANORFormPrinter.PrintForm(Me, True, True)
    End Sub

    ''' <summary>
    ''' Deletes the current row's district from the records and from the grid. If the district code
    ''' comes out blank, the grid row is still removed but the records are left untouched.
    ''' </summary>
    Private Sub tsbDeleteRow_Click(ByVal sender As Object,
                                   ByVal e As System.EventArgs) _
                                Handles tsbDeleteRow.Click,
                                        tsmDeleteRow.Click
        If grdMain.RowCount < 1 Then Exit Sub


        Dim tmpCellValue As String = CType(grdMain.GetCellValue(CDistrict, grdMain.GetCurrentRow()), String)

        Dim currentDIS As String = ""
        Try
            currentDIS = Mid(tmpCellValue, 1, 2)
        Catch ex As Exception

        End Try

        If currentDIS.Trim() <> "" Then

            _CurrentRecords.DeleteDistrict(currentDIS)

        End If
        _IsDirty = True
        grdMain.RemoveRow(grdMain.CurrentRow)

        EnableDisableFields()


    End Sub

    ''' <summary>
    ''' Calls InitializeAllRecords and redraws every DistUsed record. The form is marked dirty, so
    ''' the result has to be saved to persist.
    ''' </summary>
    Private Sub tsbInitAll_Click(ByVal sender As Object,
                                 ByVal e As System.EventArgs) _
                            Handles tsbInitAll.Click,
                                    tsmInitAll.Click
        Enabled = False
        _LoadingRecords = True
        grdMain.ClearGrid()

        _CurrentRecords.InitializeAllRecords()
        _IsDirty = True

        For i As Integer = 0 To UBound(_CurrentRecords.Records)
            With _CurrentRecords.Records(i)
                If .DistUsed Then
                    grdMain.AddRow()
                    grdMain.SetCellValue(CDistrict, i, .District & " - " & .Name)
                    If IsValidPayName(.PayName1) Then grdMain.SetCellValue(CPayName1, i, .PayName1)
                    grdMain.SetCellValue(CDate1, i, .Date1)
                    If IsValidPayName(.PayName2) Then grdMain.SetCellValue(CPayName2, i, .PayName2)
                    grdMain.SetCellValue(CDate2, i, .Date2)
                    If IsValidPayName(.PayName3) Then grdMain.SetCellValue(CPayName3, i, .PayName3)
                    grdMain.SetCellValue(CDate3, i, .Date3)

                End If
            End With
        Next
        grdMain.Width += 1
        grdMain.Width -= 1
        _LoadingRecords = False
        EnableDisableFields()
        Enabled = True
    End Sub

    ''' <summary>
    ''' Selects the whole year on focus, so typing replaces it.
    ''' </summary>
    Private Sub txtFY_GotFocus(ByVal sender As Object,
                               ByVal e As System.EventArgs) _
                            Handles txtFY.GotFocus
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' A blank year box is refilled with UserYear at once. Enter loads the typed year after the
    ''' same unsaved-changes prompt that closing uses; Cancel or a failed save keeps the current
    ''' year loaded.
    ''' </summary>
    Private Sub txtFY_KeyUp(ByVal sender As Object,
                            ByVal e As System.Windows.Forms.KeyEventArgs) _
                            Handles txtFY.KeyUp
        If txtFY.Text.Trim = String.Empty Then
            txtFY.Text = TELTANORNetBase.TELTANORClass.UserYear
        End If

        If e.KeyCode = Keys.Enter Then

            If _IsDirty Then
                Select Case MessageBox.Show("You have unsaved changes in this form. Do you want to save them before closing?", _
                                            "Save Dialog", _
                                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Cancel : Exit Sub
                    Case Windows.Forms.DialogResult.Yes : If Not SaveData() Then Exit Sub
                    Case Else 'do nothing

                End Select
            End If

            ' Pads to the box's MaxLength before loading, so "5" with a MaxLength of 2 becomes
            ' "05".
            txtFY.Text = txtFY.Text.PadLeft(txtFY.MaxLength, "0")
            CurrentYear = txtFY.Text

            GetRecord()
        End If

        btnFiscalUp.Enabled = txtFY.Text.Trim <> ""
        btnFiscalDown.Enabled = txtFY.Text.Trim <> ""

    End Sub

    ''' <summary>
    ''' Steps the year down or up by one and wraps within 0 to 99: "00" down gives "99", and "99" up
    ''' gives "00". The unsaved-changes prompt runs before the year moves.
    ''' </summary>
    Private Sub btnFiscal_Click(ByVal sender As Object,
                                ByVal e As System.EventArgs) _
                                Handles btnFiscalUp.Click,
                                        btnFiscalDown.Click

        If txtFY.Text.Trim <> "" Then
            If _IsDirty Then
                Select Case MessageBox.Show("You have unsaved changes in this form. Do you want to save them before closing?", _
                                            "Save Dialog", _
                                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Cancel : Exit Sub
                    Case Windows.Forms.DialogResult.Yes : If Not SaveData() Then Exit Sub
                    Case Else 'do nothing

                End Select
            End If

            Dim action As String = CType(sender, Button).Name.ToUpper()
            ' Val reads only the leading digits ("2Y" gives 2, "AB" gives 0), so a pasted value that
            ' is not a year does not throw.
            Dim tempValue As Integer = CInt(Val(txtFY.Text))

            ' The button is identified by its Name, so btnFiscalDown steps down and the other
            ' button wired here steps up.
            If action.IndexOf("DOWN") <> -1 Then 'down button was pressed
                tempValue -= 1
                If tempValue < 0 Then tempValue = 99
            Else
                tempValue += 1
                If tempValue > 99 Then tempValue = 0
            End If
            ' The new number is padded to MaxLength, so 7 becomes "07" with a MaxLength of 2.
            txtFY.Text = tempValue.ToString.PadLeft(txtFY.MaxLength, "0")
            CurrentYear = txtFY.Text
            GetRecord()
        End If

    End Sub

    Private _DirtyFields As Boolean = False

    Private Sub frmPCUPDT_Load(ByVal sender As Object,
                               ByVal e As System.EventArgs) _
                            Handles Me.Load
        ' Order matters here: the worker starts first, then the form spins on DoEvents until the
        ' district MF has arrived, because GetRecord passes _DistrictsDictionary to
        ' GetProgramOptionRecords. Saved form settings are applied only after the records are
        ' loaded.
        StartBackgroundWorker()
        ' The folder the grid uses for files it writes, under the user's data path.
        grdMain.FileSaveLocation = TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"

        txtFY.Text = CurrentYear
        While Not _BackgroundMFReceived
            Application.DoEvents()
        End While

        GetRecord()

        TELTANORNetBase.SaveCustomSettings.LoadFormSettings(Me, 899, 595, "")


    End Sub

    Private Sub frmPCUPDT_FormClosing(ByVal sender As Object,
                                      ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                      Handles Me.FormClosing

        ' Saves the form and grid layout. The grid key "frmPCUPDTGrid" is the one that
        ' FormatMainGrid loads from.
        TELTANORNetBase.SaveCustomSettings.SaveFormSettings(Me, "")
        TELTANORNetBase.SaveCustomSettings.SaveGridSettings(grdMain, True, True, True, "frmPCUPDTGrid")

    End Sub

    Private Sub frmPCUPDT_KeyPress(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                   Handles Me.KeyPress
        Try
            ' Any key press in the form clears the status message.
            DisplayStatus(Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmPCUPDT_Shown(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) _
                                Handles Me.Shown
        ' Shown and Resize both refresh the caption with the user's number and the screen title.
        UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo, "Payroll Locking")

    End Sub

    Private Sub frmPCUPDT_Resize(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) _
                                Handles Me.Resize
        UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo, "Payroll Locking")

    End Sub
#End Region

#Region "Operations"
    ''' <summary>
    ''' Copies the grid into _CurrentRecords, runs the records' own check, saves and reloads. It
    ''' returns False, with a message shown and the form re-enabled, when validation or the save
    ''' fails. On success GetRecord reloads the year and clears _IsDirty.
    ''' </summary>
    Public Overrides Function SaveData() As Boolean
        Try : txtFY.Focus() : Catch ex As Exception : End Try
        Enabled = False


        'encapsulate whatever is in grid in our objects
        If grdMain.RowCount > 0 Then

            Dim rPosition As Integer

            ' Same grid-to-record copy as in Refresh and Set Defaults. Dates that cannot be parsed
            ' are saved as ZERO_DATE, and a pay name cell left unset reads as a blank name.
            For rPosition = 0 To grdMain.RowCount - 1
                Dim tmpDis As String = Mid(CType(grdMain.GetCellValue(CDistrict, rPosition), String), 1, 2)
                Dim tmpPayName1 As String = Convert.ToString(grdMain.GetCellValue(CPayName1, rPosition)).PadRight(6, " ")
                Dim tmpDate1S As String = ""
                Try
                    tmpDate1S = CType(grdMain.GetCellValue(CDate1, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate1 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate1 = tmpDate1S
                Catch ex As Exception

                End Try
                Dim tmpPayName2 As String = Convert.ToString(grdMain.GetCellValue(CPayName2, rPosition)).PadRight(6, " ")
                Dim tmpDate2S As String = ""
                Try
                    tmpDate2S = CType(grdMain.GetCellValue(CDate2, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate2 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate2 = tmpDate2S
                Catch ex As Exception

                End Try
                Dim tmpPayName3 As String = Convert.ToString(grdMain.GetCellValue(CPayName3, rPosition)).PadRight(6, " ")
                Dim tmpDate3S As String = ""
                Try
                    tmpDate3S = CType(grdMain.GetCellValue(CDate3, rPosition), String)
                Catch ex As Exception

                End Try
                Dim tmpDate3 As Date = TELTANORDateTimePicker2.ZERO_DATE
                Try
                    tmpDate3 = tmpDate3S
                Catch ex As Exception

                End Try

                _CurrentRecords.MoveValuesToRecord(tmpDis, tmpPayName1, tmpDate1, tmpPayName2, tmpDate2, tmpPayName3, tmpDate3)

            Next

        End If

        ' ValidData returns blank text when the records pass. Any other text is shown as it is and
        ' stops the save.
        Dim ValidMessage As String = _CurrentRecords.ValidData

        'check to see if we have good data
        If ValidMessage.Trim() <> "" Then

            MessageBox.Show(ValidMessage, "Save Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Enabled = True

            Return False
        End If

        If Not _CurrentRecords.SaveData Then
            MessageBox.Show(_CurrentRecords.DBError, "Save Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Enabled = True
            Return False
        End If
        GetRecord()
        Enabled = True
        Return True

    End Function

    ''' <summary>
    ''' Resets the three default rows. Any exception is swallowed, so rows reset before a failure
    ''' stay reset and the rest keep their values.
    ''' </summary>
    Public Overrides Sub ClearForm()
        Try
            cboDefault1.SelectedValue = ""
            dtpDate1.ClearDate()
            chkClear1.Checked = False

            cboDefault2.SelectedValue = ""
            dtpDate2.ClearDate()
            chkClear2.Checked = False

            cboDefault3.SelectedValue = ""
            dtpDate3.ClearDate()
            chkClear3.Checked = False

        Catch ex As Exception

        End Try

    End Sub

    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Ignores caller and closes, like the overload without arguments.
    ''' </summary>
    Public Overrides Sub CloseForm(ByVal caller As Object)
        Me.Close()
    End Sub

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
    ''' Shows msg in the status strip set up in PerformStartupChores; frmPCUPDT_KeyPress passes
    ''' Nothing here to clear it.
    ''' </summary>
    Public Overrides Sub DisplayStatus(ByVal msg As String)
        SSManager.setStatusMessage(msg)
    End Sub

    ''' <summary>
    ''' Reloads everything for CurrentYear, and the order matters. GetPayNameRecords fills PayNames,
    ''' BuildPayNameDatasets turns them into the lists, and FormatMainGrid binds the pay-name
    ''' columns to those lists. Rows are written only after that, because IsValidPayName reads
    ''' _PayName1DataSet. _IsDirty is cleared before the rows go in, and _LoadingRecords keeps the
    ''' fill from setting it again.
    ''' </summary>
    Private Sub GetRecord()
        Enabled = False
        _LoadingRecords = True
        ClearForm()
        grdMain.ClearGrid()
        _CurrentRecords.GetPayNameRecords(CurrentYear)
        BuildPayNameDatasets()
        FormatMainGrid()
        _IsDirty = False
        ' When the read fails, the grid is left formatted but empty, and the form is re-enabled as
        ' usual.
        If _CurrentRecords.GetProgramOptionRecords(_DistrictsDictionary, CurrentYear) Then

            Dim grdRowPtr As Integer = -1

            For i As Integer = 0 To UBound(_CurrentRecords.Records)
                With _CurrentRecords.Records(i)
                    If .DistUsed Then
                        grdMain.AddRow()
                        grdRowPtr += 1

                        grdMain.SetCellValue(CDistrict, grdRowPtr, .District & " - " & .Name)
                        If IsValidPayName(.PayName1) Then grdMain.SetCellValue(CPayName1, grdRowPtr, .PayName1)
                        grdMain.SetCellValue(CDate1, grdRowPtr, .Date1)
                        If IsValidPayName(.PayName2) Then grdMain.SetCellValue(CPayName2, grdRowPtr, .PayName2)
                        grdMain.SetCellValue(CDate2, grdRowPtr, .Date2)
                        If IsValidPayName(.PayName3) Then grdMain.SetCellValue(CPayName3, grdRowPtr, .PayName3)
                        grdMain.SetCellValue(CDate3, grdRowPtr, .Date3)

                    End If
                End With
            Next
        End If
        grdMain.Width += 1
        grdMain.Width -= 1
        _LoadingRecords = False
        EnableDisableFields()
        Enabled = True
    End Sub

    ''' <summary>
    ''' Forwards to the overload without arguments; parms is not used.
    ''' </summary>
    Public Overrides Sub GetData(ByVal parms As Object)
        GetData()
    End Sub

    ''' <summary>
    ''' With onhold True, it disables every enabled top-level control. With False, it enables every
    ''' disabled one and then calls SetFormMode. A control that cannot be toggled is skipped.
    ''' </summary>
    Private Sub FormHolding(ByVal onhold As Boolean)
        For Each c As Control In Me.Controls
            If c.Enabled = onhold Then
                Try
                    c.Enabled = Not onhold
                Catch
                End Try
            End If
        Next

        If Not onhold Then
            SetFormMode()
        End If

    End Sub

    Public Overrides Property HatchColor() As System.Drawing.Color
        Get

        End Get
        Set(ByVal Value As System.Drawing.Color)

        End Set
    End Property
    Public Overrides Sub SetFormMode()

    End Sub
    Public Overrides Sub SetFormMode(ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    End Sub
    ''' <summary>
    ''' Always returns True here; the data check that blocks a save is _CurrentRecords.ValidData
    ''' inside SaveData.
    ''' </summary>
    Public Overrides Function ValidateData() As Boolean
        Return True
    End Function
    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function
    ''' <summary>
    ''' Puts str in the title bar.
    ''' </summary>
    Public Overrides Sub DisplayInfo(ByVal str As String)
        Me.Text = str
    End Sub

    ''' <summary>
    ''' tsbAddRow_Click blanks this before showing the district dialog and adds the district it
    ''' holds afterward, if that value is not blank.
    ''' </summary>
    Public Property DistrictToAdd() As String
        Get
            Return _DistToAdd
        End Get
        Set(ByVal DistToAdd As String)
            _DistToAdd = DistToAdd
        End Set
    End Property

#End Region

#Region "Form items"
#Region "Form Globals"
    ''' <summary>
    ''' Grid column positions. The row copy loops and the SetCellValue calls use them, and the
    ''' column order built in FormatMainGrid has to match them.
    ''' </summary>
    Private Const CDistrict As Integer = 0
    Private Const CPayName1 As Integer = 1
    Private Const CDate1 As Integer = 2
    Private Const CPayName2 As Integer = 3
    Private Const CDate2 As Integer = 4
    Private Const CPayName3 As Integer = 5
    Private Const CDate3 As Integer = 6

    Private _CurrentRec As PERPAY.M_FIELD_DEF
    Private _XferRecord As PERPAY.M_FIELD_DEF
    ''' <summary>
    ''' The working record set for the loaded year. Grid edits are copied into it before save,
    ''' refresh and set defaults, and every grid rebuild reads from it.
    ''' </summary>
    Private _CurrentRecords As New PCUPDT

    ''' <summary>
    ''' One list table for each combo: three for the grid columns and three for the default combos.
    ''' Only _PayName1DataSet lasts across loads; BuildPayNameDatasets replaces the other five with
    ''' fresh copies of it each time.
    ''' </summary>
    Friend _PayName1DataSet As New DataTable("PayName1")
    Friend _PayName2DataSet As New DataTable("PayName2")
    Friend _PayName3DataSet As New DataTable("PayName3")
    Friend _DefaultPayName1DataSet As New DataTable("DefaultPayName1")
    Friend _DefaultPayName2DataSet As New DataTable("DefaultPayName2")
    Friend _DefaultPayName3DataSet As New DataTable("DefaultPayName3")

    ''' <summary>
    ''' Stops the Value and Description columns from being added to _PayName1DataSet twice, since
    ''' that table is cleared of rows but kept between loads.
    ''' </summary>
    Friend _PayNameColumnsAdded As Boolean = False
    ''' <summary>
    ''' These column objects last across loads and are added again after FormatMainGrid clears the
    ''' grid's columns.
    ''' </summary>
    Private _PayName1Col As New DataGridViewComboBoxColumn
    Private _PayName2Col As New DataGridViewComboBoxColumn
    Private _PayName3Col As New DataGridViewComboBoxColumn

    ''' <summary>
    ''' The add-district dialog, created anew for each add.
    ''' </summary>
    Private _frmPCUPDTDist As frmPCUPDTDist

#End Region

    ''' <summary>
    ''' True when the name, padded to six characters, is a Value in the pay-name list. Single quotes
    ''' are doubled so the filter stays valid, so "O'B" gives Value = 'O''B   '. Checking
    ''' _PayName1DataSet is enough, because all the other lists are copies of it.
    ''' </summary>
    Private Function IsValidPayName(ByVal PayName As String) As Boolean
        Dim filterExpression As String = "Value = '" & PayName.PadRight(6, " ").Replace("'", "''") & "'"
        Dim payNameView As New DataView(_PayName1DataSet, filterExpression, "Value", DataViewRowState.CurrentRows)
        If payNameView.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the pay-name lists from _CurrentRecords.PayNames, so GetPayNameRecords must already
    ''' have run for the current year.
    ''' </summary>
    Private Sub BuildPayNameDatasets()
        _PayName1DataSet.Clear()

        If Not _PayNameColumnsAdded Then
            _PayName1DataSet.Columns.Add("Value", Type.GetType("System.String"))
            _PayName1DataSet.Columns.Add("Description", Type.GetType("System.String"))
            _PayNameColumnsAdded = True
        End If

        ' A blank first entry with Value "" gives every combo an empty choice; btnDefaults_Click
        ' treats that "" as no default chosen.
        Dim DR As DataRow = _PayName1DataSet.NewRow
        DR.Item("Value") = ""
        DR.Item("Description") = "       "
        _PayName1DataSet.Rows.Add(DR)

        Try
            ' If PayNames is Nothing the list holds only the blank entry. A failure while adding
            ' stops the loop but keeps the rows added so far.
            If Not IsNothing(_CurrentRecords.PayNames) Then
                For i As Integer = 0 To UBound(_CurrentRecords.PayNames)
                    DR = _PayName1DataSet.NewRow
                    DR.Item("Value") = _CurrentRecords.PayNames(i).Name
                    DR.Item("Description") = _CurrentRecords.PayNames(i).Name
                    _PayName1DataSet.Rows.Add(DR)
                Next
            End If
        Catch ex As Exception

        End Try


        Dim tmpField As String = ""
        Dim tmpAD As String = ""
        Dim tmpSortExpression As String = ""

        tmpField = "Description"
        tmpAD = " ASC"

        tmpSortExpression = "{0} {1}"
        Try
            ' Sorts the list by Description in ascending order. A failed sort is ignored and
            ' leaves the list in insertion order.
            _PayName1DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                              tmpField,
                                                              tmpAD)
        Catch ex As Exception

        End Try

        ' Copy takes both the schema and the rows, so each combo is bound to its own table holding
        ' the same entries instead of sharing one.
        _PayName2DataSet = _PayName1DataSet.Copy()
        Try
            _PayName2DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                              tmpField,
                                                              tmpAD)
        Catch ex As Exception

        End Try

        _PayName3DataSet = _PayName1DataSet.Copy()
        Try
            _PayName3DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                              tmpField,
                                                              tmpAD)
        Catch ex As Exception

        End Try

        _DefaultPayName1DataSet = _PayName1DataSet.Copy()
        Try
            _DefaultPayName1DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                                     tmpField,
                                                                     tmpAD)
        Catch ex As Exception

        End Try
        ' The combo shows Description and returns Value as SelectedValue, which btnDefaults_Click
        ' passes to SetDefaults.
        cboDefault1.DataSource = _DefaultPayName1DataSet
        cboDefault1.DisplayMember = "Description"
        cboDefault1.ValueMember = "Value"

        _DefaultPayName2DataSet = _PayName1DataSet.Copy()
        Try
            _DefaultPayName2DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                                     tmpField,
                                                                     tmpAD)
        Catch ex As Exception

        End Try
        cboDefault2.DataSource = _DefaultPayName2DataSet
        cboDefault2.DisplayMember = "Description"
        cboDefault2.ValueMember = "Value"

        _DefaultPayName3DataSet = _PayName1DataSet.Copy()
        Try
            _DefaultPayName3DataSet.DefaultView.Sort = String.Format(tmpSortExpression,
                                                                     tmpField,
                                                                     tmpAD)
        Catch ex As Exception

        End Try
        cboDefault3.DataSource = _DefaultPayName3DataSet
        cboDefault3.DisplayMember = "Description"
        cboDefault3.ValueMember = "Value"

    End Sub

    ''' <summary>
    ''' Rebuilds all seven columns from scratch in the order CDistrict to CDate3; renaming columns
    ''' by index depends on each Add landing at the position its constant names. The saved
    ''' "frmPCUPDTGrid" layout is applied last, once the columns exist.
    ''' </summary>
    Private Sub FormatMainGrid()
        With grdMain
            .Columns.Clear()
            .GridFont = New Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, 0)
            .HeaderFont = New Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, 0)
            .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = False
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            .Columns.Add("District", "District")
            .Columns.Item("District").HeaderText = "District"
            .Columns.Item("District").Width = 250
            ' District is read-only because the copy loops read its first two characters back as
            ' the record key; editing it would change which record a row maps to.
            .Columns.Item("District").ReadOnly = True
            .Columns.Item("District").Visible = True
            .Columns.Item("District").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns.Item("District").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            _PayName1Col.DataSource = _PayName1DataSet
            _PayName1Col.DisplayMember = "Description"
            _PayName1Col.ValueMember = "Value"

            .Columns.Add(_PayName1Col)
            ' Renaming by index works only because this is the second column added, which matches
            ' CPayName1.
            .Columns(CPayName1).Name = "PayName1"
            .Columns(CPayName1).HeaderText = "Pay Name"
            .Columns.Item("PayName1").Width = 90
            .Columns.Item("PayName1").ReadOnly = False
            .Columns.Item("PayName1").Visible = True
            .Columns.Item("PayName1").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            Dim _quick1Col As New TELTANORDateTimePicker2Column()
            ' A null date cell displays as empty text.
            _quick1Col.DefaultCellStyle.NullValue = ""
            _quick1Col.Name = "Date1"

            .Columns.Add(_quick1Col)
            .Columns(CDate1).Name = "Date1"
            .Columns.Item("Date1").HeaderText = "Date"
            .Columns.Item("Date1").Width = 100
            .Columns.Item("Date1").ReadOnly = False
            .Columns.Item("Date1").Visible = True
            .Columns.Item("Date1").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' Dates display as two-digit month and day with a four-digit year.
            .Columns.Item("Date1").DefaultCellStyle.Format = "MM/dd/yyyy"

            _PayName2Col.DataSource = _PayName2DataSet
            _PayName2Col.DisplayMember = "Description"
            _PayName2Col.ValueMember = "Value"

            .Columns.Add(_PayName2Col)
            .Columns(CPayName2).Name = "PayName2"
            .Columns(CPayName2).HeaderText = "Pay Name"
            .Columns.Item("PayName2").Width = 90
            .Columns.Item("PayName2").ReadOnly = False
            .Columns.Item("PayName2").Visible = True
            .Columns.Item("PayName2").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            Dim _quick2Col As New TELTANORDateTimePicker2Column()
            _quick2Col.DefaultCellStyle.NullValue = ""
            _quick2Col.Name = "Date2"

            .Columns.Add(_quick2Col)
            .Columns(CDate2).Name = "Date2"
            .Columns.Item("Date2").HeaderText = "Date"
            .Columns.Item("Date2").Width = 100
            .Columns.Item("Date2").ReadOnly = False
            .Columns.Item("Date2").Visible = True
            .Columns.Item("Date2").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns.Item("Date2").DefaultCellStyle.Format = "MM/dd/yyyy"

            _PayName3Col.DataSource = _PayName3DataSet
            _PayName3Col.DisplayMember = "Description"
            _PayName3Col.ValueMember = "Value"

            .Columns.Add(_PayName3Col)
            .Columns(CPayName3).Name = "PayName3"
            .Columns(CPayName3).HeaderText = "Pay Name"
            .Columns.Item("PayName3").Width = 90
            .Columns.Item("PayName3").ReadOnly = False
            .Columns.Item("PayName3").Visible = True
            .Columns.Item("PayName3").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            Dim _quick3Col As New TELTANORDateTimePicker2Column()
            _quick3Col.DefaultCellStyle.NullValue = ""
            _quick3Col.Name = "Date3"

            .Columns.Add(_quick3Col)
            .Columns(CDate3).Name = "Date3"
            .Columns.Item("Date3").HeaderText = "Date"
            .Columns.Item("Date3").Width = 100
            .Columns.Item("Date3").ReadOnly = False
            .Columns.Item("Date3").Visible = True
            .Columns.Item("Date3").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns.Item("Date3").DefaultCellStyle.Format = "MM/dd/yyyy"

            ' Restores the user's saved grid layout onto the new columns.
            TELTANORNetBase.SaveCustomSettings.LoadGridSettings(grdMain, True, True, False, "frmPCUPDTGrid")
        End With
    End Sub

    Private Sub StartBackgroundWorker()
        ' Turns on progress reports and cancellation support; the work itself runs in
        ' bgrLongProcess_DoWork on a worker thread.
        _InternalBackgroundWorker.WorkerReportsProgress = True
        _InternalBackgroundWorker.WorkerSupportsCancellation = True
        _InternalBackgroundWorker.RunWorkerAsync()
    End Sub
    Private Sub CancelBackgroundWorker()
        _InternalBackgroundWorker.CancelAsync()
    End Sub

    Private Sub bgrLongProcess_ProgressChanged(ByVal sender As Object,
                                               ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
                                            Handles _InternalBackgroundWorker.ProgressChanged
    End Sub

    Private Sub bgrLongProcess_RunWorkerCompleted(ByVal sender As Object,
                                                  ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                                               Handles _InternalBackgroundWorker.RunWorkerCompleted
    End Sub

    ''' <summary>
    ''' __XDSBusy keeps master-file requests from running at the same time. This waits for any other
    ''' request to finish, claims the flag, waits for its own callback, then releases the flag. The
    ''' wait and the claim run under one lock, so two loads cannot both find the flag clear.
    ''' </summary>
    Private Sub bgrLongProcess_DoWork(ByVal sender As Object,
                                      ByVal e As System.ComponentModel.DoWorkEventArgs) _
                                   Handles _InternalBackgroundWorker.DoWork
        SyncLock GetType(frmPCUPDT)
            While __XDSBusy
                Application.DoEvents()
            End While
            __XDSBusy = True
        End SyncLock

        ' Cleared before the request, so the wait below waits for this request's callback and not
        ' a leftover True.
        _BackgroundMFReceived = False
        BackgroundMasterFiles()
        While Not _BackgroundMFReceived
            Application.DoEvents()
        End While
        ' Releases the flag only after this form's MF data is in, which lets the next waiting load
        ' claim it.
        __XDSBusy = False
    End Sub

    ''' <summary>
    ''' Registers this form's callback, then queues the PERPAY.DISTRICT MF only when
    ''' _DistrictsDictionary is empty. With nothing to request, the received flag is set right here,
    ''' so both waits end without a request.
    ''' </summary>
    Private Sub BackgroundMasterFiles()
        Dim needToRequestMF As Boolean = False
        TELTANORNetBase.TELTANORGlobal.RegisterXDSCallBack(_XDSCBBackground)

        If _DistrictsDictionary.Count = 0 Then
            TELTANORNetBase.QSSXDSProxy.ADDMF("PERPAY.DISTRICT", " ")
            needToRequestMF = True
        End If


        If needToRequestMF Then
            TELTANORNetBase.QSSXDSProxy.GetRequestedMF()
        Else
            _BackgroundMFReceived = True
        End If
    End Sub

    ''' <summary>
    ''' Runs when the requested MF data is ready. It builds _DistrictsDictionary of PERPAY.DISTRICT
    ''' objects from the fetched data unless the dictionary is already filled, then sets
    ''' _BackgroundMFReceived, which ends the waits in DoWork and frmPCUPDT_Load.
    ''' </summary>
    Private Sub DoneGettingBackgroundMF(ByVal sender As Object) Handles _XDSCBBackground.DoneGettingMF
        Dim tmpSearchFields As New Dictionary(Of String, Object)
        tmpSearchFields.Clear()

        If _DistrictsDictionary.Count = 0 Then
            tmpSearchFields.Clear()
            ' The positional string arguments configure the MF lookup under "DISTRICT1".
            ' tmpSearchFields is passed empty and is then reused for the dictionary build.
            TELTANORNetBase.QSSXDSProxy.SetupMF("PERPAY.DISTRICT", "DISTRICT1", tmpSearchFields, "No", "No", "Yes", "NO VALUE!", "Yes", "Yes", "NO VALUE!", "Yes", "Yes", "NO VALUE!", "")
            _DistrictsDictionary = TELTANORNetBase.QSSXDSProxy.ReturnMFAsObjectDictionary(tmpSearchFields, New PERPAY.DISTRICT, EntryPoint._MySocketProxy.ServerDataType)
        End If

        _BackgroundMFReceived = True

    End Sub


#End Region


End Class
