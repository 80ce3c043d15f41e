' Offers a dialog for picking one not-yet-used district from the PCUPDT records handed in by the
' caller. On load, each record whose DistUsed is false goes into a two-column table, which is
' sorted by description and bound to the combo box. OK writes the chosen district to the owning
' frmPCUPDT's DistrictToAdd, so the dialog must be shown with that form as owner. With no unused
' district, loading warns and closes the form.
Option Strict On
Option Explicit On

Imports TELTANORSystem.GUI
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.FunctionsAndProcedures

Public Class frmPCUPDTDist

    Private _CurrentRecords As PCUPDT = New PCUPDT
    Friend _DistrictDataSet As DataTable = New DataTable("District")
    ''' <summary>
    ''' Set once the columns exist, so a repeated load reuses them rather than adding duplicate
    ''' column names.
    ''' </summary>
    Friend _DistrictColumnsAdded As Boolean = False

    Public Sub New(ByVal CurrentRecords As PCUPDT)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _CurrentRecords = CurrentRecords

    End Sub

#Region "Button Click Event Handlers"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            Dim frmOwner As frmPCUPDT = CType(Me.Owner, frmPCUPDT)
            ' A failed owner cast or an empty selection throws here, is ignored, and the form
            ' still closes without setting DistrictToAdd.
            frmOwner.DistrictToAdd = Me.cboDistrict.SelectedValue.ToString
        Catch ex As Exception
        End Try

        Me.Close()

    End Sub

#End Region

    Private Sub frmPCUPDTDist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24")

        Dim DistrictRow As DataRow

        ' Capture Districts in a dataset
        _DistrictDataSet.Clear()
        If _DistrictColumnsAdded = False Then
            _DistrictDataSet.Columns.Add("Value", Type.GetType("System.String"))
            _DistrictDataSet.Columns.Add("Description", Type.GetType("System.String"))
            _DistrictColumnsAdded = True
        End If

        '******** DISTRICT *************
        Dim DistrictsToBeDisplayed As Boolean = False
        Try
            If Not IsNothing(Me._CurrentRecords.Records) Then
                For indx As Integer = 0 To UBound(Me._CurrentRecords.Records)
                    If Not Me._CurrentRecords.Records(indx).DistUsed Then
                        DistrictRow = Me._DistrictDataSet.NewRow
                        ' A record with District "12" and Name "North" gives value "12" and
                        ' caption "12 - North".
                        DistrictRow.Item("Value") = Me._CurrentRecords.Records(indx).District
                        DistrictRow.Item("Description") = Me._CurrentRecords.Records(indx).District & " - " & _
                                                          Me._CurrentRecords.Records(indx).Name
                        _DistrictDataSet.Rows.Add(DistrictRow)
                        DistrictsToBeDisplayed = True
                    End If

                Next indx
            End If
        Catch ex As Exception
        End Try

        ' Stays false when Records is Nothing or every record is already used.
        If Not DistrictsToBeDisplayed Then
            MessageBox.Show("There are no more valid districts that can be added.", "Add Dialog", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If


        Dim ColumnName As String = ""
        Dim Direction As String = ""
        Dim SortString As String = ""

        ColumnName = "Description"
        Direction = " ASC"

        SortString = "{0} {1}"
        Try
            ' This yields "Description  ASC". The bound combo box lists the table's default view,
            ' so it shows the entries in this order.
            _DistrictDataSet.DefaultView.Sort = String.Format(SortString, ColumnName, Direction)
        Catch ex As Exception
        End Try

        cboDistrict.DataSource = _DistrictDataSet
        cboDistrict.DisplayMember = "Description" 'Caption for the user
        cboDistrict.ValueMember = "Value"

    End Sub

End Class
