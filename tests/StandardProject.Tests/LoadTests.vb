' Loading a user, personal code entry and the AD tree.
Public Class LoadTests
    Public Sub New()
        ' Reloads the directory data, since other tests change it.
        ResetDirectory()
    End Sub

    <Fact>
    Public Sub ShowsTheUserAndLoadsTheTree()
        ' Waiting for the tree before switching tab and printing makes SELECTED, ProgressBar1 and
        ' the bulk button reflect a finished load.
        Dim output As String() = RunForm("""" & UserPath("Test User") & """ user", "wait:tree;tab:_tab_main_TabPage2;show;click:button_cancel")
        Assert.Equal("ID-login Util - Test User", Value(output, "TITLE"))
        Assert.Equal("Test User", Value(output, "TAB"))
        Assert.Equal("47101010033", Value(output, "CODE"))
        ' LIST holds the user's current mappings, one printed line per entry.
        Assert.Equal({"X509:<I>C=EE,O=Old CA,CN=Old Issuer<S>C=EE,CN=Old Subject"}, Values(output, "LIST"))
        Assert.Equal("CN=Test User," & Testing, Value(output, "text_ldapPath"))
        ' The dates are parsed back from the text boxes, so the check does not depend on the
        ' display format.
        Assert.Equal(#12/30/2024#, Date.Parse(Value(output, "text_lastLogonTimestamp")))
        ' pwdLastSet is a file time, so the expected value is built with Date.FromFileTime, in
        ' local time, as the ADSI PasswordLastChanged gives it.
        Assert.Equal(Date.FromFileTime(133750000000000000), Date.Parse(Value(output, "text_passwordLastChanged")))
        Assert.Equal("False", Value(output, "button_apply.Enabled"))
        ' The tree selects the domain root and stops the progress bar; the Light tab shows memo and frame.
        Assert.Equal("dc=corp,dc=example", Value(output, "SELECTED").ToLower())
        Assert.Equal("Blocks", Value(output, "ProgressBar1"))
        Assert.Equal("True", Value(output, "Button2_Bulk_Cert.Enabled"))
        Assert.StartsWith("Get all certificates goes through every user", Value(output, "Label_Allusers_Memo"))
        Assert.Equal("True", Value(output, "Label_Allusers_Memo.Visible"))
        Assert.Equal("True", Value(output, "FRAME"))
    End Sub

    <Fact>
    Public Sub ShowsLastLogonFromTicksZeroAsUnknownAndNoPasswordChangeAsNever()
        ' 864000000000 ticks of 100 ns are one day after 1 Jan 1601.
        Dim output As String() = RunForm("""" & UserPath("Jaan Tamm") & """ user", "show;click:button_cancel")
        Assert.Equal(#1/2/1601#, Date.Parse(Value(output, "text_lastLogonTimestamp")))
        output = RunForm("""" & UserPath("Mari Maasikas") & """ user", "show;click:button_cancel")
        ' For the second user the fields show the words Unknown and Never instead of dates.
        Assert.Equal("Unknown", Value(output, "text_lastLogonTimestamp"))
        Assert.Equal("Never", Value(output, "text_passwordLastChanged"))
    End Sub

    <Fact>
    Public Sub ClosesOnATypeOtherThanUserAndOnAnObjectThatCannotBeBound()
        ' Any type other than user makes the program show a box and close; Take(1) checks that box
        ' is the first line printed, and no TIMEOUT shows the process ended on its own.
        Dim output As String() = RunForm("""" & UserPath("Test User") & """ group", "show")
        Assert.Equal({"MSGBOX:StandardProject:INVALID OR EMPTY TYPE: group"}, output.Take(1))
        Assert.DoesNotContain("TIMEOUT", output)
        ' A path to an entry that does not exist fails to bind and gives the bind error box.
        output = RunForm("""" & UserPath("Nobody") & """ user", "show")
        Assert.Equal({"MSGBOX:FAILED TO BIND:Object has been Moved, Renamed, Or Deleted"}, output.Take(1))
        Assert.DoesNotContain("TIMEOUT", output)
    End Sub

    <Fact>
    Public Sub FallsBackToTheFixedUserWithoutAnLdapPath()
        ' With a first argument that is not an LDAP path, the program falls back to a fixed user,
        ' whose title is checked.
        Dim output As String() = RunForm("somewhere user", "show;click:button_cancel")
        Assert.Equal("ID-login Util - Test User", Value(output, "TITLE"))
    End Sub

    <Fact>
    Public Sub PersonalCodeTakesDigitsAndDotsOnly()
        ' Typing a6.b into a box holding 12345 keeps only 6 and the dot, giving 123456.; Apply
        ' turns on once the code changes, and the colour is Red at both 5 and 7 characters.
        Dim output As String() = RunForm("""" & UserPath("Short Code") & """ user", "show;keys:a6.b;show;click:button_cancel")
        Assert.Equal({"12345", "123456."}, Values(output, "CODE"))
        Assert.Equal({"False", "True"}, Values(output, "button_apply.Enabled"))
        Assert.Equal({"Red", "Red"}, Values(output, "CODECOLOR"))
        ' Appending 678901 to 12345 gives 11 digits, and the colour turns Black.
        output = RunForm("""" & UserPath("Short Code") & """ user", "keys:678901;show;click:button_cancel")
        Assert.Equal("12345678901", Value(output, "CODE"))
        Assert.Equal("Black", Value(output, "CODECOLOR"))
    End Sub
End Class
