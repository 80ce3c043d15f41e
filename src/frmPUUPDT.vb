' A record-maintenance form that sends an edited record to a shared service object and reacts to
' its completion notices, with paired toolbar buttons and menu items for save, save-and-close,
' clear, print and close. The constructors set up icons, the status strip and the cleared form.
' Saving disables the form's top-level controls, fills the transfer record, subscribes to the
' service's update notice and calls Update over the shared socket proxy. FinishedUpdating
' unsubscribes and then either closes the form or re-enables it. Retrieval works the same way: set
' the district, subscribe, request, then copy the record on notice.
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.Databases
Imports TELTANORSystem.Databases.PERPAY
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase

Public Class frmPUUPDT
    Inherits VirtualDataForm

    ''' <summary>
    ''' _CurrentRec receives the record delivered in DataRcvd, while _XferRecord is the record
    ''' SaveData hands to the service.
    ''' </summary>
    Dim _CurrentRec As M_FIELD_DEF
    Dim _XferRecord As M_FIELD_DEF
    ''' <summary>
    ''' Reset to False after a retrieval completes and after an update completes.
    ''' </summary>
    Dim _DirtyFields As Boolean = False
    ''' <summary>
    ''' Set by the save-and-close click and read in FinishedUpdating, so the close decision survives
    ''' until the update notice arrives.
    ''' </summary>
    Dim _SaveClose As Boolean = False
    Private _caller As Object
    ''' <summary>
    ''' Created in PerformStartupChores; DisplayStatus relies on it, so status messages only work
    ''' after startup.
    ''' </summary>
    Dim _SSManager As TELTANORStatusStripManager

    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        MyBase.New(caller, referenceNode, reportReq)

        ' This call is required by the designer.
        InitializeComponent()
        ' Must follow InitializeComponent because the startup work sets properties on
        ' designer-created toolbar and menu items.
        PerformStartupChores()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal caller As Object, ByVal reportReq As Request)
        MyBase.New(caller, reportReq)

        ' This call is required by the designer.
        InitializeComponent()
        PerformStartupChores()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' All save and clear items first take EnableVal, then Save and Save-and-Close are forced off
    ''' without write access; for example EnableVal True on a read-only node leaves Clear on and
    ''' both save items off.
    ''' </summary>
    Private Sub SaveEnable(ByVal EnableVal As Boolean)


        tsbSave.Enabled = EnableVal
        tsbSaveClose.Enabled = EnableVal
        tsbClear.Enabled = EnableVal

        tsmSave.Enabled = EnableVal
        tsmSaveClose.Enabled = EnableVal
        tsmClear.Enabled = EnableVal

        ' Or evaluates both conditions, so CurrReferenceLinkNode is read even when global write
        ' access is already missing.
        If Not TELTANORGlobal.GlobalWriteAccess Or Not Me.CurrReferenceLinkNode.Writable Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False

            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False

        End If

    End Sub

    Private Sub PerformStartupChores()
        SetupToolbarAndMenus()


        ' The status strip is built before ClearForm runs, so anything the clear step reports has
        ' a manager to write to.
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, _
               TELTANOREnumerations.TELTANORStatusStripMode.Normal, TELTANOREnumerations.DATA_FORM_MODE.READY_FORM_MODE)

        PopulateLists()
        ClearForm()
    End Sub

    Private Sub PopulateLists()

    End Sub

    ''' <summary>
    ''' The status text is set before SaveData puts the form on hold, so the message stays up while
    ''' the update runs.
    ''' </summary>
    Private Sub SubmitJob(ByVal sender As Object, ByVal e As EventArgs)
        DisplayStatus("Submitting report. Please wait...")

        Me.SaveData()
    End Sub

    Private Sub LoadDataFields()

        With _CurrentRec

        End With

    End Sub

    Private Sub SetupToolbarAndMenus()

        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")

        tsbSave.ToolTipText = "Save [F9]"
        tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()


        tsbClose.ToolTipText = "Close [F12]"
        tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()

        tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]"
        tsbSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap()

        tsbPrintForm.ToolTipText = "Print this Form [F11]"
        tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap()

        tsbClear.ToolTipText = "Clear Fields [F4]"
        tsbClear.Image = TELTANORGlobal.GetTELTANORIcon("icoERASE24").ToBitmap()

        tsmSave.ToolTipText = "Save"
        tsmSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()

        tsmSaveClose.ToolTipText = "Save and Close"
        tsmSaveClose.Image = TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap()

        tsmPrintForm.ToolTipText = "Print this Form"
        tsmPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap()

        tsmClose.ToolTipText = "Close this Form"
        tsmClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()
    End Sub


    Private Sub PopXferRecord()

        With _XferRecord


        End With


    End Sub

    Public Property Caller() As Object
        Get
            Return _caller
        End Get
        Private Set(ByVal Value As Object)
            _caller = Value
        End Set
    End Property

    Public ReadOnly Property SSManager() As TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property

    ''' <summary>
    ''' Controls stay disabled from here until FinishedUpdating releases them.
    ''' </summary>
    Public Overrides Function SaveData() As Boolean

        FormHolding(True)

        PopXferRecord()

        ' The handler is attached before Update is called so a notice raised during the call is
        ' not lost; FinishedUpdating detaches it, keeping one subscription per save.
        AddHandler EntryPoint._PUUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating
        EntryPoint._PUUPDT.Update(EntryPoint._MySocketProxy, _XferRecord)

    End Function

    Public Overrides Sub ClearForm()

    End Sub

    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub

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

    Public Overrides Sub DisplayData(ByVal data As Object, ByVal mode As TELTANOREnumerations.DATA_FORM_MODE)


    End Sub

    Public Overrides Sub DisplayStatus(ByVal msg As String)

        SSManager.setStatusMessage(msg)

    End Sub

    ''' <summary>
    ''' Requests the record for the signed-in user's district through the shared service object.
    ''' </summary>
    Private Sub GetRecord()
        Dim SearchParms As PUUPDT.PUUPDTSearchParms

        ' The parameters are read, changed and written back as a whole so the district reaches the
        ' service even if the getter returns a copy.
        SearchParms = EntryPoint._PUUPDT.SearchParms
        SearchParms.District = TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo
        EntryPoint._PUUPDT.SearchParms = SearchParms

        AddHandler EntryPoint._PUUPDT.NotifyRecordRetrieved, AddressOf DataRcvd
        EntryPoint._PUUPDT.GetRecord(EntryPoint._MySocketProxy)

    End Sub


    Private Sub DataRcvd()


        ' Detaching first makes the handler one-shot, so a later retrieval notice does not run it
        ' twice.
        RemoveHandler EntryPoint._PUUPDT.NotifyRecordRetrieved, AddressOf DataRcvd

        ' If reading the requested record throws, _CurrentRec keeps its previous value and loading
        ' continues.
        Try
            _CurrentRec = EntryPoint._PUUPDT.Requested_PUUPDT
        Catch
        End Try
        LoadDataFields()

        ' Pending window messages are processed before the form is released from hold.
        Application.DoEvents()
        _DirtyFields = False
        FormHolding(False)

    End Sub

    Public Overrides Sub GetData(ByVal parms As Object)

        Me.GetData()
    End Sub

    ''' <summary>
    ''' Only top-level controls whose Enabled equals onhold are toggled: holding disables enabled
    ''' ones, releasing enables disabled ones. Releasing also calls SetFormMode.
    ''' </summary>
    Private Sub FormHolding(ByVal onhold As Boolean)
        Dim FormControl As Control


        For Each FormControl In Me.Controls

            If FormControl.Enabled = onhold Then
                Try
                    FormControl.Enabled = Not onhold
                Catch
                End Try

            End If


        Next

        If Not onhold Then
            Me.SetFormMode()
        End If


    End Sub

    Private Sub FinishedUpdating()


        RemoveHandler EntryPoint._PUUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating

        ' Save-and-close ends by closing and clearing the flag; a plain save re-enables the form
        ' and reports success in lblStatus.
        If _SaveClose Then
            Me.CloseForm(Me)
            _SaveClose = False
        Else

            FormHolding(False)
            lblStatus.Text = "Record was successfully updated."
        End If

        _DirtyFields = False

    End Sub
    Public Overrides Property HatchColor() As System.Drawing.Color
        Get

        End Get
        Set(ByVal Value As System.Drawing.Color)

        End Set
    End Property
    Public Overrides Sub SetFormMode()
    End Sub

    Public Overrides Sub SetFormMode(ByVal mode As TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    ''' <summary>
    ''' GetData is called for its side effect; the result is True whatever it does.
    ''' </summary>
    Public Overrides Function ValidateData() As Boolean

        GetData()

        Return True

    End Function

    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function

    ''' <summary>
    ''' The text goes to both the status label and the window title.
    ''' </summary>
    Public Overrides Sub DisplayInfo(ByVal str As String)
        lblStatus.Text = str
        Me.Text = str
    End Sub
    Private Sub tsMain_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.tsMain.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves every button and its menu twin by matching the item's Name text, so
    ''' renaming a designer item silently drops it from this dispatch.
    ''' </summary>
    Private Sub CentralClickHandler(ByVal sender As Object, ByVal e As EventArgs) Handles tsmSave.Click, tsmSaveClose.Click, tsmClear.Click, tsmClose.Click, tsmPrintForm.Click, tsbSave.Click, tsbSaveClose.Click, tsbClose.Click, tsbClear.Click, tsbPrintForm.Click

        If sender Is Nothing Then
            Return
        End If

        ' TryCast returns Nothing for senders that are not tool strip items, and those are
        ' ignored.
        Dim ctrlstrip = TryCast(sender, System.Windows.Forms.ToolStripItem)

        If ctrlstrip Is Nothing Then
            Return
        End If

        Select Case ctrlstrip.Name.ToString()

            Case "tsbSave", "tsmSave"
                Me.SaveData()

            Case "tsbSaveClose", "tsmSaveClose"
                _SaveClose = True
                Me.SaveData()

            Case "tsbClose", "tsmClose"
                Me.CloseForm(Me)
            Case "tsbClear", "tsmClear"
                Me.ClearForm()

            Case "tsbPrintForm", "tsmPrintForm"

                TELTANORFormPrinter.PrintForm(Me, True, True)
        End Select
    End Sub

    Private Sub CentralEnabledChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is Nothing Then
            Return
        End If
        ' DirectCast throws if the sender is not a ToolStripButton.
        Dim ctrlstrip = DirectCast(sender, ToolStripButton)
        ' The menu twin's name replaces the three-letter prefix, for example "tsbSave" becomes
        ' "tsmSave".
        Dim strParentName = String.Concat("tsm", ctrlstrip.Name.Substring(3))

    End Sub
    Private Sub frmPUUPDT_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


    End Sub
    Private Sub frmPUUPDT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Any key press clears the status strip message.
            DisplayStatus(Nothing)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Process_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' KeyData's name is compared as a string, so a key is kept only when its name sorts
        ' between "0" and "9".
        If e.KeyData.ToString < "0" Or e.KeyData.ToString > "9" Then
            e.SuppressKeyPress = True
        End If

    End Sub
    Private Sub Process_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtField As TELTANORTextBox
        Try
            txtField = DirectCast(sender, TELTANORTextBox)
            ' Val reads the leading number and the format pads it to six digits, for example "42"
            ' becomes "000042", "12.7" becomes "000013" and "abc" becomes "000000".
            txtField.Text = String.Format("{0:000000}", Val(txtField.Text))
        Catch ex As Exception

        End Try
    End Sub

End Class
