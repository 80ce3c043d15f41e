' A Windows Forms data form that sends a record update through _PSCUPD and reacts to its
' notifications, with every toolbar and menu command routed through one click handler by item
' name. Saving runs FormHolding(True), PopXferRecord, subscribes to NotifyRecordUpdated and calls
' Update. FinishedUpdating then unsubscribes and either closes the form or releases it and shows a
' success message. Retrieval works the same way: GetRecord subscribes to NotifyRecordRetrieved,
' and DataRcvd unsubscribes, stores the record, loads fields and releases the form. Each handler
' is added just before its request and removed in its callback, so a notification is handled once
' per request.
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.Databases.PERPAY
Public Class frmPSCUPD : Inherits VirtualDataForm

    ''' <summary>
    ''' Record from the last retrieval; LoadDataFields returns at once while it is Nothing.
    ''' </summary>
    Private _CurrentRec As M_FIELD_DEF
    ''' <summary>
    ''' Record handed to _PSCUPD.Update by SaveData; PopXferRecord returns at once while it is
    ''' Nothing.
    ''' </summary>
    Private _XferRecord As M_FIELD_DEF
    ''' <summary>
    ''' Reset to False after both a retrieval and an update complete.
    ''' </summary>
    Private _DirtyFields As Boolean = False
    ''' <summary>
    ''' Set by the save-and-close command, read by FinishedUpdating and reset after the close.
    ''' </summary>
    Private _SaveClose As Boolean = False

    ''' <summary>
    ''' Both constructors run InitializeComponent before PerformStartupChores, because startup sets
    ''' properties on the designer's toolbar and menu items.
    ''' </summary>
    Sub New(caller As Object, referenceNode As LinkNode, reportReq As Request)
        MyBase.New(caller, referenceNode, reportReq)
        InitializeComponent()
        PerformStartupChores()
    End Sub

    Sub New(caller As Object, reportReq As Request)
        MyBase.New(caller, reportReq)
        InitializeComponent()
        PerformStartupChores()
    End Sub

    ''' <summary>
    ''' Clear items follow EnableVal, but the write-access check runs last and overrides the save
    ''' items. With EnableVal True and a non-writable node, only the Clear items end up enabled.
    ''' </summary>
    Private Sub SaveEnable(EnableVal As Boolean)
        tsbSave.Enabled = EnableVal
        tsbSaveClose.Enabled = EnableVal
        tsbClear.Enabled = EnableVal
        tsmSave.Enabled = EnableVal
        tsmSaveClose.Enabled = EnableVal
        tsmClear.Enabled = EnableVal
        'make sure don't enable if no write access
        If (Not TELTANORGlobal.GlobalWriteAccess) Or (Not CurrReferenceLinkNode.Writable) Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The status strip manager must exist before anything calls DisplayStatus, which goes through
    ''' SSManager.
    ''' </summary>
    Private Sub PerformStartupChores()

        SetupToolbarAndMenus()
        _SSManager = New TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.LookupData, TELTANOREnumerations.DATA_FORM_MODE.DisplayMode)

        PopulateLists()
        ClearForm()
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.LoadFormSettings(Me, 667, 366, "")

    End Sub

    Private Sub PopulateLists()

    End Sub


    ''' <summary>
    ''' The status message is shown before SaveData disables the form's controls.
    ''' </summary>
    Private Sub SubmitJob(sender As System.Object, e As System.EventArgs)
        DisplayStatus("Submitting report. Please wait...")
        SaveData()
    End Sub


    Private Sub LoadDataFields()
        If _CurrentRec Is Nothing Then Exit Sub

    End Sub

    Private Sub SetupToolbarAndMenus()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")

        tsbSave.ToolTipText = "Save [F9]"
        tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]"
        tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]"
        tsbSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsbPrintForm.ToolTipText = "Print this Form [F11]"
        tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsbClear.ToolTipText = "Clear Fields [F4]"
        tsbClear.Image = TELTANORGlobal.GetTELTANORIcon("icoERASE24").ToBitmap


        tsmSave.ToolTipText = "Save"
        tsmSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsmSaveClose.ToolTipText = "Save and Close"
        tsmSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsmPrintForm.ToolTipText = "Print this Form"
        tsmPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsmClose.ToolTipText = "Close this Form"
        tsmClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

    End Sub

    Private Sub PopXferRecord()
        If _XferRecord Is Nothing Then Exit Sub

    End Sub

#Region " ** Virtual Data Form Base Class Overrides ** "

    Public Property Caller As Object
        Get
            Return _caller
        End Get
        Private Set(value As Object)
            _caller = value
        End Set
    End Property
    Private _caller As Object
    ''' <summary>
    ''' Created in PerformStartupChores; SSManager returns Nothing before then.
    ''' </summary>
    Private _SSManager As TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager

    Public ReadOnly Property SSManager As TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property


    ''' <summary>
    ''' Controls are disabled so no input is taken while the update is in flight. The handler is
    ''' attached before Update so a notification raised during the call is still caught.
    ''' </summary>
    Public Overrides Function SaveData() As Boolean
        FormHolding(True)
        PopXferRecord()
        AddHandler _PSCUPD.NotifyRecordUpdated, AddressOf FinishedUpdating
        _PSCUPD.Update(_MySocketProxy, _XferRecord)
    End Function

    Public Overrides Sub ClearForm()

    End Sub

    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub

    Public Overrides Sub CloseForm(caller As Object)
        Me.Close()
    End Sub

    Public Overrides Function DeleteData() As Boolean

    End Function

    Public Overrides Function DeleteData(data As Object) As Boolean

    End Function

    Public Overrides Sub DisplayData()

    End Sub

    Public Overrides Sub DisplayData(data As Object)

    End Sub

    Public Overrides Sub DisplayData(data As Object, mode As TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    Public Overrides Sub DisplayStatus(msg As String)
        SSManager.setStatusMessage(msg)
    End Sub


    ''' <summary>
    ''' SearchParms is read, given the user's district number, and assigned back to _PSCUPD before
    ''' the request is sent.
    ''' </summary>
    Private Sub GetRecord()
        Dim ps = _PSCUPD.SearchParms
        ps.District = TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo
        _PSCUPD.SearchParms = ps
        AddHandler _PSCUPD.NotifyRecordRetrieved, AddressOf DataRcvd
        _PSCUPD.GetRecord(_MySocketProxy)
    End Sub

    ''' <summary>
    ''' Removing the handler first keeps a later retrieval from invoking this method twice. An
    ''' exception from Requested_PSCUPD is swallowed, leaving _CurrentRec at its previous value.
    ''' </summary>
    Private Sub DataRcvd()
        RemoveHandler _PSCUPD.NotifyRecordRetrieved, AddressOf DataRcvd
        Try
            _CurrentRec = _PSCUPD.Requested_PSCUPD

        Catch
        End Try

        LoadDataFields()
        ' Pending window messages are processed before the dirty flag is cleared and the controls
        ' are released.
        Application.DoEvents()
        _DirtyFields = False
        FormHolding(False)
    End Sub

    Public Overrides Sub GetData(parms As Object)
        GetData()
    End Sub

    ''' <summary>
    ''' Flips only top-level controls whose Enabled equals onhold. Holding disables every enabled
    ''' control; releasing enables every disabled one, including any that were disabled before the
    ''' hold. A control that throws is skipped, and releasing ends with SetFormMode.
    ''' </summary>
    Private Sub FormHolding(ByVal onhold As Boolean)
        For Each ctl As Control In Me.Controls
            If ctl.Enabled = onhold Then
                Try
                    ctl.Enabled = Not onhold
                Catch

                End Try
            End If
        Next
        If Not onhold Then SetFormMode()
    End Sub


    Public Overrides Property HatchColor() As System.Drawing.Color
        Get

        End Get
        Set(ByVal Value As System.Drawing.Color)

        End Set
    End Property

    Public Overrides Sub SetFormMode()

    End Sub

    Public Overrides Sub SetFormMode(mode As TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    ''' <summary>
    ''' Calls GetData and returns True in every case.
    ''' </summary>
    Public Overrides Function ValidateData() As Boolean
        GetData()
        Return True
    End Function

    Public Overrides Function ValidateData(data As Object) As Boolean
        Return ValidateData()
    End Function

    ''' <summary>
    ''' The same text goes to the status label and the window caption.
    ''' </summary>
    Public Overrides Sub DisplayInfo(str As String)
        lblStatus.Text = str
        Me.Text = str
    End Sub

#End Region

#Region " ** Control Handlers ** "

    Private Sub tsMain_MouseEnter(sender As Object, e As System.EventArgs)
        Try
            tsMain.Focus()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Each toolbar button and its matching menu item share one action, chosen by the item's Name.
    ''' A sender that is not a ToolStripItem, or a name not listed, does nothing.
    ''' </summary>
    Private Sub CentralClickHandler(sender As Object, e As System.EventArgs) Handles tsmSave.Click, tsmClose.Click, tsmClear.Click, tsmPrintForm.Click, _
        tsmSaveClose.Click, tsbSave.Click, tsbSaveClose.Click, tsbClose.Click, tsbClear.Click, tsbPrintForm.Click
        If sender Is Nothing Then Exit Sub
        Dim item As ToolStripItem = TryCast(sender, ToolStripItem)
        If item Is Nothing Then Exit Sub
        Select Case item.Name.ToString()

            Case "tsbSave", "tsmSave"
                SaveData()
            Case "tsbSaveClose", "tsmSaveClose"
                ' The flag is set before SaveData so FinishedUpdating knows to close once the
                ' update is reported.
                _SaveClose = True
                SaveData()
            Case "tsbClose", "tsmClose"
                CloseForm(Me)
            Case "tsbClear", "tsmClear"
                ClearForm()
            Case "tsbPrintForm", "tsmPrintForm"
                TELTANORFormPrinter.PrintForm(Me, True, True)
        End Select
    End Sub


    ''' <summary>
    ''' The menu name is built by replacing the first three characters of the button name, so
    ''' "tsbSave" gives "tsmSave". CType throws if the sender is not a ToolStripButton.
    ''' </summary>
    Private Sub CentralEnabledChangedHandler(sender As Object, e As System.EventArgs)
        If sender Is Nothing Then Exit Sub
        Dim tsbTemp As ToolStripButton = CType(sender, ToolStripButton)
        Dim tsmTemp As String = "tsm" & tsbTemp.Name.Substring(3)
    End Sub

    ''' <summary>
    ''' The caption is rebuilt with the user's district number on each resize and when the form is
    ''' first shown.
    ''' </summary>
    Private Sub frmPSCUPD_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo, "Maintain Report Sort Order")
    End Sub

    Private Sub frmPSCUPD_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo, "Maintain Report Sort Order")
    End Sub

    ''' <summary>
    ''' Stores the form settings that PerformStartupChores loads with LoadFormSettings.
    ''' </summary>
    Private Sub frmPSCUPD_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        TELTANORSystem.TELTANORNetBase.SaveCustomSettings.SaveFormSettings(Me, "")
    End Sub

    ''' <summary>
    ''' Any key press clears the status message.
    ''' </summary>
    Private Sub frmPSCUPD_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            DisplayStatus(Nothing)

        Catch ex As Exception

        End Try
    End Sub


    Private Sub FinishedUpdating()
        RemoveHandler _PSCUPD.NotifyRecordUpdated, AddressOf FinishedUpdating
        ' On the save-and-close path the form closes without FormHolding(False), so its controls
        ' stay disabled until it is gone.
        If _SaveClose Then
            CloseForm(Me)
            _SaveClose = False
        Else
            FormHolding(False)
            lblStatus.Text = "Record was successfully updated."
        End If
        _DirtyFields = False
    End Sub

    ''' <summary>
    ''' Compares the key's name string with "0" and "9" using VB string ordering, and suppresses the
    ''' key press when it sorts outside that range.
    ''' </summary>
    Private Sub Process_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData.ToString < "0" Or e.KeyData.ToString > "9" Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Process_LostFocus(sender As Object, e As System.EventArgs)
        Try
            Dim txtLost As TELTANORSystem.GUI.Controls.TELTANORTextBox = CType(sender, TELTANORSystem.GUI.Controls.TELTANORTextBox)
            ' Val takes the leading numeric part of the text, which is then padded to six digits:
            ' "42" becomes "000042" and "abc" becomes "000000". Any exception, such as a sender of
            ' another type, is ignored.
            txtLost.Text = String.Format("{0:000000}", Val(txtLost.Text))
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
