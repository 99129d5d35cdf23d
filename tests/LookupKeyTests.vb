''' <summary>
''' Checks that LookupKey behaves as a value over its five constructor arguments. Typed and Object
''' Equals, =, &lt;&gt; and GetHashCode all agree for two keys built the same way, and changing any
''' single argument, including setting a nullable one to Nothing, breaks equality. ToString is
''' compared against resource-string labels interleaved with the field values in constructor order.
''' </summary>
Public Class LookupKeyTests
    Private Shared ReadOnly Key As New LookupKey(UpdatePhase.Downloading, "pkg", 50, 10L, 20L)

    <Fact>
    Public Sub EqualKeysAgreeEverywhere()
        Dim same As New LookupKey(UpdatePhase.Downloading, "pkg", 50, 10L, 20L)

        Assert.True(Key.Equals(same))
        ' CObj sends the call to the Object overload of Equals, so both overloads are checked.
        Assert.True(Key.Equals(CObj(same)))
        Assert.True(Key = same)
        Assert.False(Key <> same)
        Assert.Equal(Key.GetHashCode(), same.GetHashCode())
    End Sub

    <Fact>
    Public Sub EachFieldTakesPartInEquality()
        Dim others As LookupKey() = {
            New LookupKey(UpdatePhase.Extracting, "pkg", 50, 10L, 20L),
            New LookupKey(UpdatePhase.Downloading, "other", 50, 10L, 20L),
            New LookupKey(UpdatePhase.Downloading, "pkg", Nothing, 10L, 20L),
            New LookupKey(UpdatePhase.Downloading, "pkg", 50, Nothing, 20L),
            New LookupKey(UpdatePhase.Downloading, "pkg", 50, 10L, 21L)
        }
        For Each other As LookupKey In others
            Assert.False(Key.Equals(other))
            Assert.False(Key = other)
            Assert.True(Key <> other)
        Next
        ' Nothing and an object of another type give False instead of throwing.
        Assert.False(Key.Equals(Nothing))
        Assert.False(Key.Equals("pkg"))
    End Sub

    <Fact>
    Public Sub ToStringListsTheFiveFieldsInOrder()
        Dim key As New LookupKey(UpdatePhase.Downloading, "pkg", Nothing, 10L, 20L)

        ' The Nothing third field prints as empty text, and the whole text closes with " }".
        Dim expected As String = String.Concat(
            ResourceStrings.GetString(1790377949), ResourceStrings.GetString(1790377232),
            ResourceStrings.GetString(1790377974), "Downloading",
            ResourceStrings.GetString(1790377977), "pkg",
            ResourceStrings.GetString(1790377876), "",
            ResourceStrings.GetString(1790377859), "10",
            ResourceStrings.GetString(1790377894), "20 }")
        Assert.Equal(expected, key.ToString())
    End Sub
End Class
