' Wraps a table of district rows and answers lookups against it. The rows have No, Access and
' DataObject columns, where DataObject holds a DISTRICT. The indexer and HasDistrictAccess turn
' the district number into two digits and filter the table on No. DistrictDropdown builds a
' separate No/Display table for binding, optionally keeping only rows whose Access is "Y". All of
' them read the table assigned through DistrictDataTable, whose getter hands out a copy while its
' setter keeps the caller's own instance.
Imports QSSNETShared
Imports System.Data
Imports System.Data.SqlClient
Imports QSSNETControls
Imports QSSNETBase
Imports TELTANORSystem.Databases.PERPAY
Public Class DistrictRecords
    Private _DistrictsDataTable As DataTable
    Public Sub New()
        ' The table starts with no columns, so the No filters fail until a populated table is
        ' assigned; HasDistrictAccess turns that failure into False.
        _DistrictsDataTable = New DataTable("DistrictsDataSet")
    End Sub

    Public Property DistrictDataTable() As DataTable
        Get
            Return _DistrictsDataTable.Copy
        End Get
        Set(ByVal value As DataTable)
            _DistrictsDataTable = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal District As String) As String
        Get
            ' CInt throws on non-numeric input; a value such as "7" becomes "07" so it matches the
            ' stored two-digit No.
            Dim mint As Integer = CInt(District)
            Return DistrictDisplayName(CStr(mint).PadLeft(2, "0"c))
        End Get
    End Property

    Public ReadOnly Property HasDistrictAccess(ByVal District As String) As Boolean
        Get
            Try
                Dim mint As Integer = CInt(District)
                ' Parsing then padding makes " 3" and "3" both become "03", giving the filter No=
                ' '03'.
                Dim mResult As String = (CStr(mint)).PadLeft(2, "0"c)
                Dim mFilter As String = "No= '" & mResult & "'"
                Dim mDataView As New DataView(_DistrictsDataTable, mFilter, "No", DataViewRowState.CurrentRows)
                ' Only the first matching row decides the result. An Access of "Y" gives True;
                ' anything else gives False, including a missing or null Access value whose read
                ' fails. Having no matching row also gives False.
                For Each mDataRecord As DataRowView In mDataView
                    Dim mAccess As Boolean = False
                    Try
                        If CStr(mDataRecord("Access")) = "Y" Then
                            mAccess = True
                        End If
                    Catch myEx As Exception
                    End Try
                    If Not mAccess Then Return False
                    Return True
                Next
                Return False
            Catch
                ' Any failure, such as a non-numeric district or a missing No column, gives False
                ' rather than an exception.
                Return False
            End Try
        End Get
    End Property

    Private Function DistrictDisplayName(ByVal District As String) As String
        Dim mint As Integer = CInt(District)
        Dim mResult As String = (CStr(mint)).PadLeft(2, "0"c)
        Dim mFilter As String = "No= '" & mResult & "'"
        Dim mDataView As New DataView(_DistrictsDataTable, mFilter, "No", DataViewRowState.CurrentRows)
        ' When no matching row holds a DISTRICT, the padded number alone is returned, so "5"
        ' yields "05".
        For Each mDataRecord As DataRowView In mDataView
            Dim mDistrictObject As DISTRICT = Nothing
            Try
                mDistrictObject = CType(mDataRecord("DataObject"), DISTRICT)
            Catch myEx As Exception
            End Try
            If Not IsNothing(mDistrictObject) Then
                ' No and Name are used as stored here, whereas the dropdown pads No and trims
                ' Name.
                mResult = mDistrictObject.No & " - " & mDistrictObject.Name
                Exit For
            End If
        Next
        Return mResult
    End Function

    Public ReadOnly Property DistrictDropdown(ByVal IncludeBlankLine As Boolean, ByVal EnforceChgDis As Boolean) As DataTable
        Get
            Return GetDistrictList(IncludeBlankLine, EnforceChgDis)
        End Get
    End Property

    Private Function GetDistrictList(ByVal IncludeBlankLine As Boolean, ByVal EnforceChgDis As Boolean) As DataTable
        Dim mDataTable As New DataTable("DistrictDataSet")
        Try
            mDataTable.Clear()
            mDataTable.Columns.Add("No", Type.GetType("System.String"))
            mDataTable.Columns.Add("Display", Type.GetType("System.String"))
            Dim MyDataRow As DataRow
            ' A single space fills both columns so a bound dropdown can offer an empty choice.
            If IncludeBlankLine Then
                MyDataRow = mDataTable.NewRow()
                MyDataRow("No") = " "
                MyDataRow("Display") = " "
                mDataTable.Rows.Add(MyDataRow)
            End If
            For Each mDataRecord As DataRow In _DistrictsDataTable.Rows
                Dim mDistrictObject As DISTRICT = Nothing
                Try
                    mDistrictObject = CType(mDataRecord("DataObject"), DISTRICT)
                Catch myEx As Exception
                End Try
                ' Rows whose DataObject is missing or is not a DISTRICT are skipped without error.
                If Not IsNothing(mDistrictObject) Then
                    If EnforceChgDis Then
                        Dim mAccess As Boolean = False
                        Try
                            If CStr(mDataRecord("Access")) = "Y" Then
                                mAccess = True
                            End If
                        Catch myEx As Exception
                        End Try
                        If mAccess Then
                            MyDataRow = mDataTable.NewRow()
                            MyDataRow("No") = mDistrictObject.No.PadLeft(2, "0"c)
                            MyDataRow("Display") = mDistrictObject.No.PadLeft(2, "0"c) & " - " & mDistrictObject.Name.Trim
                            mDataTable.Rows.Add(MyDataRow)
                        End If
                    Else
                        MyDataRow = mDataTable.NewRow()
                        MyDataRow("No") = mDistrictObject.No.PadLeft(2, "0"c)
                        MyDataRow("Display") = mDistrictObject.No.PadLeft(2, "0"c) & " - " & mDistrictObject.Name.Trim
                        mDataTable.Rows.Add(MyDataRow)
                    End If
                End If
            Next
        Catch myEx As Exception
            ' On failure the caller gets the rows built so far, without the sort below.
            Return mDataTable
        End Try
        Dim mColumn As String = ""
        Dim mDirection As String = ""
        Dim mSortString As String = ""
        mColumn = "Display"
        mDirection = " ASC"
        mSortString = "{0} {1}"

        ' Only DefaultView is sorted and Rows keep their source order, so a control must bind
        ' through the default view to show entries by Display.
        mDataTable.DefaultView.Sort = String.Format(mSortString, mColumn, mDirection)
        Return mDataTable
    End Function
End Class
