Option Strict On

''' <summary>
''' As with IRequestParms, implementers must map ToString with an Implements clause.
''' </summary>
Public Interface IDataRequestParms

#Region "ToString"

    ''' <summary>Return the following XML string:
    ''' <para>&lt;IRequestParms&gt; &lt;/IRequestParms&gt;</para>
    ''' </summary>
    Function ToString() As String

#End Region

End Interface
