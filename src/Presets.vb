' Keeps one shared set of six report-preset records, each a fixed-width text line filed under a
' six-letter ID, and hands them to QSSXDSProxy for saving. Presets builds one object of each
' nested class and exposes it through a typed property. It also stores that same object in
' PresetsDictionary under its ID, so an edit made through a property is what ClearAllPresets,
' ClearPreset and SavePresets later act on. Each nested class writes its values into one padded
' line with ToString and reads part of that line back with Parse. IPreset is the shared contract
' that lets the dictionary treat all six alike.
Option Strict On
Option Explicit On
Option Infer Off
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.TELTANORNetBase.CoreRoutines
Imports TELTANORSystem.TELTANORNetBase.OutsideProcess
Imports TELTANORSystem.TELTANORNetControls
Imports TELTANORSystem.TELTANORNetDatabases.TELTANORNetDatabases
''' <summary>
''' The constructor is private, so instances can only be made from inside Presets; DefaultPresets is
''' the one this code builds.
''' </summary>
Friend Class Presets

    Private Const ENDMARKER As String = ">"

#Region " Declarations "

    ''' <summary>
    ''' Maps each ID to the same object its typed property returns; it is filled once by
    ''' InitPresetsDictionary and holds six entries from construction on.
    ''' </summary>
    Private _presetsDictionary As New Generic.Dictionary(Of String, IPreset)

    ''' <summary>
    ''' Instance field initializers run before the constructor body, so all six objects exist when
    ''' InitPresetsDictionary reads them through their properties.
    ''' </summary>
    Private _OPUPDT As New OPUPDTPresets
    Private _PFUPDT As New PFUPDTPresets
    Private _DOUPDT As New DOUPDTPresets
    Private _PUUPDT As New PUUPDTPresets
    Private _PCUPDT As New PCUPDTPresets
    Private _PSCUPD As New PSCUPDPresets

    ''' <summary>
    ''' Built during the type's shared initialization; the reference cannot be replaced, but the
    ''' presets it holds can be changed in place.
    ''' </summary>
    Public Shared ReadOnly DefaultPresets As New Presets

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Fills the dictionary once per instance; nothing else in the class adds entries.
    ''' </summary>
    Private Sub New()
        InitPresetsDictionary()
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws on a repeated key, so every nested class must keep a distinct _ID.
    ''' Adding a seventh preset takes a field, a property and a line here.
    ''' </summary>
    Private Sub InitPresetsDictionary()
        With PresetsDictionary
            .Add(OPUPDT.ID, OPUPDT)
            .Add(PFUPDT.ID, PFUPDT)
            .Add(DOUPDT.ID, DOUPDT)
            .Add(PUUPDT.ID, PUUPDT)
            .Add(PCUPDT.ID, PCUPDT)
            .Add(PSCUPD.ID, PSCUPD)
        End With
    End Sub

#End Region 'Constructor

#Region " 'Public' Method "

    ''' <summary>
    ''' Each of the six ClearPreset methods resets only RetainPresets, FY and ReportTitle, so the
    ''' box, flag and source values survive this call.
    ''' </summary>
    Public Sub ClearAllPresets()
        For Each aKeyValuePair As Generic.KeyValuePair(Of String, IPreset) In PresetsDictionary
            aKeyValuePair.Value.ClearPreset()
        Next
    End Sub

    ''' <summary>
    ''' The lookup uses the dictionary's default string comparer, which is case-sensitive, so
    ''' "opupdt" finds no entry and the call does nothing.
    ''' </summary>
    Public Sub ClearPreset(ByVal ID As String)
        ' Len of Nothing is 0 here, so both a null and an empty ID return
        ' without doing anything.
        If Len(ID) = 0 Then
            Return
        End If

        ' An unknown ID is skipped quietly here; without this check, Item would throw
        ' KeyNotFoundException.
        If Not PresetsDictionary.ContainsKey(ID) Then
            Return
        End If

        PresetsDictionary.Item(ID).ClearPreset()
    End Sub

    ''' <summary>
    ''' For every entry it passes "GENERAL", the ID as the key, the padded ConvertToString record as
    ''' the value, the Description text and False, in that order.
    ''' </summary>
    Public Sub SavePresets()
        For Each aKeyValuePair As Generic.KeyValuePair(Of String, IPreset) In PresetsDictionary
            QSSXDSProxy.AddSettingsUpdate("GENERAL", _
                                          aKeyValuePair.Key, _
                                          aKeyValuePair.Value.ConvertToString, _
                                          aKeyValuePair.Value.Description, _
                                          False)
        Next aKeyValuePair

        ' Runs only after the loop has added every entry, and it is never reached if any
        ' AddSettingsUpdate call throws.
        QSSXDSProxy.UpdateSettings()
    End Sub

#End Region

#Region " 'Public' Property "

    ''' <summary>
    ''' Returns the live dictionary itself, so callers can look presets up by ID and can also add or
    ''' remove entries that the three methods above will then see.
    ''' </summary>
    Public ReadOnly Property PresetsDictionary() As Generic.Dictionary(Of String, IPreset)
        Get
            Return _presetsDictionary
        End Get
    End Property

    ''' <summary>
    ''' Typed access to the same object stored under "OPUPDT" in PresetsDictionary; the other five
    ''' properties follow the same pattern for their own IDs.
    ''' </summary>
    Public ReadOnly Property OPUPDT() As OPUPDTPresets
        Get
            Return _OPUPDT
        End Get
    End Property

    Public ReadOnly Property PFUPDT() As PFUPDTPresets
        Get
            Return _PFUPDT
        End Get
    End Property

    Public ReadOnly Property PCUPDT() As PCUPDTPresets
        Get
            Return _PCUPDT
        End Get
    End Property

    Public ReadOnly Property DOUPDT() As DOUPDTPresets
        Get
            Return _DOUPDT
        End Get
    End Property

    Public ReadOnly Property PUUPDT() As PUUPDTPresets
        Get
            Return _PUUPDT
        End Get
    End Property

    Public ReadOnly Property PSCUPD() As PSCUPDPresets
        Get
            Return _PSCUPD
        End Get
    End Property

#End Region

#Region " OPUPDT Presets "

    ''' <summary>
    ''' Preset record for the OPUPDT ID. It has eleven settable properties, but in this class only
    ''' RetainPresets, FY and ReportTitle are read back by Parse and reset by ClearPreset. The
    ''' remaining eight are only written out by ToString.
    ''' </summary>
    Public Class OPUPDTPresets
        Implements IPreset

        ''' <summary>
        ''' Serves as both the dictionary key and the settings key passed by SavePresets.
        ''' </summary>
        Const _ID As String = "OPUPDT"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        ''' <summary>
        ''' The minimum length Parse accepts; ToString pads the text it builds out to this length.
        ''' </summary>
        Const _SIZE As Integer = 61
        ''' <summary>
        ''' Also the length test in Parse. Parse reads up to column 34, so this value must stay at
        ''' least 35, or Substring throws on records that pass the check.
        ''' </summary>
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        ''' <summary>
        ''' Sent as the description argument when SavePresets adds this record.
        ''' </summary>
        Const _DESC As String = "OPUPDT PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        ''' <summary>
        ''' A fresh instance starts with these values, and that includes the one Parse returns when
        ''' it rejects its input.
        ''' </summary>
        Public Property RetainPresets As Boolean = False
        Public Property FY As String = "2009"
        ''' <summary>
        ''' Starts as 30 blanks, the exact width that ToString writes and Parse reads for the title.
        ''' </summary>
        Public Property ReportTitle As String = Space(30)

        ''' <summary>
        ''' Both limits start as Nothing and are written as six-character fields with "0" as the
        ''' fill character.
        ''' </summary>
        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        ''' <summary>
        ''' Builds the record in this order: RetainPresets flag, two blanks, last two characters of
        ''' FY, 30-character title, six-character Box137Limit, five one-character fields,
        ''' AllDistricts flag and six-character Box2Limit. If each flag yields one character, the
        ''' pieces total 1+4+30+6+5+1+6 = 53, and PadRight adds 8 blanks to reach 61.
        ''' </summary>
        Public Overrides Function ToString() As String
            ' SIZE only sets the builder's starting capacity; it does not cap the length.
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            ' Two blanks, then the last two digits of FY, where Parse reads them.
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            ' With a one-character flag this fills columns 5 to 34, the range that Parse reads as
            ' ReportTitle.
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            ' The numeric limits pass "0" as the fill and False as the last argument, where the
            ' text fields pass a blank and True.
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            ' The Yes/No text is forced into one column so that the one-character fields after it
            ' keep their places.
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            ' Written without GetFixedLengthString, so the width of this column depends on what
            ' BooleanToHPYesNo returns.
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            ' PadRight lengthens but never shortens, so the result is at least SIZE characters and
            ' passes the length check in Parse.
            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        ''' <summary>
        ''' Fills this object from a record and returns Me. Null, empty or too-short text leaves
        ''' this object untouched and returns a new default instance instead, so callers must use
        ''' the returned reference.
        ''' </summary>
        Public Function Parse(ByVal str As String) As OPUPDTPresets
            If String.IsNullOrEmpty(str) Then
                Return New OPUPDTPresets
            End If
            ' For example, a 60-character string stops here, so the Substring calls below never
            ' read past the end of the text.
            If str.Length < SIZE Then
                Return New OPUPDTPresets
            End If

            ' Only column 0 is tested, with the same False second argument that ToString passes to
            ' BooleanToHPYesNo.
            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            ' FY comes back as just the two stored characters, so a four-character FY written by
            ' ToString returns as its last two after a round trip.
            FY = str.Substring(3, 2)
            ' The blanks that ToString used for padding are kept here, not trimmed.
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        ''' <summary>
        ''' Returns whatever Parse returns, which is Me for an accepted record and a new object
        ''' otherwise.
        ''' </summary>
        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function

        ''' <summary>
        ''' This is the text SavePresets stores as the setting value.
        ''' </summary>
        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        ''' <summary>
        ''' FY becomes two blanks, so the next ToString writes blanks in the year columns. The eight
        ''' fields that Parse does not read keep their values.
        ''' </summary>
        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub

    End Class

#End Region ' OPUPDT

#Region " PFUPDT Presets "

    ''' <summary>
    ''' Same layout, parsing and reset rules as OPUPDTPresets, with only the ID and description
    ''' differing. The six classes share no code, so a layout change made in one does not reach the
    ''' others.
    ''' </summary>
    Public Class PFUPDTPresets
        Implements IPreset

        ''' <summary>
        ''' Key "PFUPDT" in PresetsDictionary and in the settings passed by SavePresets.
        ''' </summary>
        Const _ID As String = "PFUPDT"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        Const _SIZE As Integer = 61
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        Const _DESC As String = "PFUPDT PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        Public Property RetainPresets As Boolean = False
        Public Property FY As String = "2009"
        Public Property ReportTitle As String = Space(30)

        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        ''' <summary>
        ''' Writes the same column layout as OPUPDTPresets.ToString, padded to 61.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        ''' <summary>
        ''' Changes Me only for text of at least 61 characters; otherwise it returns a new default
        ''' object.
        ''' </summary>
        Public Function Parse(ByVal str As String) As PFUPDTPresets
            If String.IsNullOrEmpty(str) Then
                Return New PFUPDTPresets
            End If
            If str.Length < SIZE Then
                Return New PFUPDTPresets
            End If

            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            ' The same two-character read means a four-character FY comes back as only its last
            ' two characters.
            FY = str.Substring(3, 2)
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function


        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        ''' <summary>
        ''' Resets only the three fields Parse reads, leaving the limits and flags as they were.
        ''' </summary>
        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub
    End Class
#End Region ' PFUPDT

#Region " DOUPDT Presets"

    ''' <summary>
    ''' Same record layout and rules as OPUPDTPresets, filed under "DOUPDT".
    ''' </summary>
    Public Class DOUPDTPresets
        Implements IPreset

        Const _ID As String = "DOUPDT"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        ''' <summary>
        ''' Must match the padding width used by ToString below, or records this class writes could
        ''' fail its own length check.
        ''' </summary>
        Const _SIZE As Integer = 61
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        Const _DESC As String = "DOUPDT PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        Public Property RetainPresets As Boolean = False
        Public Property FY As String = "2009"
        Public Property ReportTitle As String = Space(30)


        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        ''' <summary>
        ''' Same column order as the other five classes, so a DOUPDT record can be laid over any of
        ''' them column for column.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        ''' <summary>
        ''' Short or missing text returns a new default object and leaves the one stored in
        ''' PresetsDictionary unchanged.
        ''' </summary>
        Public Function Parse(ByVal str As String) As DOUPDTPresets
            If String.IsNullOrEmpty(str) Then
                Return New DOUPDTPresets
            End If
            If str.Length < SIZE Then
                Return New DOUPDTPresets
            End If

            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            ' Reads columns 3 and 4, the two characters that follow the flag and the two blanks.
            FY = str.Substring(3, 2)
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function

        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        ''' <summary>
        ''' After this, a ToString and Parse round trip gives back False, two blanks and a blank
        ''' title.
        ''' </summary>
        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub

    End Class
#End Region

#Region " PUUPDT Presets "

    ''' <summary>
    ''' Same record layout and rules as OPUPDTPresets, filed under "PUUPDT".
    ''' </summary>
    Public Class PUUPDTPresets
        Implements IPreset

        Const _ID As String = "PUUPDT"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        Const _SIZE As Integer = 61
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        Const _DESC As String = "PUUPDT PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        Public Property RetainPresets As Boolean = False
        Public Property FY As String = "2009"
        ''' <summary>
        ''' Thirty blanks, matching the title width used when writing and reading.
        ''' </summary>
        Public Property ReportTitle As String = Space(30)

        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        Public Overrides Function ToString() As String
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        ''' <summary>
        ''' Reads back only the first three values; the other eight fields keep whatever they held
        ''' before the call.
        ''' </summary>
        Public Function Parse(ByVal str As String) As PUUPDTPresets
            If String.IsNullOrEmpty(str) Then
                Return New PUUPDTPresets
            End If
            If str.Length < SIZE Then
                Return New PUUPDTPresets
            End If

            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            FY = str.Substring(3, 2)
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function

        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            ' Two blanks rather than Nothing, so Right(FY, 2) in ToString still has two characters
            ' to write.
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub

    End Class
#End Region

#Region " PCUPDT Presets "

    ''' <summary>
    ''' Same record layout and rules as OPUPDTPresets, filed under "PCUPDT".
    ''' </summary>
    Public Class PCUPDTPresets
        Implements IPreset

        Const _ID As String = "PCUPDT"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        Const _SIZE As Integer = 61
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        Const _DESC As String = "PCUPDT PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        Public Property RetainPresets As Boolean = False
        ''' <summary>
        ''' Only the last two characters of this value are written, so any longer text is cut to its
        ''' final two.
        ''' </summary>
        Public Property FY As String = "2009"
        Public Property ReportTitle As String = Space(30)

        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        Public Overrides Function ToString() As String
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        ''' <summary>
        ''' An accepted record changes this object in place, which is the same object
        ''' PresetsDictionary and the PCUPDT property return.
        ''' </summary>
        Public Function Parse(ByVal str As String) As PCUPDTPresets
            If String.IsNullOrEmpty(str) Then
                Return New PCUPDTPresets
            End If
            If str.Length < SIZE Then
                Return New PCUPDTPresets
            End If

            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            FY = str.Substring(3, 2)
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function

        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        ''' <summary>
        ''' Like the other five, this reset leaves the limits, flags and DataSource unchanged.
        ''' </summary>
        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub

    End Class

#End Region ' PCUPDT

#Region "PSCUPD Presets"

    ''' <summary>
    ''' Same record layout and rules as OPUPDTPresets, filed under "PSCUPD".
    ''' </summary>
    Public Class PSCUPDPresets
        Implements IPreset

        ''' <summary>
        ''' Six letters like the other IDs; it must stay distinct from them for the dictionary Add
        ''' to succeed.
        ''' </summary>
        Const _ID As String = "PSCUPD"
        Public ReadOnly Property ID() As String Implements IPreset.ID
            Get
                Return _ID
            End Get
        End Property

        Const _SIZE As Integer = 61
        Public ReadOnly Property SIZE() As Integer Implements IPreset.SIZE
            Get
                Return _SIZE
            End Get
        End Property

        Const _DESC As String = "PSCUPD PRESETS"
        Public ReadOnly Property Description() As String Implements IPreset.Description
            Get
                Return _DESC
            End Get
        End Property

        Public Property RetainPresets As Boolean = False
        Public Property FY As String = "2009"
        Public Property ReportTitle As String = Space(30)

        Public Property Box137Limit As String = Nothing
        Public Property Box2Limit As String = Nothing
        Public Property IgnoreVendorsBelowLimit As Boolean = False
        Public Property ShowAccountsorDesc As String = Nothing
        Public Property SelectVendorsbyFlag As String = Nothing
        Public Property SelectPaymentsbyFlag As String = Nothing
        Public Property AllDistricts As Boolean = False
        Public Property DataSource As String = Nothing

        ''' <summary>
        ''' Produces the value SavePresets stores under the PSCUPD key.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim aStringBuilder As New Text.StringBuilder(SIZE)

            aStringBuilder.Append(BooleanToHPYesNo(RetainPresets, False))
            aStringBuilder.Append(Space(2) & GetFixedLengthString(Right(FY, 2), 2, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ReportTitle, 30, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(Box137Limit, 6, "0"c, False))
            aStringBuilder.Append(GetFixedLengthString(BooleanToHPYesNo(IgnoreVendorsBelowLimit, False), 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(ShowAccountsorDesc, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectVendorsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(SelectPaymentsbyFlag, 1, " "c, True))
            aStringBuilder.Append(GetFixedLengthString(DataSource, 1, " "c, True))
            aStringBuilder.Append(BooleanToHPYesNo(AllDistricts, False))
            aStringBuilder.Append(GetFixedLengthString(Box2Limit, 6, "0"c, False))

            Return aStringBuilder.ToString.PadRight(SIZE)
        End Function

        Public Function Parse(ByVal str As String) As PSCUPDPresets
            If String.IsNullOrEmpty(str) Then
                Return New PSCUPDPresets
            End If
            ' Same 61-character minimum as the other classes; shorter text yields a new default
            ' object.
            If str.Length < SIZE Then
                Return New PSCUPDPresets
            End If

            RetainPresets = HPYesNoToBoolean(str.Substring(0, 1), False)
            FY = str.Substring(3, 2)
            ReportTitle = str.Substring(5, 30)

            Return Me
        End Function

        Public Function ParsePreset(ByVal str As String) As IPreset Implements IPreset.ParsePreset
            Return Parse(str)
        End Function

        Public Function ConvertToString() As String Implements IPreset.ConvertToString
            Return ToString()
        End Function

        ''' <summary>
        ''' Called both by ClearAllPresets and by ClearPreset("PSCUPD").
        ''' </summary>
        Public Sub ClearPreset() Implements IPreset.ClearPreset
            RetainPresets = False
            FY = Space(2)
            ReportTitle = Space(30)
        End Sub

    End Class
#End Region '#Region " PSCUPD Presets "

#Region " IPreset "

    ''' <summary>
    ''' The contract the dictionary relies on: ID keys both the dictionary and the saved setting,
    ''' ConvertToString and Description feed SavePresets, and ClearPreset serves both clear methods.
    ''' </summary>
    Public Interface IPreset
        ''' <summary>
        ''' In every shown implementation, the result is Me for an accepted record and a new default
        ''' object otherwise, so the returned reference may differ from the one called.
        ''' </summary>
        Function ParsePreset(ByVal str As String) As IPreset
        Sub ClearPreset()
        Function ConvertToString() As String
        ReadOnly Property ID() As String
        ''' <summary>
        ''' The minimum record length that parsing accepts, and the width that the written record is
        ''' padded to.
        ''' </summary>
        ReadOnly Property SIZE() As Integer
        ReadOnly Property Description() As String
    End Interface

#End Region

End Class
