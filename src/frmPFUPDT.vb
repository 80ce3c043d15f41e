''' <summary>The PFUPDT screen: no data fields yet.</summary>
Public Class frmPFUPDT
    Inherits VirtualDataForm

    Public Sub New(ByVal sender As Object, ByVal refNode As LinkNode, ByVal dataReq As Request)
        MyBase.New(sender, refNode, dataReq)
        Name = "frmPFUPDT"
        Text = "PFUPDT"
    End Sub
End Class
