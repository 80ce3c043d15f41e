' Declares the operations a data-entry form exposes: showing and closing it, displaying data in a
' DATA_FORM_MODE, clearing it, setting and clearing a dirty flag, and getting, validating, saving
' and deleting data, the last three returning a Boolean.
Imports System.Windows.Forms

Public Interface IDataForm


#Region "Event Declarations"

    Delegate Sub DataFormClosedEventHandler(sender As Object, e As EventArgs)
    ''' <summary>
    ''' The closing args are passed ByRef, so a handler may replace the FormClosingEventArgs
    ''' instance itself, not only change its Cancel property.
    ''' </summary>
    Delegate Sub DataFormClosingEventHandler(sender As Object, ByRef e As FormClosingEventArgs)
    Delegate Sub DataFormShownEventHandler(sender As Object, e As EventArgs)
    Delegate Sub DataObjectChangedEventHandler(sender As Object, e As EventArgs)

#End Region

#Region "Methods"

    Overloads Sub ShowForm(caller As Object)

    Overloads Sub ShowForm(caller As Object, mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    Overloads Sub CloseForm()

    Overloads Sub CloseForm(caller As Object)

    ''' <summary>
    ''' The parameterless overload takes no data object, so the implementer decides what it shows.
    ''' </summary>
    Overloads Sub DisplayData()

    Overloads Sub DisplayData(data As Object)

    Overloads Sub DisplayData(data As Object, mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    Overloads Sub SetFormMode()

    Overloads Sub SetFormMode(mode As TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)

    Sub DisplayStatus(msg As String)

    Sub ClearForm()

    Sub ClearDirtyFlag()

    Sub SetDirtyFlag()

    Overloads Sub GetData()

    Overloads Sub GetData(parms As Object)

    Overloads Function SaveData() As Boolean

    Overloads Function SaveData(data As Object) As Boolean

    Overloads Function ValidateData() As Boolean

    Overloads Function ValidateData(data As Object) As Boolean

    Overloads Function DeleteData() As Boolean

    Overloads Function DeleteData(data As Object) As Boolean

#End Region

End Interface
