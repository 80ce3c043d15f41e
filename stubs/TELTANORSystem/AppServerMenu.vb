' Stand-in server: the HR utilities menu (10/01), 160-character LinkNode records from stubs/data/MENU.txt.
Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        Private Shared Function Cmd10_01(request As String) As List(Of Reply)
            Return Records(Table("MENU").Select(Function(r) r.PadRight(160).Substring(0, 160)), 160)
        End Function

    End Class

End Namespace
