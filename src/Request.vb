''' <summary>
''' A report request built from command-line parameters. Its identity for equality is the report
''' name alone.
''' </summary>
Public Class Request
    Implements IEquatable(Of Request)

    Private Shared _instanceCount As Integer
    ''' <summary>
    ''' Total number of Requests created in this application instance.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property InstanceCount As Integer
        Get
            Return _instanceCount
        End Get
        Private Set(value As Integer)
            _instanceCount = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a null or empty array; otherwise always returns a request, even if
    ''' no part matched.
    ''' </summary>
    Public Shared Shadows Function Parse(parms() As String) As Request
        If parms Is Nothing Then
            Return Nothing
        End If

        If parms.Length <= 0 Then
            Return Nothing
        End If

        Dim ret As New Request()

        ' Marks requests built from the command line and keeps a reference to the array as
        ' passed.
        ret.IsExternal = True
        ret.RawCommandLine = parms

        ' Recognised keys set their fields, a repeated key overwrites the earlier value, and
        ' unknown keys are ignored. A part with no key, or an empty key such as "=OPUPDT",
        ' becomes RepName when its value is not blank. For example {"OPUPDT",
        ' "input-file=in.txt", "group=abc"} gives RepName "OPUPDT", InputFile "in.txt", Group
        ' "abc", and ModID stays "QPERSONNEL".
        For Each parm As String In parms
            If parm IsNot Nothing Then
                Dim kvp() As String = SplitKeyValueParts(parm)
                If kvp IsNot Nothing Then
                    If kvp(0) = "input-file" Then
                        ret.InputFile = kvp(1)
                    ElseIf kvp(0) = "source" Then
                        ret.Source = kvp(1)
                    ElseIf kvp(0) = "group" Then
                        ret.Group = kvp(1)
                    ElseIf kvp(0) = "modid" Then
                        ret.ModID = kvp(1)
                    ElseIf (String.IsNullOrEmpty(kvp(0)) AndAlso (Not String.IsNullOrEmpty(kvp(1)))) Then
                        ret.RepName = kvp(1)
                    End If
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Splits string str by equals sign ("=")
    ''' 
    ''' Blank/null string will return null.
    '''
    ''' For non-null input string str - 
    ''' If the string contains exactly one equals sign " = " it is treated as a key=value pair.  The return value is a string array
    ''' with two elements.. the first being the key before the equals sign, and the second being the value after the equals sign.
    '''
    ''' All other non-null string values will be interpreted as the value and the key will be set to null.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SplitKeyValueParts(ByVal str As String) As String()
        ' Blank or whitespace-only parts return Nothing, so Parse skips them.
        If String.IsNullOrEmpty(Trim(str)) Then
            Return Nothing
        End If
        Dim strKey As String = Nothing
        Dim strVal As String = Nothing
        If str.Contains("=") Then
            ' Only the first two parts of the split are used: "a = b=c" gives key "a" and
            ' value "b", and text after the second "=" is dropped. Both key and value are
            ' trimmed.
            Dim lst() As String = Split(str, "=")
            strKey = Trim(lst(0))
            strVal = lst(1)
            Try
                strVal = strVal.Replace(",", Space(1))
            Catch ex As Exception

            End Try
            strVal = Trim(strVal)
        Else
            strKey = Nothing
            strVal = Trim(str)
            Try
                strVal = strVal.Replace(",", Space(1))
            Catch ex As Exception

            End Try
            strVal = Trim(strVal)
        End If
        Return {strKey, strVal}
    End Function

    ''' <summary>
    ''' The report name, for example "OPUPDT"
    ''' Maps to REPNAME parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RepName As String

    ''' <summary>
    ''' The report group, default is "jobsch" 
    ''' 
    ''' Maps to GROUP parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Group] As String = "jobsch"

    ''' <summary>
    ''' The report mod id, default is "QPERSONNEL"
    ''' 
    ''' Maps to -modid parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModID As String = "QPERSONNEL"

    ''' <summary>
    ''' The Input file that tells EclipseReports what to run and where to put output
    ''' 
    ''' Maps to -input-file parameter
    ''' </summary>
    ''' <value>QR INPUT FILE</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InputFile As String = Nothing

    ''' <summary>
    ''' The Source file that describes the business rules for this report
    ''' 
    ''' Maps to -source parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Source As String = Nothing

    Public Property Caller As Object

    Public Property IsExternal As Boolean

    Private _rawCommandLine() As String = Nothing
    Public Property RawCommandLine As String()
        Get
            Return _rawCommandLine
        End Get
        Set(value As String())
            _rawCommandLine = value
        End Set
    End Property

    ''' <summary>
    ''' Counts every construction, including those made by Parse. The count is never decreased.
    ''' </summary>
    Public Sub New()
        InstanceCount += 1
    End Sub

    ''' <summary>
    ''' Only RepName is compared; all other fields are ignored. other must not be Nothing.
    ''' </summary>
    Public Overloads Function Equals(other As Request) As Boolean Implements IEquatable(Of Request).Equals
        Return RepName = other.RepName
    End Function

    ''' <summary>
    ''' a must not be Nothing, since the operator calls a.Equals. Use Is Nothing for null
    ''' checks.
    ''' </summary>
    Public Shared Overloads Operator =(ByVal a As Request, ByVal b As Request) As Boolean
        Return a.Equals(b)
    End Operator

    Public Shared Overloads Operator <>(ByVal a As Request, ByVal b As Request) As Boolean
        Return Not (a = b)
    End Operator
End Class
