' Shows one code's record for two fiscal years side by side, one grid row per column of the
' supplied DataTable. The constructor stores the district, the two years, the table and the code.
' Load then sets icons, restores settings, builds the status strips and adds the four grid
' columns, and only after that calls LoadData to fill them. LoadData finds the row for each year
' and marks every field with a match or mismatch icon. Closing the form saves the form and grid
' settings.
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations

Public Class frmViewDataTable
   Private _SSManager As TELTANORStatusStripManager
   ''' <summary>
   ''' Set to True only around the LoadData call made from Load.
   ''' </summary>
   Private _InitialLoad As Boolean = False
   Private _ScreenTitle As String = ""
   Private _District As String = ""
   Private _FromFY As String = ""
   Private _ToFY As String = ""
   ''' <summary>
   ''' Appended as the fourth grid column in FormatMainGrid, so its index equals CComparison.
   ''' </summary>
   Private _CompareCol As New DataGridViewImageColumn
   ''' <summary>
   ''' Must contain Code and Year columns, because LoadData filters on both; every column becomes
   ''' one grid row.
   ''' </summary>
   Private _HoldDataTable As DataTable
   Private _Code As String
   '''''' Column Def
   Const CField As Integer = 0
   Const CFYFrom As Integer = 1
   Const CFYTo As Integer = 2
   Const CComparison As Integer = 3

   ''' <summary>
   ''' The ByRef arguments are only read here and are never assigned back.
   ''' </summary>
   Public Sub New(ByVal pFormName As String, ByRef pDistrict As String, ByRef pFromFY As String, ByRef pToFY As String, ByRef pDataTable As DataTable, ByRef pCode As String)
      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      _ScreenTitle = pFormName
      _District = pDistrict
      _FromFY = pFromFY
      _ToFY = pToFY
      _HoldDataTable = pDataTable
      _Code = pCode
      ' The group caption names the viewed district looked up in EntryPoint._DistrictRecord, not
      ' the user's own district.
      grpGrid.Text = EntryPoint._DistrictRecord(_District) & "    " & "Code: " & _Code
   End Sub
   ''' <summary>
   ''' Any key press or click on the form clears the status display.
   ''' </summary>
   Private Sub frmViewDataTable_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
      SetFormDisplayStatus(Me, "")
   End Sub
   Private Sub frmViewDataTable_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
      SetFormDisplayStatus(Me, "")
   End Sub
   ''' <summary>
   ''' FormatMainGrid must run before LoadData, because SetCellValue writes into the columns it
   ''' creates.
   ''' </summary>
   Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      SetupIcons()
      LoadSettings()
      setupFormCaption()
      '''''''Setup toolbars
      _SSManager = New TELTANORStatusStripManager(Me)
      _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANORStatusStripMode.AddEdit, DATA_FORM_MODE.AddForm)
      grdMain.FileSaveLocation = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"
      FormatMainGrid()
      _InitialLoad = True
      LoadData()
      _InitialLoad = False
   End Sub
   Private Sub frmViewDataTable_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      SaveSettings()
   End Sub

#Region " Menu OnClick & Grid Menu"
   Private Sub tsbReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReturnMain.Click, tsbReturnMain.Click
      ' The wait cursor doubles as a busy flag, so a repeat click while busy is ignored; Finally
      ' always restores it.
      If Me.Cursor = Cursors.WaitCursor Then Exit Sub
      Try
         Me.Cursor = Cursors.WaitCursor
         ' Any exception from Close is swallowed without a message.
         Close()
      Catch ex As System.Exception
      Finally
         Me.Cursor = Cursors.Default
      End Try
   End Sub
   Private Sub mnuGridOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGridOutput.Click, tsbGridOutput.Click
      If Me.Cursor = Cursors.WaitCursor Then Exit Sub
      Try
         Me.Cursor = Cursors.WaitCursor
         grdMain.OutputGrid()
      Catch ex As Exception
         MsgBox("The grid could not be output: " & ex.Message, MsgBoxStyle.Exclamation, _ScreenTitle)
      Finally
         Me.Cursor = Cursors.Default
      End Try
   End Sub
   Private Sub tsbPrintScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPrintScreen.Click, mnuPrint.Click
      If Me.Cursor = Cursors.WaitCursor Then Exit Sub
      Try
         Me.Cursor = Cursors.WaitCursor
         ' Print failures are ignored silently, unlike grid output failures, which show a message.
         TELTANORFormPrinter.PrintForm(Me, True, True)
      Catch ex As Exception
      Finally
         Me.Cursor = Cursors.Default
      End Try
   End Sub
#End Region
   ''' <summary>
   ''' Rebuilds the grid as a transposed view: one row per table column, with the field caption, the
   ''' from-year value, the to-year value and a comparison icon.
   ''' </summary>
   Private Sub LoadData()
      Try
         grdMain.ClearGrid()
         Dim hasFromRecord As Boolean = False
         Dim copyOfFromRecord As DataRow = Nothing
         Dim hasToRecord As Boolean = False
         Dim copyOfToRecord As DataRow = Nothing
         Dim filterString As String
         ' Single quotes are doubled so a value cannot end the filter literal early; for example,
         ' O'Neil becomes 'O''Neil'. Year is compared as text.
         filterString = "Code = '" & Replace(_Code, "'", "''") & "' AND Year = '" & Replace(_FromFY, "'", "''") & "'"
         ' Only the first matching row is used. Sorting by Code does not choose among duplicates,
         ' because they all share the same code.
         Dim tempDataView As New DataView(_HoldDataTable, filterString, "Code", DataViewRowState.CurrentRows)
         If tempDataView.Count <> 0 Then
            hasFromRecord = True
            copyOfFromRecord = tempDataView(0).Row
         End If
         filterString = "Code = '" & Replace(_Code, "'", "''") & "' AND Year = '" & Replace(_ToFY, "'", "''") & "'"
         tempDataView = New DataView(_HoldDataTable, filterString, "Code", DataViewRowState.CurrentRows)
         If tempDataView.Count <> 0 Then
            hasToRecord = True
            copyOfToRecord = tempDataView(0).Row
         End If


         ' Row starts at -1 and is incremented before AddRow, so the first added row has index 0.
         Dim Row As Integer = -1
         For i As Integer = 0 To _HoldDataTable.Columns.Count - 1
            With grdMain
               Row = Row + 1
               .AddRow()
               .SetCellValue(CField, Row, _HoldDataTable.Columns(i).Caption)
               If hasFromRecord = True Then
                  ' Values are trimmed before display and comparison; a DBNull value shows as an
                  ' empty string.
                  .SetCellValue(CFYFrom, Row, copyOfFromRecord(i).ToString.Trim)
               End If
               If hasToRecord = True Then
                  .SetCellValue(CFYTo, Row, copyOfToRecord(i).ToString.Trim)
               End If


               ' An equal pair gets the check icon; a missing year counts as a mismatch. For
               ' example, "ABC " and "ABC" match after trimming.
               If hasFromRecord = True And hasToRecord = True Then
                  If copyOfFromRecord(i).ToString.Trim = copyOfToRecord(i).ToString.Trim Then
                     .SetCellValue(CComparison, Row, GetTELTANORIcon("icoCHECKSINGLE24"))
                  Else
                     .SetCellValue(CComparison, Row, GetTELTANORIcon("icoDELETE24"))
                  End If
               Else
                  .SetCellValue(CComparison, Row, GetTELTANORIcon("icoDELETE24"))
               End If
               ' The two Year values always differ, so the mismatch icon on this row is replaced
               ' by a 1×1 bitmap and the row shows no real comparison mark.
               If _HoldDataTable.Columns(i).Caption = "Year" Then
                  Dim MyPen As New Pen(Color.Green, 9)
                  Dim MyBitMap As Bitmap = New Bitmap(1, 1)
                  Dim myGraphic As Graphics = Graphics.FromImage(MyBitMap)
                  myGraphic.Clear(Color.Plum)
                  myGraphic.DrawLine(MyPen, 0, 0, 1, 1)
                  MyPen.Dispose() : myGraphic.Dispose()
                  ' Plum is only the background colour that becomes transparent here.
                  MyBitMap.MakeTransparent(Color.Plum)
                  .SetCellValue(CComparison, Row, MyBitMap)
               End If
            End With


         Next
      Catch ex As Exception
         ' An exception stops the loop, but rows already added stay in the grid.
         MsgBox("The data could not be loaded: " & ex.Message, MsgBoxStyle.Exclamation, _ScreenTitle)
      End Try

   End Sub
   Private Sub EnableDisableFields()

   End Sub
   Private Sub LoadSettings()
      LoadFormSettings(Me, 494, 495, "")
   End Sub
   Private Sub SaveSettings()
      SaveFormSettings(Me, "")
      ' The grid key must match the one LoadGridSettings uses in FormatMainGrid, or saved layouts
      ' are not restored.
      SaveGridSettings(grdMain, True, True, True, "frmViewDataTableGrid")
   End Sub

   Private Sub setupFormCaption()
      Try
         ' The second caption line uses the user's own district, not _District. If the lookup
         ' throws, the district number followed by " - NO NAME" is shown instead.
         Dim TitleLine2String As String = EntryPoint._DistrictRecord(TELTANORClass.UserDiNo)
         CoreRoutines.SetupFormCaption(Me, _ScreenTitle, TitleLine2String, "TELTANOR/OASIS")
      Catch ex As System.Exception
         CoreRoutines.SetupFormCaption(Me, _ScreenTitle, TELTANORClass.UserDiNo & " - NO NAME", "TELTANOR/OASIS")
      End Try
   End Sub
   Private Sub FormatMainGrid()
      With grdMain
         .AutoGenerateColumns = False
         ' A fixed-width font keeps the values in the two year columns aligned for comparison.
         .GridFont = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
         .HeaderFont = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
         .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
         .Columns.Add("Field", "Field")
         .Columns("Field").HeaderText = "Field"
         .Columns("Field").Width = 100
         .Columns("Field").ReadOnly = True
         .Columns("Field").Visible = True
         .Columns("Field").SortMode = DataGridViewColumnSortMode.Automatic
         .Columns("Field").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
         .Columns("Field").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

         .Columns.Add("FromYear", "FromYear")
         ' The year headers depend on _FromFY and _ToFY, so the constructor must set them before
         ' Load runs.
         .Columns("FromYear").HeaderText = "FY " & _FromFY
         .Columns("FromYear").Width = 150
         .Columns("FromYear").ReadOnly = True
         .Columns("FromYear").Visible = True
         .Columns("FromYear").SortMode = DataGridViewColumnSortMode.Automatic
         .Columns("FromYear").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
         .Columns("FromYear").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

         .Columns.Add("ToYear", "ToYear")
         .Columns("ToYear").HeaderText = "FY " & _ToFY
         .Columns("ToYear").Width = 150
         .Columns("ToYear").ReadOnly = True
         .Columns("ToYear").Visible = True
         .Columns("ToYear").SortMode = DataGridViewColumnSortMode.Automatic
         .Columns("ToYear").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
         .Columns("ToYear").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

         ' Added by object rather than by name, so it is named through its index and then
         ' addressed by name.
         .Columns.Add(_CompareCol)

         .Columns(CComparison).Name = "Comparison"
         .Columns(CComparison).HeaderText = ""
         .Columns("Comparison").Width = 40
         .Columns("Comparison").ReadOnly = False
         .Columns("Comparison").Visible = True
         .Columns("Comparison").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
         .Columns("Comparison").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

      End With
      ' Runs after all columns exist, so saved widths and order override the defaults set above.
      LoadGridSettings(grdMain, True, True, False, "frmViewDataTableGrid")
   End Sub
   Private Sub SetupIcons()
      mnuReturnMain.ToolTipText = "Close [F12]"
      ' GetTELTANORIcon returns an icon; menu and toolbar items need ToBitmap, while the form's
      ' Icon takes it directly.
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
      Icon = GetTELTANORIcon("icoQSSCHARTOFACCOUNTS24")
   End Sub

End Class
