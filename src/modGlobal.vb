''' <summary>
''' Helpers and shared values used across the program.
''' </summary>
Module modGlobal

    Friend _DistrictsDictionary As New Dictionary(Of String, IMasterfileRetriever)
    Friend __GlobalSecurityFlag As String = Nothing
    Friend __GlobalSecFlagResolved As Boolean = False
    Friend __XDSBusy As Boolean = False

    ''' <summary>"title - district display name" in the form's caption.</summary>
    Friend Sub UpdateFormCaption(ByVal frm As Form, ByVal diNo As String, ByVal title As String)
        frm.Text = title & " - " & _DistrictRecord(diNo)
    End Sub

    ''' <summary>The form's own DisplayStatus shows the message; a form with no status line shows nothing.</summary>
    Friend Sub SetFormDisplayStatus(ByVal frm As Object, ByVal msg As String)
        TryCast(frm, IDataForm)?.DisplayStatus(msg)
    End Sub

    ''' <summary>The text in pieces of size characters; the last piece may be shorter.</summary>
    Friend Function SplitStringIntoFixedSizeStringArray(ByVal str As String, ByVal size As Integer) As String()
        Dim pieces As New List(Of String)
        For i As Integer = 0 To str.Length - 1 Step size
            pieces.Add(str.Substring(i, Math.Min(size, str.Length - i)))
        Next
        Return pieces.ToArray
    End Function

    ''' <summary>"Y" is True, "N" is False, anything else the default.</summary>
    Friend Function HPYesNoToBoolean(ByVal str As String, Optional ByVal defaultValue As Boolean = False) As Boolean
        Select Case Trim(str).ToUpper
            Case "Y" : Return True
            Case "N" : Return False
            Case Else : Return defaultValue
        End Select
    End Function

    Friend Function BooleanToHPYesNo(ByVal value As Boolean, ByVal lowerCase As Boolean) As String
        Dim str As String = If(value, "Y", "N")
        Return If(lowerCase, str.ToLower, str)
    End Function

    ''' <summary>A 2-digit year as 4 digits: 00-49 in this century, 50-99 in the last.</summary>
    Friend Function getFullYear(ByVal yy As String) As String
        Dim y As Integer = CInt(yy)
        If y >= 100 Then Return CStr(y)
        Return CStr(If(y < 50, 2000 + y, 1900 + y))
    End Function

    ''' <summary>MMDDCCYY, or 8 blanks for ZERO_DATE.</summary>
    Friend Function getMMDDYYYYDateFromDate(ByVal theDate As Date) As String
        If theDate = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker.ZERO_DATE Then Return Space(8)
        Return theDate.ToString("MMddyyyy")
    End Function

    Friend Function ZeroPad(ByVal value As String, ByVal length As Integer) As String
        Return Trim(value).PadLeft(length, "0"c)
    End Function

    ''' <summary>Ends the pending edit of every row, so edits made in a grid count as changes.</summary>
    Friend Sub DataTableForceChangedRowsToUpdate(ByVal dt As DataTable)
        For Each row As DataRow In dt.Rows
            row.EndEdit()
        Next
    End Sub

    ''' <summary>The number with the given decimals, zero-padded on the left to length.</summary>
    Friend Function GetFormattedNumericValue(ByVal value As String, ByVal decimals As Integer, ByVal length As Integer) As String
        Return Format(CDec(value), "0" & If(decimals > 0, "." & New String("0"c, decimals), "")).PadLeft(length, "0"c)
    End Function

End Module
