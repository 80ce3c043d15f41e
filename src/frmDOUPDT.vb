Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations
Imports TELTANORSystem.Databases.PERPAY
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.TELTANORNetBase


Public Class frmDOUPDT

    Private _CurrentRec As M_FIELD_DEF
    Private _XferRecord As M_FIELD_DEF
    Private _DirtyFields As Boolean = False
    Dim _SaveClose As Boolean = False
    Private _caller As Object
    Private _SSManager As TELTANORStatusStripManager

#Region "New Constructors"


    Public Sub New(ByVal caller As Object, ByVal referenceNode As LinkNode, ByVal reportReq As Request)
        ' Startup chores run after InitializeComponent because they use the designer's controls.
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

#Region "Form Initialization"


    ''' <summary>
    ''' Set the Save, Save and Close, and Clear enable states
    ''' </summary>
    ''' <param name="EnableVal">Logical value to interplay with the current state</param>
    ''' <remarks></remarks>
    Private Sub SaveEnable(ByVal EnableVal As Boolean)
        tsbSave.Enabled = EnableVal
        tsbSaveClose.Enabled = EnableVal
        tsbClear.Enabled = EnableVal
        ' Standard Menu Options
        tsmSave.Enabled = EnableVal
        tsmSaveClose.Enabled = EnableVal
        tsmClear.Enabled = EnableVal

        ' Save is allowed only when both global write access and the node are writable. Clear is
        ' left to EnableVal, and Or evaluates both sides.
        If Not GlobalWriteAccess Or Not CurrReferenceLinkNode.Writable Then
            tsbSave.Enabled = False
            tsbSaveClose.Enabled = False
            tsmSave.Enabled = False
            tsmSaveClose.Enabled = False
        End If

    End Sub

    Private Sub PerformStartupChores()
        SetupToolbarAndMenus()
        ' The status manager must exist before anything calls DisplayStatus, which dereferences
        ' SSManager.
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True,
                                   False, False, False,
                                   True, True, True,
                                   TELTANORStatusStripMode.AllOff,
                                   DATA_FORM_MODE.ReadOnlyMode)

        PopulateLists()

        ' ClearForm runs last, after the lists are populated.
        ClearForm()

    End Sub

#End Region

#Region "Class-wide Variables"


    Private Sub PopulateLists()


    End Sub


    ''' <summary>
    ''' Submit the report for processing etc.
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <param name="e">Event parameters</param>
    ''' <remarks></remarks>
    Private Sub SubmitJob(sender As Object, e As EventArgs)

        ' Set the Status label
        DisplayStatus("Submitting report. Please wait...")

        SaveData()

    End Sub

#End Region


#Region "General Form Population"

    ''' <summary>
    ''' Loads all of the field into the form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDataFields()


        With _CurrentRec

        End With 'end with currentrec


    End Sub


#End Region

#Region "Form toolbar and menu item Setup"

    ''' <summary>
    ''' Attaches icons to form  
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupToolbarAndMenus()


        ' Set the Icon for the form 
        Me.Icon = GetTELTANORIcon("icoYELLOWGEAR24")

        ' Tool Strip Items:		tsbSave, tsbSaveClose, tsbClose, tsbPrintForm, tsbClear
        tsbSave.ToolTipText = "Save [F9]"
        ' Each icon key is used for both the toolbar button and its matching menu item.
        tsbSave.Image = GetTELTANORIcon("icoDISJ24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]"
        tsbClose.Image = GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbSaveClose.ToolTipText = "Save and Close [Ctrl + F9]"
        tsbSaveClose.Image = GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsbPrintForm.ToolTipText = "Print this Form [F11]"
        tsbPrintForm.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsbClear.ToolTipText = "Clear Fields [F4]"
        tsbClear.Image = GetTELTANORIcon("icoERASE24").ToBitmap

        '  Menu Items ToolStripMenuItems:	     tsmSave, tsmSaveClose, tsmPrintForm, tsmClose
        tsmSave.ToolTipText = "Save"
        tsmSave.Image = GetTELTANORIcon("icoDISJ24").ToBitmap
        tsmSaveClose.ToolTipText = "Save and Close"
        tsmSaveClose.Image = GetTELTANORIcon("icoFOLDERANDDISK24").ToBitmap
        tsmPrintForm.ToolTipText = "Print this Form"
        tsmPrintForm.Image = GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsmClose.ToolTipText = "Close this Form"
        tsmClose.Image = GetTELTANORIcon("icoEXITS24").ToBitmap

    End Sub


#End Region

#Region "Populate Fields"

    ''' <summary>
    ''' Populates the fields within the xfer record.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopXferRecord()


        With _XferRecord

        End With


    End Sub

#End Region

#Region "Overrides"


    Public Property Caller As Object
        Get
            Return _caller
        End Get
        Private Set(ByVal value As Object)
            _caller = value
        End Set
    End Property


    Public ReadOnly Property SSManager As TELTANORStatusStripManager
        Get
            Return _SSManager
        End Get
    End Property


    Public Overrides Function SaveData() As Boolean

        ' The controls stay disabled until FinishedUpdating releases them, and that happens only
        ' through the NotifyRecordUpdated callback.
        FormHolding(True)

        ' First transfer data from screen to record
        PopXferRecord()

        'Initiate update
        AddHandler EntryPoint._DOUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating
        ' The handler is attached before Update so a notification raised during the call is still
        ' caught. FinishedUpdating detaches it again, so each Update is expected to notify exactly
        ' once.
        EntryPoint._DOUPDT.Update(EntryPoint._MySocketProxy, _XferRecord)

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

    Public Overrides Sub DisplayData(ByVal data As Object, ByVal mode As DATA_FORM_MODE)
    End Sub

    Public Overrides Sub DisplayStatus(ByVal msg As String)

        SSManager.setStatusMessage(msg)

    End Sub

    ''' <summary>
    ''' Gets record from database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetRecord()


        Dim l_searchParm As DOUPDT.DOUPDTSearchParms = EntryPoint._DOUPDT.SearchParms
        l_searchParm.District = TELTANORClass.UserDiNo
        ' The modified parameters are written back before GetRecord so the request uses the user's
        ' district.
        EntryPoint._DOUPDT.SearchParms = l_searchParm

        'Initiate get with notification event
        AddHandler EntryPoint._DOUPDT.NotifyRecordRetrieved, AddressOf DataRcvd
        ' DataRcvd detaches itself first, so each GetRecord produces a single load.
        EntryPoint._DOUPDT.GetRecord(EntryPoint._MySocketProxy)

    End Sub

    Private Sub DataRcvd()


        'Remove handler
        RemoveHandler EntryPoint._DOUPDT.NotifyRecordRetrieved, AddressOf DataRcvd


        'Assign to current record
        Try
            ' If reading the record fails, _CurrentRec keeps its previous value and the form is
            ' still loaded and released below.
            _CurrentRec = EntryPoint._DOUPDT.Requested_DOUPDT

        Catch

        End Try

        'Load the retrieved record into the form
        LoadDataFields()

        ' Pending UI messages are processed before the dirty flag is reset and the form is
        ' re-enabled.
        Windows.Forms.Application.DoEvents()

        'Turn off dirty flag
        _DirtyFields = False

        'enable changes and validation
        FormHolding(False)


    End Sub

    Public Overrides Sub GetData(ByVal parms As Object)

        GetData()

    End Sub

    Private Sub FormHolding(ByVal onhold As Boolean)

        'Pass through each control and disable each if on hold and enable if not
        For Each ctrl As Control In Me.Controls
            'Only switch controls that are not yet in the requested state
            If ctrl.Enabled = onhold Then
                Try
                    ' A control that refuses the change is skipped so the remaining controls are
                    ' still switched.
                    ctrl.Enabled = Not onhold
                Catch

                End Try
            End If
        Next

        'If not holding, reset the form mode
        If Not onhold Then SetFormMode()

    End Sub

    Private Sub FinishedUpdating()


        'Remove notification
        RemoveHandler EntryPoint._DOUPDT.NotifyRecordUpdated, AddressOf FinishedUpdating

        ' Save and Close ends here by closing the form instead of re-enabling it. The flag is
        ' cleared afterwards so a later plain save does not close.
        If _SaveClose Then
            CloseForm(Me)
            _SaveClose = False
        Else

            FormHolding(False)
            lblStatus.Text = "Record was successfully updated."
        End If

        _DirtyFields = False

    End Sub

    Public Overrides Property HatchColor As System.Drawing.Color
        Get

        End Get
        Set(value As System.Drawing.Color)

        End Set

    End Property


    Public Overrides Sub SetFormMode()

    End Sub

    Public Overrides Sub SetFormMode(ByVal mode As DATA_FORM_MODE)

    End Sub

    Public Overrides Function ValidateData() As Boolean
        GetData()
        Return True
    End Function

    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Return ValidateData()
    End Function

    Public Overrides Sub DisplayInfo(ByVal str As String)

        ' The message is shown in both the status label and the window title.
        lblStatus.Text = str
        Me.Text = str

    End Sub


#End Region
#Region "Form Main Menu and Toolbar Handlers"


    ''' <summary>
    ''' Handles the activation of the tool strip for positioning situations
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <remarks></remarks>
    Private Sub tsMain_MouseEnter(sender As Object, e As EventArgs)
        Try
            tsMain.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the I/O event for the toolbar and menu events on the toolbar.
    ''' </summary>
    ''' <param name="sender">The icon on the toobar or menu item.</param>
    ''' <remarks></remarks>
    Private Sub CentralClickHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSave.Click, tsmSaveClose.Click, tsmClear.Click, tsmClose.Click, tsmPrintForm.Click, tsbSave.Click, tsbSaveClose.Click, tsbClose.Click, tsbClear.Click, tsbPrintForm.Click
        If sender IsNot Nothing Then
            Dim asToolStripItem As ToolStripItem = TryCast(sender, ToolStripItem)
            If asToolStripItem IsNot Nothing Then
                ' Menu items and toolbar buttons are matched by their Name, so renaming one in the
                ' designer silently drops its action.
                Select Case asToolStripItem.Name.ToString
                    Case "tsbSave", "tsmSave"
                        SaveData()
                    Case "tsbSaveClose", "tsmSaveClose"
                        ' The flag must be set before SaveData, because FinishedUpdating reads it
                        ' when the update completes.
                        _SaveClose = True
                        SaveData()
                    Case "tsbClose", "tsmClose"
                        CloseForm(Me)
                    Case "tsbClear", "tsmClear"
                        ClearForm()
                    Case "tsbPrintForm", "tsmPrintForm"
                        TELTANORFormPrinter.PrintForm(Me, True, True)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the Enabled changed and the associated menu options status.
    ''' </summary>
    ''' <param name="sender">The icon on the toobar or menu item.</param>
    ''' <remarks></remarks>
    Private Sub CentralEnabledChangedHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender IsNot Nothing Then
            ' CType throws for any sender that is not a ToolStripButton.
            Dim asToolStripBtnItem As ToolStripButton = CType(sender, ToolStripButton)
            ' The three-letter prefix is swapped, so "tsbSave" maps to "tsmSave".
            Dim mmitem As String = "tsm" & asToolStripBtnItem.Name.Substring(3)
        End If
    End Sub

#End Region

#Region "Form Child Controls Handlers"


    ''' <summary>
    ''' Handles the closing of Main Form 
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <param name="e">Event parameters</param>
    ''' <remarks></remarks>
    Private Sub frmDOUPDT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


    End Sub

    ''' <summary>
    ''' Handles the form key press.  This clears the status message
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <param name="e">Event parameters</param>
    ''' <remarks></remarks>
    Private Sub frmDOUPDT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Passing Nothing clears the status message on any key press.
            DisplayStatus(Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles the keyup events; validates the keypress is only numerals
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <param name="e">Event parameters</param>
    ''' <remarks></remarks>
    Private Sub Process_KeyUp(sender As Object, e As KeyEventArgs)

        ''Cancel keypress if > 9 or < 0
        If e.KeyData.ToString < "0" Or e.KeyData.ToString > "9" Then e.SuppressKeyPress = True


    End Sub

    ''' <summary>
    ''' Handles the Lost Focus event; formats the text as six digits.
    ''' </summary>
    ''' <param name="sender">Object that raised the event.</param>
    ''' <param name="e">Event parameters</param>
    ''' <remarks></remarks>
    Private Sub Process_LostFocus(sender As Object, e As EventArgs)

        Try
            Dim qtb As TELTANORTextBox
            qtb = DirectCast(sender, TELTANORTextBox)
            ' Val reads leading digits and stops at the first other character, and the "000000"
            ' format pads to at least six digits. For example "42" gives "000042", "12a" gives
            ' "000012", "12.6" rounds to "000013", empty text gives "000000", and "1234567" stays
            ' seven digits.
            qtb.Text = String.Format("{0:000000}", Val(qtb.Text))
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
