''' <summary>
''' Tests the shared conversion helpers. DBNull gives the caller's default or a fixed fallback, and
''' so does Nothing for NullToString and NullToInteger. Values that cannot be converted also give
''' the default. Convertible values follow Visual Basic's rounding and parsing rules. It also checks
''' that UtcNowForDBInsert reads the UTC clock with its Kind cleared.
''' </summary>
Public Class ConversionTests

    <Fact>
    Public Sub NothingAndDBNullGiveTheDefault()
        Assert.True(NullToBool(DBNull.Value, True))
        ' Nothing is not DBNull: CBool turns it into False, whatever the default.
        Assert.False(NullToBool(Nothing, True))
        Assert.Equal("d", NullToString(DBNull.Value, "d"))
        Assert.Equal("d", NullToString(Nothing, "d"))
        Assert.Equal(7, NullToInteger(DBNull.Value, 7))
        Assert.Equal(7, NullToInteger(Nothing, 7))
        ' These helpers take no default argument, so DBNull gives INVALID_ID, Date.MinValue and
        ' False.
        Assert.Equal(INVALID_ID, NullToInt(DBNull.Value))
        Assert.Equal(1.5, NullToDouble(DBNull.Value, 1.5))
        Assert.Equal(Date.MinValue, NullToDate(DBNull.Value))
        Assert.False(NullToBoolean(DBNull.Value))
    End Sub

    <Fact>
    Public Sub UnconvertibleValuesGiveTheDefault()
        Assert.True(NullToBool("yes", True))
        Assert.Equal(7, NullToInteger("abc", 7))
        ' 3000000000 is above Integer's maximum of 2,147,483,647, so the failed conversion gives
        ' the default 7.
        Assert.Equal(7, NullToInteger(3000000000L, 7))
        Assert.Equal(Date.MinValue, NullToDate("not a date"))
        Assert.False(NullToBoolean("yes"))
    End Sub

    <Fact>
    Public Sub ConvertibleValuesAreConverted()
        Assert.True(NullToBool("True"))
        Assert.Equal("12", NullToString(12))
        ' CInt rounds half to even.
        Assert.Equal(2, NullToInteger(2.5))
        Assert.Equal(4, NullToInteger(3.5))
        ' Val reads only the leading number, and text with none gives 0, not the default.
        Assert.Equal(12.0, NullToDouble("12abc", 5.0))
        Assert.Equal(0.0, NullToDouble("abc", 5.0))
        Assert.Equal(New Date(2024, 2, 29), NullToDate("2024-02-29"))
    End Sub

    <Fact>
    Public Sub UtcNowForDBInsertIsTheUtcClockWithKindUnspecified()
        Dim before = Date.UtcNow
        Dim dt = UtcNowForDBInsert()
        Assert.Equal(DateTimeKind.Unspecified, dt.Kind)
        ' Ticks ignore Kind, so the Unspecified result can be compared with the UTC readings taken
        ' before and after.
        Assert.InRange(dt.Ticks, before.Ticks, Date.UtcNow.Ticks)
    End Sub

End Class
