' Maintains program option records, each made of a 2-character part and a 6-character part with 50
' characters of parameter text. At startup the form asks _OPUPDT for every record and caches them
' in a Hashtable keyed by the 8-character combined key; that cache fills the combo box and
' supplies the parameter text whenever a key is typed or picked. Save and delete build their
' request from the controls and send it through _OPUPDT. Completion handlers then patch the cache,
' rebuild the combo list and release the form. Each remote call attaches its completion handler
' before the request and detaches it afterwards, and FormHolding disables the controls while the
' call is outstanding.
Imports TELTANORSystem
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.Databases.PERPAY


Public Class frmOPUPDT
    Inherits VirtualDataForm


#Region " My Module Level Variables "

    ''' <summary>
    ''' Record from the last single-record retrieval in DataRcvd; LoadDataFields copies its ParmData
    ''' into the text box.
    ''' </summary>
    Private _CurrentRec As PROG_OPTION
    ''' <summary>
    ''' Outgoing record built by PopXferRecord from the controls; FinishedUpdating reads it back
    ''' afterwards to patch the cache and the controls.
    ''' </summary>
    Private _XferRecord As New PROG_OPTION
    ''' <summary>
    ''' Cache of key to parameter text, keyed by the 8-character form of the combo text. It is
    ''' filled once by ProgOptsRcvd, then patched by FinishedUpdating and FinishedDeleting, and
    ''' every rebuild of the combo list reads from it.
    ''' </summary>
    Private _ProgOptsHash As Hashtable
    ''' <summary>
    ''' Set to "ADD" or "UPDATE" by SaveData before the request; FinishedUpdating uses it to pick
    ''' Hashtable.Add or indexer assignment and the status wording.
    ''' </summary>
    Private _CallType As String
    'This flag field lets us know that we need to perform any updates before selecting a new record
    Private _DirtyFields As Boolean = False
    'This flag field lets us know that we are to save and close the form
    Private _SaveClose As Boolean = False
    Private _caller As Object
    Private _SSManager As TELTANORNetBase.TELTANORStatusStripManager
    ''' <summary>
    ''' Key captured when the delete is sent, so FinishedDeleting removes that key even if the combo
    ''' text has changed since.
    ''' </summary>
    Private _DeleteKey As String

#End Region

#Region " Constructor routines "

    ''' <summary>
    ''' Both constructors run InitializeComponent before PerformStartupChores, because the startup
    ''' work sets icons and clears controls that the designer creates.
    ''' </summary>
    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        MyBase.New(caller, referenceNode, reportReq)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PerformStartupChores()
    End Sub

    Public Sub New(ByVal caller As Object, ByVal reportReq As Request)
        MyBase.New(caller, reportReq)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PerformStartupChores()
    End Sub

#End Region

#Region " Private routines "

    ''' <summary>
    ''' EnableVal sets all save, clear and delete items first. Missing global write access or a
    ''' read-only link node then forces save and delete off, while Clear keeps EnableVal. Because Or
    ''' evaluates both sides, CurrReferenceLinkNode is read even when global access is already
    ''' False.
    ''' </summary>
    Private Sub SaveEnable(ByVal EnableVal As Boolean)
        tsbSave.Enabled = EnableVal
        tsbSaveClose.Enabled = EnableVal
        tsbClear.Enabled = EnableVal
        tsbDelete.Enabled = EnableVal
        tsmDelete.Enabled = EnableVal
        tsmSave.Enabled = EnableVal
        tsmSaveClose.Enabled = EnableVal
        tsmClear.Enabled = EnableVal
        If TELTANORGlobal.GlobalWriteAccess = False Or Me.CurrReferenceLinkNode.Writable = False Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsbDelete.Enabled = False
            tsmDelete.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Blank text disables saving. Any other text is padded to the 8-character key and looked up in
    ''' the cache. A missing key returns Nothing, so ToString throws and the catch clears the
    ''' parameter text, yet saving stays enabled so a new key can be added.
    ''' </summary>
    Private Sub CheckProgName()
        If Trim(cboProgName.Text) <> "" Then
            Try
                qtxtParmData.Text = _ProgOptsHash(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True)).ToString
                Call SaveEnable(True)
            Catch
                qtxtParmData.Text = ""
                Call SaveEnable(True)
            End Try
        Else
            Call SaveEnable(False)
            qtxtParmData.Text = ""
        End If
    End Sub
    Private Sub PerformStartupChores()
        'Call the routine to set the toolbar and menus
        SetupToolbarAndMenus()

        'Set up the status strip
        _SSManager = New TELTANORNetBase.TELTANORStatusStripManager(Me)
        ' The status strip manager must exist before DisplayStatus is used, since DisplayStatus
        ' goes through SSManager.
        _SSManager.SetUpStatusStrips(True, True, True, False, False, False, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.Indeterminate, TELTANOREnumerations.DATA_FORM_MODE.View_Mode)

        'Clear the controls
        Call LoadProgOpts()
        ClearForm()

        'Call the routine to set the form's position
        TELTANORNetBase.SaveCustomSettings.LoadFormSettings(Me, 654, 372, "")
    End Sub
    Private Sub LoadProgOpts()
        ' The handler is attached before the request so that a completion raised during
        ' GetAllRecords is not missed; ProgOptsRcvd detaches it.
        AddHandler _OPUPDT.NotifyGetAllRecordsDone, AddressOf ProgOptsRcvd
        _OPUPDT.GetAllRecords(_MySocketProxy)
    End Sub
    Private Sub ProgOptsRcvd()
        RemoveHandler _OPUPDT.NotifyGetAllRecordsDone, AddressOf ProgOptsRcvd
        Dim valEnum As Collections.IEnumerator

        ' If AllRecordsHash throws, the error is swallowed and the previous cache is kept.
        Try
            _ProgOptsHash = _OPUPDT.AllRecordsHash
        Catch
        End Try

        Application.DoEvents()
        cboProgName.Clear()
        'load the combo box for the caller
        valEnum = _ProgOptsHash.Keys.GetEnumerator()
        While valEnum.MoveNext()
            Dim item As String = valEnum.Current
            cboProgName.Items.Add(item.ToString())
        End While
        ' Setting Sorted after the items are added makes the combo sort the whole list at once.
        cboProgName.Sorted = True
        'Set the dirty fields flag to false to avoid any record update saving
        _DirtyFields = False
        ' Releases the form, which also calls SetFormMode.
        Call FormHolding(False)
    End Sub
    Private Sub SubmitJob(ByVal sender As Object, ByVal e As EventArgs)
        Call DisplayStatus("Submitting report. Please wait...")
        Call SaveData()
    End Sub
   
    ''' <summary>
    ''' The With block is empty; only ParmData is shown.
    ''' </summary>
    Private Sub LoadDataFields()
        With _CurrentRec
        End With

        qtxtParmData.Text = _CurrentRec.ParmData.ToString
    End Sub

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

        tsbClear.ToolTipText = "Clear Fields [F4]"
        tsbClear.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoERASE24").ToBitmap

        tsmSave.ToolTipText = "Save"
        tsmSave.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap

        tsmSaveClose.ToolTipText = "Save and Close"
        tsmSaveClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap

        tsmPrintForm.ToolTipText = "Print this Form"
        tsmPrintForm.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap

        tsmClose.ToolTipText = "Close this Form"
        tsmClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap

        tsbDelete.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap
        tsbDelete.ToolTipText = "Delete [Ctrl + F8]"

        tsmDelete.ToolTipText = "Delete [Ctrl + F8]"
    End Sub

    ''' <summary>
    ''' Splits the padded key into its fixed fields: for a combo text of "AB123456", DiNo becomes
    ''' "AB" and ProgName "123456". ParmData is padded to 50 characters.
    ''' </summary>
    Private Sub PopXferRecord()
        With _XferRecord
            .DiNo = Strings.Left(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 2)
            .ProgName = Mid(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 3, 6)
            .ParmData = TELTANORNetBase.CoreRoutines.GetFixedLengthString(qtxtParmData.Text, 50, " ", True)
        End With
    End Sub
#End Region

#Region " Standard Data form functions "

    Public Property Caller() As Object
        Get
            Return _caller
        End Get
        Private Set(ByVal value As Object)
            _caller = value
        End Set
    End Property

    Public ReadOnly Property SSManager() As TELTANORNetBase.TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property

    ''' <summary>
    ''' The call type is decided before the request by testing the padded key against the cache, so
    ''' a key picked from the list updates and a newly typed key adds.
    ''' </summary>
    Public Overrides Function SaveData() As Boolean
        'Put the data fields in the tableobject

        Call Me.FormHolding(True)
        ' PopXferRecord fills _XferRecord from the current controls; FinishedUpdating relies on
        ' that snapshot.
        Call PopXferRecord()

        If _ProgOptsHash.ContainsKey(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True)) Then
            _CallType = "UPDATE"
        Else
            _CallType = "ADD"
        End If

        AddHandler _OPUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating
        _OPUPDT.Update(_MySocketProxy, _XferRecord)
        ' A refused update raises no event: the handler is still attached and the form still held.
        RemoveHandler _OPUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating
        ' The save-and-close request from CentralClickHandler lasts only for this one call.
        _SaveClose = False
        Call FormHolding(False)

    End Function

    Public Overrides Sub ClearForm()
        Try
            ' A missing control must not stop the form from clearing, so the exception is
            ' swallowed.
            qtxtParmData.Clear()
            cboProgName.Text = ""
        Catch ex As Exception
            'We don't care if the controls don't exist
        End Try
    End Sub

    Public Overrides Sub CloseForm()
        Me.Close()
    End Sub

    Public Overrides Sub CloseForm(ByVal caller As Object)
        Me.Close()
    End Sub

    Public Overrides Function DeleteData() As Boolean
        Call Me.FormHolding(True)

        ' The padded combo key is stored for FinishedDeleting to remove from the cache.
        _DeleteKey = TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True)

        Dim parms As OPUPDT.OPUPDTSearchParms = _OPUPDT.SearchParms
        ' The search parameters hold the same 2 and 6 character split as PopXferRecord, and are
        ' written back because SearchParms is read as a copy and then assigned.
        parms.District = Strings.Left(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 2)
        parms.ProgOption = Mid(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 3, 6)
        _OPUPDT.SearchParms = parms

        AddHandler _OPUPDT.NotifyRecordDeleted, AddressOf FinishedDeleting
        _OPUPDT.Delete(_MySocketProxy, _XferRecord)
        RemoveHandler _OPUPDT.NotifyRecordDeleted, AddressOf FinishedDeleting
        Call FormHolding(False)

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
    ''' SSManager is Nothing until PerformStartupChores has run.
    ''' </summary>
    Public Overrides Sub DisplayStatus(ByVal msg As String)
        SSManager.setStatusMessage(msg)
    End Sub

    ''' <summary>
    ''' Uses the same key split as DeleteData; DataRcvd detaches the handler and releases the form.
    ''' </summary>
    Private Sub GetRecord()
        Dim parms As OPUPDT.OPUPDTSearchParms = _OPUPDT.SearchParms
        parms.District = Strings.Left(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 2)
        parms.ProgOption = Mid(TELTANORNetBase.CoreRoutines.GetFixedLengthString(cboProgName.Text, 8, " ", True), 3, 6)
        _OPUPDT.SearchParms = parms

        AddHandler _OPUPDT.NotifyRetrievalDone, AddressOf DataRcvd
        _OPUPDT.GetRecords(_MySocketProxy)

    End Sub
    Private Sub DataRcvd()

        RemoveHandler _OPUPDT.NotifyRetrievalDone, AddressOf DataRcvd

        Try
            ' If Requested_OPUPDT throws, _CurrentRec keeps its previous value and LoadDataFields
            ' shows that.
            _CurrentRec = _OPUPDT.Requested_OPUPDT
            
        Catch
        End Try
        Call LoadDataFields()
        Application.DoEvents()

        'Set the dirty fields flag to false to avoid any record update saving
        _DirtyFields = False
        Call FormHolding(False)

    End Sub
    ''' <summary>
    ''' The parms argument is ignored and the parameterless GetData is called.
    ''' </summary>
    Public Overrides Sub GetData(ByVal parms As Object)
        Call GetData()
    End Sub
    ''' <summary>
    ''' Only top-level controls whose Enabled equals onhold are toggled; controls inside containers
    ''' follow their parent. Releasing the hold re-enables every disabled top-level control,
    ''' including any that were disabled before the hold began.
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

        ' SetFormMode runs only on release, after the controls are enabled again.
        If onhold = False Then
            Call SetFormMode()
        End If

    End Sub
    Private Sub FinishedUpdating()
        RemoveHandler _OPUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating
        If _CallType = "ADD" Then
            With _XferRecord
                ' Hashtable.Add throws on an existing key. The key DiNo & ProgName equals the
                ' 8-character key tested in SaveData when both parts keep their 2 and 6
                ' characters.
                _ProgOptsHash.Add(.DiNo & .ProgName, .ParmData)
            End With
        Else
            With _XferRecord
                _ProgOptsHash(.DiNo & .ProgName) = .ParmData
            End With

        End If

        cboProgName.Clear()
        'load the combo box
        Dim vEnum As Collections.IEnumerator = _ProgOptsHash.Keys.GetEnumerator()

        While vEnum.MoveNext()
            Dim item As String = vEnum.Current
            cboProgName.Items.Add(item.ToString())
        End While
        cboProgName.Sorted = True

        With _XferRecord
            ' Setting the text raises TextChanged, so CheckProgName reloads the parameter text
            ' from the patched cache before the saved value is written again.
            cboProgName.Text = .DiNo & .ProgName
            qtxtParmData.Text = .ParmData
        End With

        ' With save-and-close the form closes without releasing the hold; otherwise controls are
        ' re-enabled and the label reports add or update.
        If _SaveClose = True Then
            Call CloseForm(Me)
            _SaveClose = False
        Else
            Call FormHolding(False)
            If _CallType = "ADD" Then
                lblStatus.Text = "Program Option was successfully added."
            Else
                lblStatus.Text = "Program Option was successfully updated."
            End If
        End If
        'Set the dirty fields flag to false to avoid any record update saving
        _DirtyFields = False
    End Sub
    Private Sub FinishedDeleting()
        RemoveHandler _OPUPDT.NotifyRecordDeleted, AddressOf FinishedDeleting
       
        Try
            ' Hashtable.Remove does nothing for a missing key, and any other error is swallowed.
            _ProgOptsHash.Remove(_DeleteKey)
        Catch ex As Exception
            'may already be gone
        End Try

        cboProgName.Clear()
        'load the combo box for the caller
        Dim valEnum As Collections.IEnumerator = _ProgOptsHash.Keys.GetEnumerator()
        While valEnum.MoveNext()
            Dim item As String = valEnum.Current
            cboProgName.Items.Add(item.ToString())
        End While
        cboProgName.Sorted = True

        ' Clearing the combo text raises TextChanged, so CheckProgName disables saving until a key
        ' is entered again.
        cboProgName.Text = ""
        qtxtParmData.Text = ""
        Call FormHolding(False)
        lblStatus.Text = "Program Option was successfully deleted."
        'Set the dirty fields flag to false to avoid any record update saving
        _DirtyFields = False
    End Sub

    Public Overrides Property HatchColor() As System.Drawing.Color
        Get

        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property

    Public Overrides Sub SetFormMode()

    End Sub

    Public Overrides Sub SetFormMode(ByVal mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    End Sub

    ''' <summary>
    ''' Calls GetData and always reports the data as valid.
    ''' </summary>
    Public Overrides Function ValidateData() As Boolean
        GetData()
        Return True
    End Function

    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function
#End Region

#Region " Nonstandard Data form functions "


    ''' <summary>
    ''' Shows the text both in the status label and in the form title.
    ''' </summary>
    Public Overrides Sub DisplayInfo(ByVal str As String)
        lblStatus.Text = str
        Me.Text = str
    End Sub

#End Region

#Region " Handlers "
    Private Sub tsMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            tsMain.Focus()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Toolbar buttons and their menu twins share one handler, which dispatches on the item Name.
    ''' The items listed in Handles, and their names, must match the Case labels.
    ''' </summary>
    Private Sub CentralClickHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSaveClose.Click, tsmSaveClose.Click, tsbSave.Click, tsmSave.Click, tsbClose.Click, tsmClose.Click, tsbClear.Click, tsmClear.Click, tsmDelete.Click, tsbDelete.Click, tsbPrintForm.Click, tsmPrintForm.Click
        If Not sender Is Nothing Then
            Dim tbMi As ToolStripItem
            Dim QID As String

            tbMi = TryCast(sender, ToolStripItem)
            If tbMi IsNot Nothing Then
                QID = tbMi.Name.ToString()
                Select Case QID
                    Case "tsbSave", "tsmSave"
                        Call SaveData()
                    Case "tsbSaveClose", "tsmSaveClose"
                        ' The flag is set before SaveData so that a completion raised inside
                        ' SaveData closes the form.
                        _SaveClose = True
                        Call SaveData()
                    Case "tsbClose", "tsmClose"
                        Call CloseForm(Me)
                    Case "tsbClear", "tsmClear"
                        Call ClearForm()
                    Case "tsmDelete", "tsbDelete"
                        ' The delete runs only when the user answers OK; the message names the key
                        ' shown in the combo.
                        If MsgBox("You are about to delete the following Program Option : " & cboProgName.Text & Chr(13) + Chr(10) & "This operation can not be undone.", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, TELTANORGlobal.ApplicationFriendlyName & " - PROG-OPTION Delete") = MsgBoxResult.Ok Then
                            DeleteData()
                        End If
                    Case "tsbPrintForm", "tsmPrintForm"
                        TELTANORFormPrinter.PrintForm(Me, True, True)
                End Select
            End If
        End If
    End Sub
    Private Sub CentralEnabledChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            Dim tbb As ToolStripButton
            tbb = CType(sender, ToolStripButton)
            Dim QID As String = "tsm" & tbb.Name.Substring(3)

        End If
    End Sub

    Private Sub cboProgName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProgName.SelectedIndexChanged
        CheckProgName()
    End Sub

    Private Sub cboProgName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProgName.TextChanged
        CheckProgName()
    End Sub

    Private Sub frmOPUPDT_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Call the routine to set the form's position
        TELTANORNetBase.SaveCustomSettings.SaveFormSettings(Me, "")
    End Sub

    Private Sub frmOPUPDT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Passes Nothing to the status strip on every key press, and any exception from the
            ' status code is ignored.
            DisplayStatus(Nothing)

        Catch ex As Exception
            'We dont care if there is a problem with the standard functions
        End Try
    End Sub
    Private Sub Process_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The key is compared by its name as text, not by its numeric code, so only key names that
        ' sort between "0" and "9" get through.
        If e.KeyData.ToString < "0" Or e.KeyData.ToString > "9" Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Process_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
           
            Dim ctl As TELTANORSystem.GUI.Controls.TELTANORTextBox = CType(sender, TELTANORSystem.GUI.Controls.TELTANORTextBox)
            ' Val reads the leading number and the format zero-pads it to six digits: "42" becomes
            ' "000042" and non-numeric text becomes "000000". Any cast or format error is
            ' swallowed.
            ctl.Text = String.Format("{0:000000}", Val(ctl.Text))
        Catch ex As Exception
            'We don't care about an invalid control
        End Try

    End Sub

    ''' <summary>
    ''' The caption is rebuilt on every resize and again when the form is first shown.
    ''' </summary>
    Private Sub frmOPUPDT_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        'Update the caption of the form
        Call UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo(), "Maintain PROG-OPTION")
    End Sub
    Private Sub frmOPUPDT_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        'Update the caption of the form
        Call UpdateFormCaption(Me, TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo(), "Maintain PROG-OPTION")
    End Sub
#End Region


End Class
