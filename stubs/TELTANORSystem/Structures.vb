' Stand-in for the framework's enumerations and data structures: only the names the program uses.
Namespace TELTANORSystem.ConstantsAndStructures

    Public Class TELTANOREnumerations
        Public Enum DATA_FORM_MODE
            None
            INQUIRY
            ADD_MODE
            AddForm
            BROWSE_MODE
            DisplayMode
            EditMode
            OPEN_MODE
            READY_FORM_MODE
            ReadOnlyMode
            UpdateMode
            View_Mode
        End Enum
        Public Enum TELTANORStatusStripMode
            Normal
            AddEdit
            AllOff
            Auto
            BROWSE
            CustomMessages
            DesignatedFormMode
            FormFunctions
            Indeterminate
            LookupData
        End Enum
        Public Enum TELTANORCaptionlabelPosition
            None
            Left
            Top
        End Enum
        Public Enum TELTANORControlGrowToFitSpecs
            None
            Width
            Height
        End Enum
        Public Enum TELTANORTextSpec
            GeneralText
            Numeric
            Integer_Only
            Money
        End Enum
        Public Enum TELTANORDateTimeFormat
            AmericanDay
        End Enum
        Public Enum TELTANORDatePickerStyle
            One_Textbox
        End Enum
        Public Enum TELTANORDateOnErrorSpecs
            Leave_Unchanged
        End Enum
    End Class

    Public Class TELTANORDataStructures

        ''' <summary>Application, module and task a server request runs under.</summary>
        Public Structure ServerTaskInfo
            Public Task_App As String
            Public Task_Module As String
            Public Task_Task As String
            Public Sub New(app As String, [module] As String, task As String)
                Task_App = app
                Task_Module = [module]
                Task_Task = task
            End Sub
        End Structure

        ''' <summary>One command to the application server: cmd/option/status, a flag and the request text.</summary>
        Public Structure ServerCommandInfo
            Public TaskInfo As ServerTaskInfo
            Public Cmd As String
            Public [Option] As String
            Public Status As String
            Public Flag As String
            Public Data As String
            Public Sub New(task As ServerTaskInfo, cmd As String, opt As String, status As String, flag As String, data As String)
                TaskInfo = task
                Me.Cmd = cmd
                [Option] = opt
                Me.Status = status
                Me.Flag = flag
                Me.Data = data
            End Sub
        End Structure
    End Class

End Namespace
