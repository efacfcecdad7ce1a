' Saving: Apply, OK and Cancel.
Public Class SaveTests
    Public Sub New()
        ' Reloads the directory data, since these tests write to it.
        ResetDirectory()
    End Sub

    <Fact>
    Public Sub ApplyWritesCodeAndMappingsThenReloads()
        ' "<3" replaces the last digit with 3; after Apply the program reloads, so CODE shows the
        ' stored value and Apply is disabled again, while both mappings are checked in the
        ' directory.
        Dim output As String() = RunForm("""" & UserPath("Mari Maasikas") & """ user", "keys:<3;click:button_apply;show;click:button_cancel")
        Assert.Equal({"48907050213"}, Stored("Mari Maasikas", "employeeNumber"))
        Assert.Equal({"X509:<I>C=EE,CN=First<S>CN=Mari One", "X509:<I>C=EE,CN=Second<S>CN=Mari Two"}, Stored("Mari Maasikas", "altSecurityIdentities"))
        Assert.Equal("48907050213", Value(output, "CODE"))
        Assert.Equal("False", Value(output, "button_apply.Enabled"))
    End Sub

    <Fact>
    Public Sub ApplyWithAnEmptyCodeRemovesIt()
        ' Five backspaces empty the five-digit code; Apply then removes employeeNumber and leaves
        ' the mapping as it was.
        RunForm("""" & UserPath("Short Code") & """ user", "keys:<<<<<;click:button_apply;click:button_cancel")
        Assert.Empty(Stored("Short Code", "employeeNumber"))
        Assert.Equal({"X509:<I>C=EE,CN=Kept<S>CN=Short Code"}, Stored("Short Code", "altSecurityIdentities"))
    End Sub

    <Fact>
    Public Sub ApplyReportsAccessDeniedAndOtherFailures()
        ' The user in the read-only unit cannot be written, so Apply shows the access-denied box
        ' and the stored code stays unchanged.
        Dim output As String() = RunForm("""" & UserPath("Locked User", ReadOnlyOu) & """ user", "keys:<5;click:button_apply;show;click:button_cancel")
        Assert.Contains("MSGBOX:ACCESS DENIED:Unable to Save Changes", output)
        Assert.Equal({"39001010004"}, Stored("Locked User", "employeeNumber", ReadOnlyOu))
        ' The directory refuses employeeNumber on an object that is not a user.
        output = RunForm("""" & UserPath("Plain Person") & """ user", "keys:5;click:button_apply;show;click:button_cancel")
        ' Other save failures give a box whose text carries the error after the colon.
        Assert.Contains(output, Function(l) l.StartsWith("MSGBOX:FAILED TO SAVE:Unable to Save Changes: "))
        Assert.Empty(Stored("Plain Person", "employeeNumber"))
    End Sub

    <Fact>
    Public Sub OkSavesAndEndsCancelEndsWithoutSaving()
        ' Cancel ends the program at once, so the later show never runs and nothing is printed; OK
        ' saves the edited code before ending.
        Dim output As String() = RunForm("""" & UserPath("Jaan Tamm") & """ user", "keys:<9;click:button_cancel;show")
        Assert.Empty(output)
        Assert.Equal({"38001010005"}, Stored("Jaan Tamm", "employeeNumber"))
        output = RunForm("""" & UserPath("Jaan Tamm") & """ user", "keys:<9;click:button_ok;show")
        Assert.Empty(output)
        Assert.Equal({"38001010009"}, Stored("Jaan Tamm", "employeeNumber"))
    End Sub
End Class
