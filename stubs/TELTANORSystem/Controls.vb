' Stand-in for the framework's GUI controls. Each derives from the matching Windows Forms control;
' designer-only properties are plain properties, and the members the program calls do their work.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations

Namespace TELTANORSystem.GUI.Controls

    Public Enum LinearGradientMode
        Horizontal
        Vertical
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    Public Enum CornerCurveMode
        None
        AllCorners
        CurveComplete
        DiagonalUp
    End Enum

    Public Class TELTANORTextBox
        Inherits TextBox
        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property HasAssociateLabel As Boolean
        Public Property AllowNegativeNumbers As Boolean
        Public Property BackColorOnFocus As Color
        Public Property BackColorOnUnEditable As Color
        Public Property ChangeBackColorOnFocus As Boolean
        Public Property ContentSpec As TELTANORTextSpec
        Public Property EnforceLowerCase As Boolean
        Public Property EnforceNormalCase As Boolean
        Public Property EnforceUpperCase As Boolean
        Public Property MoneyPrecision As Integer
        Public Property Editable As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        ''' <summary>An Integer_Only box takes digits only.</summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If ContentSpec = TELTANORTextSpec.Integer_Only AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    Public Class TELTANORComboBox
        Inherits ComboBox
        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property HasAssociateLabel As Boolean
        Public Property BackColorOnUnEditable As Color
        Public Property GrowOnGotFocus As Boolean
        Public Property GrowToFit As TELTANORControlGrowToFitSpecs
        Public Property IsMasterFile As Boolean
        Public Property Editable As Boolean = True

        Public Sub Clear()
            Items.Clear()
            Text = ""
        End Sub
    End Class

    Public Class TELTANORLabel
        Inherits Label
        Public Property BorderColor As Color
        Public Property BorderDashStyle As DashStyle
        Public Property BorderWidth As Single
        Public Property OnFocusForeColor As Color
        Public Property WillDrawBorder As Boolean
    End Class

    Public Class TELTANORPanel
        Inherits Panel
        Public Property BorderColor As Color
        Public Property Curvature As Integer
        Public Property CurveMode As CornerCurveMode
        Public Property GradientMode As LinearGradientMode
    End Class

    Public Class TELTANORCheckBox
        Inherits CheckBox
        Public Property Editable As Boolean
            Get
                Return AutoCheck
            End Get
            Set(value As Boolean)
                AutoCheck = value
            End Set
        End Property
    End Class

    Public Class TELTANORCommandButton
        Inherits Button
        Public Property DisabledImage As Image
        Public Property DisabledImageFileName As String
        Public Property EnabledImage As Image
        Public Property EnabledImageFileName As String
        Public Property HighlightColor As Color
        Public Property HighlightOnMouseHover As Boolean
        Public Property HighlightPattern As DashStyle
        Public Property HighlightRectOffset As Integer
        Public Property HighlightWidth As Single
    End Class

    Public Class TELTANORDateTimePicker
        Inherits DateTimePicker
        ''' <summary>The date that stands for "no date".</summary>
        Public Shared ReadOnly ZERO_DATE As Date = Date.MinValue
    End Class

    Public Class TELTANORDateTimePicker2
        Inherits TELTANORDateTimePicker
        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property HasAssociateLabel As Boolean
        Public Property BackColorOnUnEditable As Color
        Public Property ChangeBackColorOnFocus As Boolean
        Public Property DateOnError As TELTANORDateOnErrorSpecs
        Public Property DateTimeFormat As TELTANORDateTimeFormat
        Public Property Style As TELTANORDatePickerStyle
        Public Property Editable As Boolean
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private _cleared As Boolean

        ''' <summary>The date shown, or ZERO_DATE when the box is cleared.</summary>
        Public Property DateOnScreen As Date
            Get
                Return If(_cleared, ZERO_DATE, Value.Date)
            End Get
            Set(value As Date)
                If value = ZERO_DATE Then
                    ClearDate()
                Else
                    _cleared = False
                    Me.Value = value
                End If
            End Set
        End Property

        Public Sub ClearDate()
            _cleared = True
            Format = DateTimePickerFormat.Custom
            CustomFormat = " "
        End Sub

        Protected Overrides Sub OnValueChanged(e As EventArgs)
            If _cleared Then
                _cleared = False
                CustomFormat = "MM/dd/yyyy"
            End If
            MyBase.OnValueChanged(e)
        End Sub
    End Class

    ''' <summary>A grid column of dates, shown as MM/dd/yyyy; ZERO_DATE shows blank.</summary>
    Public Class TELTANORDateTimePicker2Column
        Inherits DataGridViewTextBoxColumn
        Public Sub New()
            CellTemplate = New DateCell
            DefaultCellStyle.Format = "MM/dd/yyyy"
            ValueType = GetType(Date)
        End Sub

        Public Class DateCell
            Inherits DataGridViewTextBoxCell
            Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As ComponentModel.TypeConverter,
                                                           formattedValueTypeConverter As ComponentModel.TypeConverter, context As DataGridViewDataErrorContexts) As Object
                If TypeOf value Is Date AndAlso CDate(value) = TELTANORDateTimePicker.ZERO_DATE Then Return ""
                Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
            End Function
        End Class
    End Class

    Public Class TELTANORGridNET
        Inherits DataGridView

        Public Enum GridColumnType
            [Default]
            Regular
            Textbox
            T
            Freeform
        End Enum

        Public Property ColumnType As GridColumnType
        Public Property AllowAddNew As Boolean
        Public Property AutoTabInReadOnlyCell As Boolean
        Public Property ChangeCellOnRightClick As Boolean
        Public Property FileSaveLocation As String
        Public Property GlobalGLDSYSDistrict As Object
        Public Property GridBold As Boolean
        Public Property GridFont As Font
        Public Property GrowingCombo As Boolean
        Public Property HeaderBold As Boolean
        Public Property HeaderFont As Font
        Public Property ImportAllowFixedLengthFile As Boolean
        Public Property ImportAppendData As Boolean
        Public Property ImportBypassRowsWithDuplicateData As Boolean
        Public Property ImportColumns As Integer
        Public Property ImportFileLocation As String
        Public Property ImportFixedLengthFileFilter As String
        Public Property ImportFixedLengthFileFilterCol As Integer
        Public Property ImportMaximumRows As Integer
        Public Property ImportProcessEveryAcctLine As Boolean
        Public Property ImportRemoveHeader As Boolean
        Public Property ImportReturnFixedLengthFileRow As Boolean
        Public Property InterceptTabs As Boolean
        Public Property JustCalculateNoOfPages As Boolean
        Public Property Persistence As Boolean
        Public Property PresetNewAccountClassColumnWithWildCards As Boolean
        Public Property ProcessBackTabKeyPressed As Boolean
        Public Property RowHeight As Integer
        Public Property SmartCombo As Boolean
        Public Property WordWrap As Boolean
        Public Property Editable As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Function GetCellValue(col As Integer, row As Integer) As Object
            Return Rows(row).Cells(col).Value
        End Function

        ''' <summary>Sets a cell; an icon is shown as its bitmap.</summary>
        Public Sub SetCellValue(col As Integer, row As Integer, value As Object)
            Rows(row).Cells(col).Value = If(TypeOf value Is Icon, CType(value, Icon).ToBitmap, value)
        End Sub

        ''' <summary>Adds an empty row (to the bound table, when there is one) and returns its index.</summary>
        Public Function AddRow() As Integer
            Dim dt As DataTable = TryCast(DataSource, DataTable)
            If dt IsNot Nothing Then
                dt.Rows.Add(dt.NewRow)
                Return Rows.Count - If(AllowUserToAddRows, 2, 1)
            End If
            Return Rows.Add()
        End Function

        ''' <summary>A combo cell bound to a table shows the display text of its value.</summary>
        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            Dim col = TryCast(Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            Dim dt As DataTable = If(col Is Nothing, Nothing, TryCast(col.DataSource, DataTable))
            Dim hit As DataRow = dt?.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) Convert.ToString(r(col.ValueMember)) = Convert.ToString(e.Value))
            If hit IsNot Nothing Then e.Value = hit(col.DisplayMember) : e.FormattingApplied = True
            MyBase.OnCellFormatting(e)
        End Sub

        ' The list cell being edited: its editing list, and the value and list item it held when the list opened.
        Private _list As ComboBox, _listValue As Object, _listIndex As Integer

        ''' <summary>A list cell's list opens on the cell's own value (Mono's shows the item last picked in the column).</summary>
        Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            _list = TryCast(e.Control, ComboBox)
            If _list?.DataSource Is Nothing Then _list = Nothing : Return
            _listValue = CurrentCell.Value
            _list.SelectedIndex = _list.Items.Cast(Of DataRowView).ToList.FindIndex(Function(r) Convert.ToString(r(_list.ValueMember)) = Convert.ToString(_listValue))
            _listIndex = _list.SelectedIndex
        End Sub

        ''' <summary>
        ''' Mono commits a list cell's display text: the cell keeps the picked item's value instead, or its
        ''' own value when no other item was picked.
        ''' </summary>
        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            If _list IsNot Nothing AndAlso IsCurrentCellInEditMode AndAlso e.RowIndex = CurrentCell.RowIndex AndAlso e.ColumnIndex = CurrentCell.ColumnIndex _
               AndAlso Convert.ToString(CurrentCell.Value) = _list.Text Then
                If _list.SelectedIndex <> _listIndex Then _listIndex = _list.SelectedIndex : _listValue = _list.SelectedValue
                If Not Equals(CurrentCell.Value, _listValue) Then
                    CurrentCell.Value = _listValue
                    Return
                End If
            End If
            MyBase.OnCellValueChanged(e)
        End Sub

        ''' <summary>A click on a list cell counts as a click on its content, as under .NET (Mono raises none: its list takes the mouse).</summary>
        Protected Overrides Sub OnCellMouseDown(e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseDown(e)
            If e.Button = MouseButtons.Left AndAlso e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso TypeOf Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
                OnCellContentClick(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
            End If
        End Sub

        Public Sub RemoveRow(row As DataGridViewRow)
            Rows.Remove(row)
        End Sub

        Public Sub ClearGrid()
            Dim dt As DataTable = TryCast(DataSource, DataTable)
            If dt IsNot Nothing Then dt.Rows.Clear() Else Rows.Clear()
        End Sub

        Public Sub SortByColumn(col As Integer, order As SortOrder)
            Sort(Columns(col), If(order = SortOrder.Descending, ComponentModel.ListSortDirection.Descending, ComponentModel.ListSortDirection.Ascending))
        End Sub

        Public Function GetCurrentRow() As Integer
            Return If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex)
        End Function

        Public Function GetCurrentColumn() As Integer
            Return If(CurrentCell Is Nothing, -1, CurrentCell.ColumnIndex)
        End Function

        Public ReadOnly Property ColIndex As Integer
            Get
                Return GetCurrentColumn()
            End Get
        End Property

        ''' <summary>Writes the grid's visible columns as a CSV file in FileSaveLocation (else the user's data folder) and says where.</summary>
        Public Function OutputGrid() As String
            Dim folder As String = If(String.IsNullOrEmpty(FileSaveLocation), TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser, FileSaveLocation)
            Directory.CreateDirectory(folder)
            Dim file As String = Path.Combine(folder, Name & "_" & Now.ToString("yyyyMMddHHmmssfff") & ".csv")
            Dim cols = Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
            Dim lines As New List(Of String) From {String.Join(",", cols.Select(Function(c) Csv(c.HeaderText)))}
            For Each r As DataGridViewRow In Rows
                If Not r.IsNewRow Then lines.Add(String.Join(",", cols.Select(Function(c) Csv(r.Cells(c.Index).FormattedValue))))
            Next
            IO.File.WriteAllLines(file, lines)
            MsgBox("The grid was written to " & file, MsgBoxStyle.Information, "Grid Output")
            Return file
        End Function

        Private Shared Function Csv(value As Object) As String
            If TypeOf value Is Image Then value = ""
            Return """" & Convert.ToString(value).Replace("""", """""") & """"
        End Function

    End Class

End Namespace

Namespace TELTANORSystem

    ''' <summary>A report window: lines added, then shown; FileSaveLocation is where it would be saved.</summary>
    Public Class TELTANORInstaPrint
        Private ReadOnly _lines As New List(Of String)
        Public Property FileSaveLocation As String

        Public Sub ClearText()
            _lines.Clear()
        End Sub

        Public Sub AddLine(line As String, style As Integer)
            _lines.Add(line)
        End Sub

        Public Sub ShowInstaPrint(modal As Boolean)
            Dim frm As New Form With {.Text = "Report", .Size = New Size(800, 500), .StartPosition = FormStartPosition.CenterScreen}
            frm.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                             .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9), .Lines = _lines.ToArray})
            If modal Then frm.ShowDialog() Else frm.Show()
        End Sub
    End Class

End Namespace

Namespace TELTANORSystem.TELTANORNetBase

    ''' <summary>The status line of a form: a StatusStrip added to it with one message label.</summary>
    Public Class TELTANORStatusStripManager
        Private ReadOnly _form As Form
        Private ReadOnly _label As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}

        Public Sub New(frm As Form)
            _form = frm
        End Sub

        Public Sub SetUpStatusStrips(a As Boolean, b As Boolean, c As Boolean, d As Boolean, e As Boolean, f As Boolean, g As Boolean, h As Boolean, i As Boolean,
                                     mode As TELTANORStatusStripMode, formMode As DATA_FORM_MODE)
            Dim strip As New StatusStrip With {.Name = "TELTANORStatusStrip"}
            strip.Items.Add(_label)
            _form.Controls.Add(strip)
        End Sub

        Public Sub setStatusMessage(msg As String)
            _label.Text = msg
        End Sub
    End Class

End Namespace
