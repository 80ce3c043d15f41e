Partial Class VirtualDataForm

    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' VirtualDataForm
        ' 
        KeyPreview = True

        ClientSize = New Size(292, 266)
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Name = "VirtualDataForm"
        ResumeLayout(False)

    End Sub

End Class
