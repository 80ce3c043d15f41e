Option Strict On

''' <summary>
''' Inherited Object.ToString alone does not satisfy this; implementers must map it with Implements.
''' </summary>
Public Interface IRequestParms

#Region "ToString"

    ''' <summary>Return the following XML string:
    ''' <para>&lt;IRequestParms&gt; &lt;/IRequestParms&gt;</para>
    ''' </summary>
    Function ToString() As String

#End Region

End Interface
