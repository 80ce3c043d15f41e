''' <summary>
''' Drives the pay-name control screen against seeded PROG_OPTION records, one per district and
''' fiscal year, keyed as district, two-digit FY and PCTL, e.g. 0126PCTL. Each record holds the
''' 8-character key, then three slots of a 6-character pay name and an MMDDYYYY date (14 each, 42 in
''' all), then 8 spaces, 58 characters in total. The grid shows the district in column 0 and the
''' three name/date pairs in columns 1–6. Tests edit cells, press the screen's buttons and compare
''' the records written back with the seeded ones.
''' </summary>
Public Class PCUPDTTests

    Private Shared Function Open() As frmPCUPDT
        Return CType(Program.OpenFresh("PCUPDT"), frmPCUPDT)
    End Function

    ''' <summary>
    ''' Reads one grid column top to bottom through GetCellValue, which takes the column first and
    ''' the row second.
    ''' </summary>
    Private Shared Function Column(frm As frmPCUPDT, col As Integer) As List(Of Object)
        Return Enumerable.Range(0, frm.grdMain.RowCount).Select(Function(r) frm.grdMain.GetCellValue(col, r)).ToList
    End Function

    Private Shared Function Pctl(key As String) As String
        ' Gives Nothing when no record starts with the key, which is how a deleted district is
        ' detected.
        Return AppServer.Table("PROG_OPTION").FirstOrDefault(Function(r) r.StartsWith(key))
    End Function

    ''' <summary>Opens the screen with district 01's second pay name not in FY 26's list, so its cell is left unset.</summary>
    Private Shared Function OpenWithAnOldPayName() As frmPCUPDT
        ' Opening once through OpenFresh reseeds the tables. The record is then replaced, and the
        ' screen is reopened from the menu without reseeding, so the edit survives.
        Open().Close()
        Dim rows = AppServer.Table("PROG_OPTION")
        ' Keeps district 01's first slot but puts OLD01 in the second, padded to the 58-character
        ' record length.
        rows(rows.FindIndex(Function(r) r.StartsWith("0126PCTL"))) = "0126PCTLREG01 07152025OLD01 07312025".PadRight(58)
        Dim frm = CType(Program.OpenFromMenu("PCUPDT"), frmPCUPDT)
        Assert.Null(frm.grdMain.GetCellValue(3, 0))
        Return frm
    End Function

    ''' <summary>Picks the district in the Add District dialog when it shows.</summary>
    Private Shared Sub AnswerDistrictDialog(district As String)
        ' The Add District dialog holds up the click that shows it. So a timer started beforehand
        ' polls every 100 ms, answers the dialog once it is visible, and disposes itself so it
        ' answers only once.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.OfType(Of frmPCUPDTDist).FirstOrDefault
                               If dlg Is Nothing OrElse Not dlg.Visible Then Return
                               t.Dispose()
                               dlg.cboDistrict.SelectedValue = district
                               dlg.btnOK.PerformClick()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub OpenLoadsTheYearAndTheFYControlsChangeIt()
        Ui.Run(Sub()
                   Dim frm = Open()
                   ' The three FY 26 districts in order, trimmed because the cells are padded.
                   Assert.Equal({"01 - NORTH VALLEY USD", "03 - RIVERBEND ESD", "07 - CENTRAL COUNTY OFFICE"}, Column(frm, 0).Select(Function(v) Trim(v)))
                   Assert.Equal({"REG01 ", "REG01 ", "REG02 "}, Column(frm, 1))
                   ' Row 1 is district 03, and column 4 holds its second slot's date.
                   Assert.Equal(#7/31/2025#, frm.grdMain.GetCellValue(4, 1))
                   Assert.Equal(6, frm._PayName1DataSet.Rows.Count)
                   Assert.False(frm.tsbSave.Enabled)
                   ' Moving to FY 27 leaves the grid with no rows and shrinks the pay-name list
                   ' from 6 to 4.
                   frm.btnFiscalUp.PerformClick()
                   Assert.Equal("27", frm.txtFY.Text)
                   Assert.Equal(0, frm.grdMain.RowCount)
                   Assert.Equal(4, frm._PayName1DataSet.Rows.Count)
                   frm.txtFY.Text = "26"
                   ' OnKeyUp is protected, so it is invoked by reflection to deliver the Enter
                   ' that reloads the typed year.
                   GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.txtFY, {New KeyEventArgs(Keys.Enter)})
                   Assert.Equal(3, frm.grdMain.RowCount)
                   frm.Close()
                   Assert.IsType(Of frmPCUPDT)(Program.RunCommandLine("PCUPDT"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveSendsTheChangedDeletedAndAddedDistricts()
        Ui.Run(Sub()
                   Dim frm = Open()
                   ' Changes district 03's first pay name, which enables Save. Row 2, district 07,
                   ' is deleted next.
                   frm.grdMain.SetCellValue(1, 1, "BONUS ")
                   Assert.True(frm.tsbSave.Enabled)
                   frm.grdMain.CurrentCell = frm.grdMain.Rows(2).Cells(0)
                   frm.tsbDeleteRow.PerformClick()
                   ' Armed before the click, because the dialog shows during it.
                   AnswerDistrictDialog("02")
                   frm.tsbAddRow.PerformClick()
                   ' The added district 02 lands in row 1, between 01 and 03, so the next two
                   ' edits fill its first slot.
                   Assert.Equal("02", Left(frm.grdMain.GetCellValue(0, 1), 2))
                   frm.grdMain.SetCellValue(1, 1, "SUP02 ")
                   frm.grdMain.SetCellValue(2, 1, #8/1/2025#)
                   frm.tsbSaveClose.PerformClick()
                   Assert.True(frm.IsDisposed)
                   Assert.Empty(Dialogs.Shown)
                   Assert.Null(Pctl("0726PCTL"))
                   ' District 03 keeps its dates and its other slots; only the first name changed.
                   Assert.Equal("0326PCTLBONUS 07152025SUP01 07312025REG02 08152025        ", Pctl("0326PCTL"))
                   ' A new record fills only slot one, padded to 8 + 42 + 8 = 58 characters with
                   ' the unset slots as spaces.
                   Assert.Equal("0226PCTL" & "SUP02 08012025".PadRight(42) & Space(8), Pctl("0226PCTL"))
                   frm = CType(Program.OpenFromMenu("PCUPDT"), frmPCUPDT)
                   Assert.Equal({"01", "02", "03"}, Column(frm, 0).Select(Function(v) Left(v, 2)))
                   Assert.Equal({"REG01 ", "SUP02 ", "BONUS "}, Column(frm, 1))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub BlankSlotsDoNotCountAsChanges()
        Ui.Run(Sub()
                   Dim frm = Open()
                   Dim before = AppServer.Table("PROG_OPTION").ToList
                   ' District 07's third slot is already blank, so setting it to "" is no change.
                   ' Save writes nothing and Refresh asks nothing.
                   frm.grdMain.SetCellValue(5, 2, "")
                   frm.tsbSave.PerformClick()
                   Assert.Equal(before, AppServer.Table("PROG_OPTION"))
                   frm.tsbRefresh.PerformClick()
                   Assert.Empty(Dialogs.Shown)
                   frm.grdMain.SetCellValue(5, 0, "BONUS ")
                   ' A real edit makes Refresh ask first, and answering No keeps the edit on
                   ' screen.
                   Dialogs.Start(DialogResult.No)
                   frm.tsbRefresh.PerformClick()
                   Assert.StartsWith("The current displayed records are different", Dialogs.Shown.Single)
                   Assert.Equal("BONUS ", frm.grdMain.GetCellValue(5, 0))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AKeyboardPassThroughThePayNameListsLeavesThemUnchanged()
        Ui.Run(Sub()
                   Dim frm = Open()
                   Dim before = AppServer.Table("PROG_OPTION").ToList
                   Dim cells = Function() Enumerable.Range(1, 6).Select(Function(c) Column(frm, c)).ToList
                   Dim shown = cells()
                   ' ProcessDataGridViewKey is protected, so keys are fed through reflection the
                   ' way the grid would handle them.
                   Dim press = Sub(key As Keys) GetType(DataGridView).GetMethod("ProcessDataGridViewKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.grdMain, {New KeyEventArgs(key)})
                   frm.grdMain.CurrentCell = frm.grdMain.Rows(1).Cells(0)
                   ' Tabs across all six slot cells of row 1, then moves right across row 2.
                   ' Passing through the pay-name cells must not rewrite them.
                   For i As Integer = 1 To 6 : press(Keys.Tab) : Next
                   frm.grdMain.CurrentCell = frm.grdMain.Rows(2).Cells(0)
                   For i As Integer = 1 To 6 : press(Keys.Right) : Next
                   frm.grdMain.CurrentCell = frm.grdMain.Rows(0).Cells(0)
                   Assert.Equal(shown, cells())
                   ' SaveData still returns True, and every stored record stays unchanged.
                   Assert.True(frm.SaveData())
                   Assert.Equal(before, AppServer.Table("PROG_OPTION"))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SetDefaultsFillsASlotOfEveryDistrictAndClearEmptiesOne()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.cboDefault3.SelectedValue = "BONUS "
                   frm.btnDefaults.PerformClick()
                   ' A default name without its date is refused before any row is filled.
                   Assert.Equal({"A date must be entered for default 3 pay name."}, Dialogs.Shown)
                   frm.dtpDate3.DateOnScreen = #10/1/2025#
                   frm.chkClear2.Checked = True
                   frm.btnDefaults.PerformClick()
                   ' Default 3 fills columns 5 and 6 of every row, and the checked Clear 2 blanks
                   ' column 3.
                   Assert.All(Column(frm, 5), Sub(v) Assert.Equal("BONUS ", v))
                   Assert.All(Column(frm, 6), Sub(v) Assert.Equal(#10/1/2025#, v))
                   Assert.All(Column(frm, 3), Sub(v) Assert.Equal("", Trim(v)))
                   ' After applying, the clear box is unchecked and the default date is back to
                   ' ZERO_DATE.
                   Assert.False(frm.chkClear2.Checked)
                   Assert.Equal(TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE, frm.dtpDate3.DateOnScreen)
                   Assert.True(frm.tsbSave.Enabled)
                   frm.CloseForm()
               End Sub)
    End Sub

    <Fact>
    Public Sub InitializeAllThenCloseAsksBeforeDroppingTheChanges()
        Ui.Run(Sub()
                   Dim frm = Open()
                   Dim before = AppServer.Table("PROG_OPTION").ToList
                   frm.tsmInitAll.PerformClick()
                   ' Initialize All lists 9 rows, more than the 3 stored for FY 26, and every
                   ' first pay name is empty.
                   Assert.Equal(9, frm.grdMain.RowCount)
                   Assert.All(Column(frm, 1), Sub(v) Assert.Equal("", v))
                   ' Cancel on the unsaved-changes prompt keeps the screen open. No then closes it
                   ' and drops the changes, leaving the table as it was.
                   Dialogs.Start(DialogResult.Cancel)
                   frm.tsbClose.PerformClick()
                   Assert.False(frm.IsDisposed)
                   Dialogs.Start(DialogResult.No)
                   frm.tsbClose.PerformClick()
                   Assert.StartsWith("You have unsaved changes", Dialogs.Shown.Single)
                   Assert.True(frm.IsDisposed)
                   Assert.Equal(before, AppServer.Table("PROG_OPTION"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWithAPayNameNotInTheYearsList()
        Ui.Run(Sub()
                   ' Row 0's second slot holds a name missing from the year's list. Saving an edit
                   ' to another row must still succeed and leave the screen enabled.
                   Dim frm = OpenWithAnOldPayName()
                   frm.grdMain.SetCellValue(1, 2, "BONUS ")
                   Assert.True(frm.SaveData())
                   Assert.True(frm.Enabled)
                   ' District 07's first slot takes the new name and keeps its 09/30/2025 date.
                   Assert.StartsWith("0726PCTLBONUS 09302025", Pctl("0726PCTL"))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SetDefaultsWithAPayNameNotInTheYearsList()
        Ui.Run(Sub()
                   Dim frm = OpenWithAnOldPayName()
                   frm.cboDefault3.SelectedValue = "BONUS "
                   frm.dtpDate3.DateOnScreen = #10/1/2025#
                   ' Applying defaults must also succeed while that row's cell is unset.
                   frm.btnDefaults.PerformClick()
                   Assert.True(frm.Enabled)
                   Assert.All(Column(frm, 5), Sub(v) Assert.Equal("BONUS ", v))
                   frm.CloseForm()
               End Sub)
    End Sub

    <Fact>
    Public Sub AFiscalArrowAfterAPasteThatIsNotAYear()
        Ui.Run(Sub()
                   Dim frm = Open()
                   ' As a paste leaves it: the box's digit filter sees typed keys only.
                   frm.txtFY.Text = "2Y"
                   ' The up arrow reads the leading 2 of "2Y" as the year, giving 03 and an empty
                   ' grid. Two steps down then give 01.
                   frm.btnFiscalUp.PerformClick()
                   Assert.Equal("03", frm.txtFY.Text)
                   Assert.Equal(0, frm.grdMain.RowCount)
                   frm.btnFiscalDown.PerformClick()
                   frm.btnFiscalDown.PerformClick()
                   Assert.Equal("01", frm.txtFY.Text)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub GridOutputAndPrintScreen()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.tsbGridOutput.PerformClick()
                   ' The message ends with the path of the written file, which is read back here.
                   Dim lines = IO.File.ReadAllLines(Dialogs.Shown.Single.Substring("The grid was written to ".Length))
                   ' Four lines hold the three district rows. The last is district 07, whose empty
                   ' slots are written as six spaces and whose unset dates are written as empty
                   ' strings.
                   Assert.Equal(4, lines.Length)
                   Assert.EndsWith("""REG02 "",""09/30/2025"",""      "","""",""      "",""""", lines(3))
                   frm.tsmPrintForm.PerformClick()
                   Assert.StartsWith("The form was saved to", Dialogs.Shown.Last)
                   frm.Close()
               End Sub)
    End Sub

End Class
