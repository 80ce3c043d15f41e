' Stand-in for the framework's record classes. Each record is one fixed-width text layout (the same
' for every ServerDataType); the stand-in server's data files hold records in the same layouts.
Imports System.Globalization
Imports System.Reflection

Namespace TELTANORSystem.TELTANORNetBase

    ''' <summary>A master-file record that the XDS stand-in can hand out.</summary>
    Public Interface IMasterfileRetriever
    End Interface

    ''' <summary>The fixed-width layout of a record class.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class LayoutAttribute
        Inherits Attribute
        ''' <summary>
        ''' A record class is described by its Layout text, and FixedRecord reads that text by
        ''' reflection. Fields splits it on "|" and splits each spec on a space or "*" to get the
        ''' field, its width and its array count. Size adds width times count, with a count of at
        ''' least one, so PROG_OPTION is 2+6+50=58 wide, and the three 20-element arrays of
        ''' M_PC_BONUS_CODE alone take 4*20+9*20+4*20=340. The generic constructor calls Clear,
        ''' which sets string fields to spaces and numeric fields to zero. Fill pads the text to
        ''' Size and reads it in slices, and a number that fails to parse becomes zero. AsString
        ''' writes the fields back, cutting strings on the right and keeping only the rightmost
        ''' characters of numbers.
        ''' </summary>
        Public ReadOnly Fields As String
        Public Sub New(fields As String)
            Me.Fields = fields
        End Sub
    End Class

    ''' <summary>
    ''' Reads and writes the public fields named in Layout ("Field width" or "Field width*count" for an
    ''' array), in that order. String fields are left-aligned; numeric fields are right-aligned text.
    ''' </summary>
    Public MustInherit Class FixedRecord
        Implements IMasterfileRetriever

        Private ReadOnly Property Layout As String
            Get
                Return CType(Attribute.GetCustomAttribute(Me.GetType, GetType(LayoutAttribute)), LayoutAttribute).Fields
            End Get
        End Property

        Private Iterator Function Fields() As IEnumerable(Of Tuple(Of FieldInfo, Integer, Integer))
            For Each spec As String In Layout.Split("|"c)
                Dim parts() As String = spec.Trim.Split(" "c, "*"c)
                Yield Tuple.Create(Me.GetType.GetField(parts(0)), CInt(parts(1)), If(parts.Length > 2, CInt(parts(2)), 0))
            Next
        End Function

        Public ReadOnly Property Size As Integer
            Get
                Return Fields.Sum(Function(f) f.Item2 * Math.Max(1, f.Item3))
            End Get
        End Property

        Protected Sub Clear()
            For Each f In Fields()
                If f.Item3 > 0 Then
                    Dim arr As Array = Array.CreateInstance(f.Item1.FieldType.GetElementType, f.Item3)
                    For i As Integer = 0 To f.Item3 - 1
                        arr.SetValue(Blank(f.Item1.FieldType.GetElementType, f.Item2), i)
                    Next
                    f.Item1.SetValue(Me, arr)
                Else
                    f.Item1.SetValue(Me, Blank(f.Item1.FieldType, f.Item2))
                End If
            Next
        End Sub

        Private Shared Function Blank(t As Type, width As Integer) As Object
            If t Is GetType(String) Then Return Space(width)
            Return Convert.ChangeType(0, t)
        End Function

        Private Shared Function Read(t As Type, text As String) As Object
            If t Is GetType(String) Then Return text
            Dim value As Decimal = 0
            Decimal.TryParse(text.Trim, NumberStyles.Number, CultureInfo.InvariantCulture, value)
            Return Convert.ChangeType(value, t)
        End Function

        Private Shared Function Write(value As Object, width As Integer) As String
            If TypeOf value Is String OrElse value Is Nothing Then Return If(CStr(value), "").PadRight(width).Substring(0, width)
            Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            Return text.PadLeft(width).Substring(Math.Max(0, text.Length - width), width)
        End Function

        ''' <summary>Fills this record from text in the layout; short text reads as blanks.</summary>
        Protected Sub Fill(text As String)
            text = If(text, "").PadRight(Size)
            Dim pos As Integer = 0
            For Each f In Fields()
                If f.Item3 > 0 Then
                    Dim t As Type = f.Item1.FieldType.GetElementType
                    Dim arr As Array = Array.CreateInstance(t, f.Item3)
                    For i As Integer = 0 To f.Item3 - 1
                        arr.SetValue(Read(t, text.Substring(pos, f.Item2)), i)
                        pos += f.Item2
                    Next
                    f.Item1.SetValue(Me, arr)
                Else
                    f.Item1.SetValue(Me, Read(f.Item1.FieldType, text.Substring(pos, f.Item2)))
                    pos += f.Item2
                End If
            Next
        End Sub

        Public Function AsString(ByVal dataType As String) As String
            Dim sb As New Text.StringBuilder
            For Each f In Fields()
                If f.Item3 > 0 Then
                    For Each v As Object In CType(f.Item1.GetValue(Me), Array)
                        sb.Append(Write(v, f.Item2))
                    Next
                Else
                    sb.Append(Write(f.Item1.GetValue(Me), f.Item2))
                End If
            Next
            Return sb.ToString
        End Function

        ''' <summary>The text of the first field: the key of a master-file record.</summary>
        Friend Function Key() As String
            Return AsString("").Substring(0, Fields.First.Item2)
        End Function

        ''' <summary>A new record of the same type read from text.</summary>
        Public Function Parse(text As String) As FixedRecord
            Dim r As FixedRecord = CType(Activator.CreateInstance(Me.GetType), FixedRecord)
            r.Fill(text)
            Return r
        End Function

    End Class

    Public MustInherit Class FixedRecord(Of T As {FixedRecord(Of T), New})
        Inherits FixedRecord

        Public Sub New()
            Clear()
        End Sub

        Public Function FromString(ByVal text As String, ByVal dataType As String) As T
            Return CType(Parse(text), T)
        End Function

        Public Shared Function GetSize(ByVal dataType As String) As Integer
            Return New T().Size
        End Function

    End Class

End Namespace

Namespace TELTANORSystem.Databases.PERPAY

    <TELTANORNetBase.Layout("DiNo 2|ProgName 6|ParmData 50")>
    Public Class PROG_OPTION
        Inherits TELTANORNetBase.FixedRecord(Of PROG_OPTION)
        Public DiNo As String
        Public ProgName As String
        Public ParmData As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal dummy As String)
        End Sub
    End Class

    <TELTANORNetBase.Layout("No 2|Name 30")>
    Public Class DISTRICT
        Inherits TELTANORNetBase.FixedRecord(Of DISTRICT)
        Public No As String
        Public Name As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal dummy As String)
        End Sub
    End Class

    <TELTANORNetBase.Layout("DiNo 2|ParmData 100")>
    Public Class M_FIELD_DEF
        Inherits TELTANORNetBase.FixedRecord(Of M_FIELD_DEF)
        Public DiNo As String
        Public ParmData As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal dummy As String)
        End Sub
    End Class

    <TELTANORNetBase.Layout("MbcDiNo 2|MbcYrNo 2|MbcCode 4|MbcName 30|MbcStubName 10|MbcAbbr 4|MbcDPFlag 1|MbcAmount 10|MbcFteFactor 1|MbcRetLoadFlag 1|MbcRateType 1|MbcManualFlag 1|MbcLoadPcFlag 1|MbcRetLoadPc 1|MbcRetLoadCc 1|MbcRfuFlag9 1|MbcRfuFlag10 1")>
    Public Class M_BONUS_CODE
        Inherits TELTANORNetBase.FixedRecord(Of M_BONUS_CODE)
        Public MbcDiNo As String
        Public MbcYrNo As String
        Public MbcCode As String
        Public MbcName As String
        Public MbcStubName As String
        Public MbcAbbr As String
        Public MbcDPFlag As String
        Public MbcAmount As Decimal
        Public MbcFteFactor As String
        Public MbcRetLoadFlag As String
        Public MbcRateType As String
        Public MbcManualFlag As String
        Public MbcLoadPcFlag As String
        Public MbcRetLoadPc As String
        Public MbcRetLoadCc As String
        Public MbcRfuFlag9 As String
        Public MbcRfuFlag10 As String
    End Class

    <TELTANORNetBase.Layout("MpbDiNo 2|MpbYrNo 2|MpbCode 4|MpbName 30|MpbAbbr 4|MpbType 4|MpbRule 1|MpbDPFlag 1|MpbClassFlag 1|MpbUseFteFlag 1|MpbProrateFlag 1|MpbInclInHistFlag 1|MpbFlagsRfu 5|MpbPayrollLoadFlag 1|MpbLoadPayType 2|MpbDefPayBonusCode 4|MpbLevel 4*20|MpbAmount 9*20|MpbLevelBonusCode 4*20")>
    Public Class M_PC_BONUS_CODE
        Inherits TELTANORNetBase.FixedRecord(Of M_PC_BONUS_CODE)
        Public MpbDiNo As String
        Public MpbYrNo As String
        Public MpbCode As String
        Public MpbName As String
        Public MpbAbbr As String
        Public MpbType As String
        Public MpbRule As String
        Public MpbDPFlag As String
        Public MpbClassFlag As String
        Public MpbUseFteFlag As String
        Public MpbProrateFlag As String
        Public MpbInclInHistFlag As String
        Public MpbFlagsRfu As String
        Public MpbPayrollLoadFlag As String
        Public MpbLoadPayType As String
        Public MpbDefPayBonusCode As String
        Public MpbLevel() As String
        Public MpbAmount() As Decimal
        Public MpbLevelBonusCode() As String
    End Class

End Namespace

Namespace TELTANORSystem.Databases.GLDSYS

    <TELTANORNetBase.Layout("DistNo 3|FY 4|Name 30")>
    Public Class DISTRICT
        Inherits TELTANORNetBase.FixedRecord(Of DISTRICT)
        Public DistNo As String
        Public FY As String
        Public Name As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal dummy As String)
        End Sub
    End Class

End Namespace
