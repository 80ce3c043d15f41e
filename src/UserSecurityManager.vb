Imports TELTANORSystem.TELTANORNetBase

Public NotInheritable Class UserSecurityManager

#Region " Private members "

    Friend Shared _SecuritySettings As New Dictionary(Of String, String)

#End Region

    ''' <summary>
    ''' The setter replaces the whole dictionary. IsDistrictAllowed reads CHGDIS from whichever
    ''' dictionary is current.
    ''' </summary>
    Public Shared Property SecuritySettings() As Dictionary(Of String, String)
        Get
            Return (_SecuritySettings)
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _SecuritySettings = value
        End Set
    End Property

#Region " Constants for user security settings "
    Friend Const CHGDIS As String = "CHGDIS"

#End Region

    Shared Sub New()
        GetBaseUsersecs()
    End Sub

    Private Shared Sub GetBaseUsersecs()
    End Sub

#Region " Custom classes specific to the Human Resources product "

    ''' <summary>
    ''' Per-district access flags, built once on first use of this class from the CHGDIS0 and
    ''' CHGDIS1 records.
    ''' </summary>
    Public Class USERSEC_CHGDIS

        Private Const holdID0 As String = "CHGDIS0"
        Private Const holdID1 As String = "CHGDIS1"

        Private Shared holdBuffer As String = Nothing
        Private Shared holdAccess As String = ""

        Private Sub New()
        End Sub

        Shared Sub New()
            ' This gives 99 spaces, one position per district. The Mid statements below overwrite
            ' characters in place and never change the length.
            holdAccess = holdAccess.PadRight(99, CChar(" "))

            'BEGIN NUMBER 0 TO 49
            holdBuffer = TELTANORClass.ProcessRequestForUSERSEC(holdID0, 1, 70).PadRight(60, CChar(" "))
            ' Each record is padded to 60 characters, so taking 50 never runs short. Positions 1
            ' to 50 come from CHGDIS0.
            Mid(holdAccess, 1, 50) = Mid(holdBuffer, 1, 50)
            'END NUMBER 0 TO 49

            'BEGIN NUMBER 50 TO 98
            holdBuffer = TELTANORClass.ProcessRequestForUSERSEC(holdID1, 1, 70).PadRight(60, CChar(" "))
            ' Positions 51 to 99 come from the first 49 characters of CHGDIS1. For district 75,
            ' the flag is character 25 of that record.
            Mid(holdAccess, 51, 49) = Mid(holdBuffer, 1, 49)
            'END NUMBER 50 TO 98

            ' The user always has access to the own district; an invalid district is ignored
            Try
                ' For user district 7, position 7 becomes "Y" whatever the records say.
                Mid(holdAccess, CInt(TELTANORClass.UserDiNo), 1) = "Y"
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' After the shared constructor, this holds the padded CHGDIS1 record, because it is the
        ''' last one read.
        ''' </summary>
        Public Shared Property Buffer As String
            Get
                Return holdBuffer
            End Get
            Private Set(ByVal value As String)
                holdBuffer = value
            End Set
        End Property

        ' Access is an uppercase Y at the district's position
        Public Shared ReadOnly Property HasAccess(ByVal District As Integer) As Boolean
            Get
                Try
                    ' District 0 or below makes Mid throw, which gives False. A district above 99
                    ' gets an empty string, which is also False.
                    Return (Mid(holdAccess, District, 1) = "Y")
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

    End Class

    Friend Shared Function IsDistrictAllowed(ByVal theDistNo As String) As Boolean

        Dim tgtDistNo As Integer = -1
        Dim myDistNo As Integer
        ' CHGDIS must be present in SecuritySettings. A missing key throws here, before any Try.
        Dim chgDistStr As String = SecuritySettings(CHGDIS)

        ' Try to get the target district number
        Try
            ' A non-numeric target or user district denies access.
            tgtDistNo = CInt(theDistNo)
            myDistNo = CInt(TELTANORClass.UserDiNo)
        Catch ex As Exception
            Return False
        End Try

        ' The user's own district is always allowed.
        If tgtDistNo = myDistNo Then Return True

        ' Is the change district security empty?
        If String.IsNullOrEmpty(chgDistStr) Then
            ' Only the user's own district is allowed
            Try
                ' This is reached only when the target differs from the user's own district, so an
                ' empty setting always denies.
                If (tgtDistNo = myDistNo) Then Return True
                Return False
            Catch ex As Exception
                Return False
            End Try
        End If

        ' If the target district number is a Zero then
        ' default the access to no.
        If tgtDistNo = 0 Then Return False

        Dim distAccess As Boolean = False
        Try
            ' District 5 reads character 5 through Substring(4, 1). A negative district, or one
            ' past the end of the string, throws and denies.
            distAccess = modGlobal.HPYesNoToBoolean(chgDistStr.Substring(tgtDistNo - 1, 1))
        Catch ex As Exception
            Return False
        End Try

        Return distAccess

    End Function

#End Region
End Class

' End of class UserSecurityManager
