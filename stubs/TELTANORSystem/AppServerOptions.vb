' Stand-in server: the PERPAY PROG-OPTION file (03/01 read, 04/01 insert or replace, 05/01 insert,
' 06/01 delete) in stubs/data/PROG_OPTION.txt, one PROG_OPTION record a line. A request's key is the
' district (3 digits) at 1-3 and the name at 4-9.
Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        Private Shared ReadOnly OptionSize As Integer = Databases.PERPAY.PROG_OPTION.GetSize("")

        ''' <summary>The record key (DiNo 2 + ProgName 6) named by a request's positions 1-9.</summary>
        Private Shared Function OptionKey(request As String) As String
            Return Part(request, 2, 2) & Part(request, 4, 6)
        End Function

        ''' <summary>Position 10 "A": every record; else the record of the key, if any.</summary>
        Private Shared Function Cmd03_01(request As String) As List(Of Reply)
            Dim rows = Table("PROG_OPTION").Select(Function(r) Part(r, 1, OptionSize))
            If Part(request, 10, 1) <> "A" Then rows = rows.Where(Function(r) Part(r, 1, 8) = OptionKey(request))
            Return Records(rows, OptionSize)
        End Function

        ''' <summary>The record after the 29-character key replaces the one of the same key, or is added.</summary>
        Private Shared Function Cmd04_01(request As String) As List(Of Reply)
            Dim rec As String = Part(request, 30, OptionSize)
            Table("PROG_OPTION").RemoveAll(Function(r) Part(r, 1, 8) = Part(rec, 1, 8))
            Table("PROG_OPTION").Add(rec)
            Return Ok()
        End Function

        ''' <summary>As 04/01, but a record of the same key already on file is refused.</summary>
        Private Shared Function Cmd05_01(request As String) As List(Of Reply)
            Dim rec As String = Part(request, 30, OptionSize)
            If Table("PROG_OPTION").Exists(Function(r) Part(r, 1, 8) = Part(rec, 1, 8)) Then
                Return Fail("PROG-OPTION " & Trim(Part(rec, 1, 8)) & " is already on file")
            End If
            Table("PROG_OPTION").Add(rec)
            Return Ok()
        End Function

        Private Shared Function Cmd06_01(request As String) As List(Of Reply)
            If Table("PROG_OPTION").RemoveAll(Function(r) Part(r, 1, 8) = OptionKey(request)) = 0 Then
                Return Fail("PROG-OPTION " & Trim(OptionKey(request)) & " is not on file")
            End If
            Return Ok()
        End Function

    End Class

End Namespace
