Imports Xunit

''' <summary>The parsing and conversion rules the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' The underscore in Fast_Mode checks that CEnum matches a name written with a space instead.
    ''' </summary>
    Private Enum Speed
        Slow_Mode
        Fast_Mode
    End Enum

    <Fact>
    Public Sub FirmwareVersionIsParsedFromTheReply()
        ' The text after the "V" is returned. A reply without it comes back trimmed of its CR LF,
        ' and an empty reply gives "N/A".
        Assert.Equal("1.02", ParsePrairieFirmwareVersion("Quad GaAsP Controller V1.02"))
        Assert.Equal("Rev B", ParsePrairieFirmwareVersion("Rev B" & vbCr & vbLf))
        Assert.Equal("N/A", ParsePrairieFirmwareVersion(""))
    End Sub

    <Fact>
    Public Sub CEnumMatchesNamesSpacesDescriptionsAndNumbers()
        Assert.Equal(SwitchState.On, CEnum(Of SwitchState)("on"))
        Assert.Equal(Speed.Fast_Mode, CEnum(Of Speed)("fast mode"))
        Assert.Equal(CommandTerminatorEnum.Cr, CEnum(Of CommandTerminatorEnum)("carriage return"))
        ' Numeric text is accepted as well as names and descriptions.
        Assert.Equal(PVSynchronizedTriggerMode.TTLCount, CEnum(Of PVSynchronizedTriggerMode)("28.4"))
    End Sub

    <Fact>
    Public Sub CEnumFailsOrGivesTheDefault()
        Assert.Equal("Dim is not a member of SwitchState.", Assert.Throws(Of Exception)(Function() CEnum(Of SwitchState)("Dim")).Message)
        ' Empty text, and a number no member has, return the given default instead of throwing.
        Assert.Equal(SwitchState.On, CEnum(Of SwitchState)("", SwitchState.On))
        Assert.Equal(SwitchState.On, CEnum(Of SwitchState)("99999999999", SwitchState.On))
        Dim value As SwitchState
        ' The ByRef overload reports an unknown name by returning False and still sets the value
        ' to the default.
        Assert.False(CEnum(Of SwitchState)(value, "Dim", SwitchState.On))
        Assert.Equal(SwitchState.On, value)
    End Sub

    <Fact>
    Public Sub EnumsAreNamedByTheirDescriptions()
        ' The description is returned, not the member name; the value can be given as a plain
        ' integer.
        Assert.Equal("Start with external trigger (Trig In)", EnumToString(Of PVSynchronizedTriggerMode)(30))
        Assert.Equal("Maintenance", EnumToString(Of PVActivityTypeEnum)(PVActivityTypeEnum.Maintenance))
        Assert.Equal({"Carriage Return Line Feed", "Carriage Return", "Line Feed"}, EnumToStringArray(Of CommandTerminatorEnum)())
    End Sub
End Class
