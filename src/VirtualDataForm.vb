Imports TELTANORSystem.TELTANORNetBase

Partial Public Class VirtualDataForm
    Inherits Form
    Implements TELTANORSystem.TELTANORNetBase.ITerminator
    Implements IDataForm
    Implements IEquatable(Of VirtualDataForm)

    ''' <summary>
    ''' These are raised from the FormClosed, FormClosing and Shown handlers below, and from the
    ''' CurrDataRequest setter.
    ''' </summary>
    Public Event DataFormClosed As IDataForm.DataFormClosedEventHandler
    Public Event DataFormClosing As IDataForm.DataFormClosingEventHandler
    Public Event DataFormShown As IDataForm.DataFormShownEventHandler
    Public Event DataObjectChanged As IDataForm.DataObjectChangedEventHandler

    Private _isDirty As Boolean
    Private _currReferenceLinkNode As LinkNode
    Private _mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE

    ' Current request object is provided for process request
    Private _CurrDataRequest As Request
    Private _currCaller As Object

    ''' <summary>
    ''' Private, so other code must use a constructor that takes a caller and a request.
    ''' </summary>
    Private Sub New()
        Me.New(Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal sender As Object, ByVal dataReq As Request)
        Me.New(sender, Nothing, dataReq)
    End Sub

    Public Sub New(ByVal sender As Object, ByVal refNode As LinkNode, ByVal dataReq As Request)
        MyBase.New()
        _isDirty = False

        ' KeyPreview lets the form see key presses aimed at child controls, so the KeyPress
        ' handler clears the status whichever control has focus.
        KeyPreview = True

        Me.CurrCaller = sender
        Me.CurrReferenceLinkNode = refNode
        ' Setting the request raises DataObjectChanged while the form is still being constructed,
        ' before outside code can subscribe.
        Me.CurrDataRequest = dataReq

    End Sub

    ' ********************************************************************************
    ' Purpose:  The object that requested this form.
    Public Property CurrCaller As Object
        Get
            Return _currCaller
        End Get
        Private Set(ByVal value As Object)
            _currCaller = value
        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  The link node this form was opened from.
    Public Property CurrReferenceLinkNode As LinkNode
        Get
            Return _currReferenceLinkNode
        End Get
        Set(ByVal value As LinkNode)
            _currReferenceLinkNode = value
        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  The current data request; changing it raises DataObjectChanged.
    Public Property CurrDataRequest As Request
        Get
            Return _CurrDataRequest
        End Get
        Private Set(ByVal value As Request)
            _CurrDataRequest = value
            ' Raised on every assignment, even when the same request is set again.
            RaiseEvent DataObjectChanged(Me, EventArgs.Empty)
        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  To notify the user and terminate the application.
    Public Sub TerminateApplication(ByVal sender As Object, ByVal reason As String) Implements TELTANORSystem.TELTANORNetBase.ITerminator.TerminateApplication

        ' MsgBox blocks until OK is pressed, so the process ends only after the user acknowledges
        ' the notice.
        MsgBox(
            String.Format("QSSNETBase is about to terminate this application. {0} The reported cause is:{1}{2}", vbNewLine, vbNewLine, reason),
            CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Abortive shutdown notice")
        ' Environment.Exit ends the process with code 0 without running form closing events, so
        ' DataFormClosing and DataFormClosed are not raised.
        System.Environment.Exit(0)

    End Sub

    ' ********************************************************************************
    ' Purpose:  To clear the dirty flag 
    Public Sub ClearDirtyFlag() Implements IDataForm.ClearDirtyFlag
        IsDirty = False
    End Sub

    ' ********************************************************************************
    ' Purpose:  To clear the form 
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub ClearForm() Implements IDataForm.ClearForm
    End Sub

    ' ********************************************************************************
    ' Purpose:  To close the form 
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub CloseForm() Implements IDataForm.CloseForm
    End Sub

    ' ********************************************************************************
    ' Purpose:  To close the form.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub CloseForm(ByVal caller As Object) Implements IDataForm.CloseForm
    End Sub

    Public ReadOnly Property CurrDataObject As Object
        Get
            Return Me.CurrDataRequest
        End Get
    End Property

    ' ********************************************************************************
    ' Purpose:  To delete the data in the database.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function DeleteData() As Boolean Implements IDataForm.DeleteData
        ' Nothing in a Boolean function is False, so the base form reports a failed delete until a
        ' derived form overrides this.
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  To delete the data in the database.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function DeleteData(ByVal data As Object) As Boolean Implements IDataForm.DeleteData
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  To display the data to the screen.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub DisplayData() Implements IDataForm.DisplayData
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the data to the screen.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub DisplayData(ByVal data As Object) Implements IDataForm.DisplayData
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the data to the screen and also set the mode.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub DisplayData(ByVal data As Object, ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.DisplayData
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display a message to the screen.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub DisplayStatus(ByVal msg As String) Implements IDataForm.DisplayStatus
    End Sub

    ' ********************************************************************************
    ' Purpose:  To get data from the screen via property and method calls.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub GetData() Implements IDataForm.GetData
    End Sub

    ' ********************************************************************************
    ' Purpose:  To get data from the screen via property and method calls.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub GetData(ByVal parms As Object) Implements IDataForm.GetData
    End Sub

    ' ********************************************************************************
    ' Purpose:  The hatch color of the form.
    '
    ' Notes:    The current implementation is empty.
    Public Overridable Property HatchColor() As System.Drawing.Color
        Get
            ' Nothing becomes Color.Empty here, and any color assigned is discarded.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Color)
        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  To capture the ID of the noun for a particular form.
    Public ReadOnly Property [ID]() As String
        Get
            If (Me.CurrDataRequest IsNot Nothing) Then
                Return (Me.CurrDataRequest.RepName)
            Else
                ' With no request, ID is Nothing.
                Return Nothing
            End If
        End Get
    End Property

    ' ********************************************************************************
    ' Purpose:  Retrieve the state of the form's data. Has any value in data fields changed?
    '
    ' Notes:    The current implementation is empty.
    Public Property [IsDirty]() As Boolean
        Get
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  To get or set the current mode of the form.
    Public Property Mode() As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE
        Get
            Return _mode
        End Get
        Set(ByVal value As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

            _mode = value
            ' The new mode is stored first, so the parameterless SetFormMode override can read it
            ' through Mode.
            SetFormMode()

        End Set
    End Property

    ' ********************************************************************************
    ' Purpose:  To save the data from this form.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function SaveData() As Boolean Implements IDataForm.SaveData
        ' The base form returns False, so a save reports failure unless a derived form overrides
        ' this.
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  To save the data from this form.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function SaveData(ByVal data As Object) As Boolean Implements IDataForm.SaveData
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  Set the dirty flag.
    Public Sub SetDirtyFlag() Implements IDataForm.SetDirtyFlag
        _isDirty = True
    End Sub

    ' ********************************************************************************
    ' Purpose:  To set the form's data input mode to inquiry, update, add, delete, correct...
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub SetFormMode() Implements IDataForm.SetFormMode
    End Sub

    ' ********************************************************************************
    ' Purpose:  To set the form's data input mode to inquiry, update, add, delete, correct...
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Sub SetFormMode(ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.SetFormMode
    End Sub

    ' ********************************************************************************
    ' Purpose:  Handle remote requests to show the form.
    Public Overridable Sub ShowForm(ByVal caller As Object) Implements IDataForm.ShowForm
        ' With no mode given, the form opens for inquiry.
        ShowForm(caller, TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE.INQUIRY)
    End Sub

    ' ********************************************************************************
    ' Purpose:  Handle remote requests to show the form with a particular mode of operation.
    Public Overridable Sub ShowForm(ByVal caller As Object, ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.ShowForm
        Me.CurrCaller = caller
        ' Mode is set before Show, so SetFormMode runs before the Load and Shown events.
        Me.Mode = mode

        ' Display this form modelessly.
        Dim frm As Form = TryCast(caller, Form)
        If (frm IsNot Nothing) Then
            ' Passing the caller as owner keeps this form above it and minimizes and closes it
            ' along with the owner. A caller that is not a Form gives an unowned window.
            Me.Show(frm)
        Else
            MyBase.Show()
        End If
    End Sub

    ' ********************************************************************************
    ' Purpose:  To validate the data on this form.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function ValidateData() As Boolean Implements IDataForm.ValidateData
        ' The base form returns False, so data reads as invalid unless a derived form overrides
        ' this.
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  To validate the given data.
    '
    ' Notes:    The current implementation is empty to allow for the implementation of the 
    '           IDataForm interface.
    Public Overridable Function ValidateData(ByVal data As Object) As Boolean Implements IDataForm.ValidateData
        Return Nothing
    End Function

    ' ********************************************************************************
    ' Purpose:  To implement the IEquatable interface and allow testing of equality
    Public Overloads Function Equals(ByVal other As VirtualDataForm) As Boolean Implements IEquatable(Of VirtualDataForm).Equals
        ' Equality rests only on the request, compared with the Request = operator. The other form
        ' must not be Nothing.
        Return Me.CurrDataRequest = other.CurrDataRequest
    End Function

    ' ********************************************************************************
    ' Purpose:  To handle the forms closed event and raise the corresponding event.
    Private Sub VirtualDataForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent DataFormClosed(sender, e)
    End Sub

    ' ********************************************************************************
    ' Purpose:  To handle the forms closing event and raise the corresponding event.
    Private Sub VirtualDataForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The same FormClosingEventArgs is passed on, so a subscriber that sets Cancel keeps the
        ' form open.
        RaiseEvent DataFormClosing(sender, e)
    End Sub

    ' ********************************************************************************
    ' Purpose:  To clear the display status on a key press.
    Private Sub VirtualDataForm_KeyPress(ByVal sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Once the user presses any key, this will clear the label on screen.
        DisplayStatus(Nothing)
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the form in its manual start position.
    Protected Friend Overridable Sub VirtualDataForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This replaces the designer's CenterScreen. Being Overridable, it lets a derived form
        ' choose another start position.
        StartPosition = FormStartPosition.Manual
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the user district in the form caption.
    Private Sub VirtualDataForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Runs on every resize and from Shown. Failures are ignored, so a caption problem
            ' never interrupts layout.
            UpdateFormCaption(Me, TELTANORClass.UserDiNo, "HR Utilities")
        Catch ex As Exception
        End Try
    End Sub

    ' ********************************************************************************
    ' Purpose:  To update the caption, display the link node description and raise
    '           the shown event.
    Private Sub VirtualDataForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' The progress display is closed before the caption and link node information are
            ' updated.
            TELTANORGlobal.CloseProgress()
            VirtualDataForm_Resize(sender, e)

            If (Me.CurrReferenceLinkNode IsNot Nothing) Then

                ' TitleBarDescription takes precedence over Description. Trim makes a
                ' whitespace-only value count as empty, and nothing is shown when both are empty.
                Dim str As String = Trim(Me.CurrReferenceLinkNode.TitleBarDescription)
                If Not (String.IsNullOrEmpty(str)) Then
                    DisplayInfo(str)

                Else
                    str = Trim(Me.CurrReferenceLinkNode.Description)
                    If Not (String.IsNullOrEmpty(str)) Then
                        DisplayInfo(str)
                    End If

                End If

            End If

        Catch ex As Exception
        End Try

        ' Raised outside the Try, so subscribers hear of Shown even when a step above throws.
        RaiseEvent DataFormShown(sender, e)

    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the noun information during shown event.
    '
    ' Notes:    The current implementation is empty.
    Public Overridable Sub DisplayInfo(ByVal str As String)
    End Sub

    ' ********************************************************************************
    ' Purpose:  To display the link node information when the form is minimized.
    Public Overridable Sub OnFormMinimized(sender As Object, e As EventArgs)
        DisplayLinkNodeInfo()
    End Sub

    ' ********************************************************************************
    ' Purpose:  Display the linknode title information in the form's caption.
    Private Sub DisplayLinkNodeInfo()
        ' Same precedence as in the Shown handler. The caption stays unchanged when there is no
        ' link node or both descriptions are empty.
        If (CurrReferenceLinkNode IsNot Nothing) Then
            Dim str As String = Trim(CurrReferenceLinkNode.TitleBarDescription)
            If (Not (String.IsNullOrEmpty(str))) Then
                Text = str

            Else
                str = Trim(CurrReferenceLinkNode.Description)
                If (Not (String.IsNullOrEmpty(str))) Then Text = str

            End If

        End If

    End Sub

#Region " Validations "

    ' ********************************************************************************
    ' Purpose:  Validate that the value entered is only numeric
    Public Shared Sub ValidateNumericValues(sender As Object, e As EventArgs, ByVal length As Integer)
        ' The sender must be a TELTANORTextBox, or CType throws InvalidCastException. The length
        ' argument goes to GetFormattedNumericValue as given.
        Dim txtValue As TELTANORSystem.GUI.Controls.TELTANORTextBox = CType(sender, TELTANORSystem.GUI.Controls.TELTANORTextBox)
        Dim value = txtValue.Text

        If (String.IsNullOrEmpty(value)) Then
            txtValue.Clear()
            Return
        End If

        ' IsNumeric accepts signs, decimal points and thousands separators of the current culture,
        ' so such text reaches the formatter. Anything else empties the box.
        If Not (IsNumeric(value)) Then
            txtValue.Clear()
            Return
        End If

        value = GetFormattedNumericValue(value, 0, length)
        txtValue.Text = value
    End Sub

    ' ********************************************************************************
    ' Purpose:  Validate that the value entered is only numeric
    Public Shared Sub ValidateNumericValues(sender As Object, e As EventArgs)
        Dim txtValue As TELTANORSystem.GUI.Controls.TELTANORTextBox = CType(sender, TELTANORSystem.GUI.Controls.TELTANORTextBox)
        Dim value = txtValue.Text

        If (String.IsNullOrEmpty(value)) Then
            txtValue.Clear()
            Return
        End If

        If Not (IsNumeric(value)) Then
            txtValue.Clear()
            Return
        End If

        ' The box's MaxLength takes the place of an explicit length, so both overloads agree when
        ' length equals MaxLength.
        value = GetFormattedNumericValue(value, 0, txtValue.MaxLength)
        txtValue.Text = value
    End Sub

#End Region

End Class
