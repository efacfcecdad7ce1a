' Get certificate and Get all certificates.
Public Class CertificateTests
    ''' <summary>
    ''' The exact altSecurityIdentities value the tests expect once a certificate has been fetched
    ''' for the user whose personal code it carries; the doubled quotes are one pair of quotes in
    ''' the value.
    ''' </summary>
    Private Const TestUserMapping As String = "X509:<I>C=EE,O=Test Certification Centre,CN=TEST ID-CARD CA<S>C=EE,O=ESTEID,OU=authentication,CN=""USER,TEST,47101010033"",SN=USER,G=TEST,SERIALNUMBER=47101010033"

    Public Sub New()
        ' Each test starts from freshly loaded directory data, because earlier tests write to it.
        ResetDirectory()
    End Sub

    <Fact>
    Public Sub GetCertificateReplacesTheListAndApplySavesIt()
        ' The script fetches the certificate, waits until the fetch has finished, prints the form,
        ' then applies and closes.
        Dim output As String() = RunForm("""" & UserPath("Test User") & """ user", "click:but_LaadiSert;wait:cert;show;click:button_apply;click:button_cancel")
        Assert.Equal({TestUserMapping}, Values(output, "LIST"))
        Assert.Equal("True", Value(output, "button_apply.Enabled"))
        Assert.Equal("Blocks", Value(output, "ProgressBar2"))
        ' Fetching must not leave a .cer file named after the user in the TEMP folder.
        Assert.False(IO.File.Exists(IO.Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "Test User.cer")))
        Assert.Equal({TestUserMapping}, Stored("Test User", "altSecurityIdentities"))
    End Sub

    <Fact>
    Public Sub GetCertificateWithoutACertificateKeepsTheList()
        Dim output As String() = RunForm("""" & UserPath("Jaan Tamm") & """ user", "click:but_LaadiSert;wait:cert;show;click:button_cancel")
        Assert.Contains("MSGBOX:StandardProject:Unable to bring certificate for this personal code: 38001010005", output)
        Assert.Equal({"X509:<I>C=EE,CN=Kept<S>CN=Jaan Tamm"}, Values(output, "LIST"))
    End Sub

    <Fact>
    Public Sub GetAllCertificatesMapsEveryUserWithACertificate()
        ' The bulk step calls Find_AD_Users on the domain root directly, once the tree has loaded.
        Dim output As String() = RunForm("""" & UserPath("Test User") & """ user", "wait:tree;bulk:LDAP://" & Server & "/DC=corp,DC=example;wait:bulk;show;click:button_cancel")
        ' Of the 6 users found, 4 carry a personal code and 2 gain a mapping; the others keep
        ' their single old mapping, and the user in the read-only unit stays without one.
        Assert.Equal("6", Value(output, "Label_users_found_number"))
        Assert.Equal("4", Value(output, "Label_personal_codes_number"))
        Assert.Equal("2", Value(output, "Label_Certificates_Added_Number"))
        Assert.Equal({TestUserMapping}, Stored("Test User", "altSecurityIdentities"))
        Assert.Single(Stored("Mari Maasikas", "altSecurityIdentities"))
        Assert.Equal({"X509:<I>C=EE,CN=Kept<S>CN=Jaan Tamm"}, Stored("Jaan Tamm", "altSecurityIdentities"))
        Assert.Equal({"X509:<I>C=EE,CN=Kept<S>CN=Short Code"}, Stored("Short Code", "altSecurityIdentities"))
        Assert.Equal({"X509:<I>C=EE,CN=Kept<S>CN=No Code"}, Stored("No Code", "altSecurityIdentities"))
        ' Empty means the read gave no values or failed with a COMException, which Stored turns
        ' into an empty array.
        Assert.Empty(Stored("Locked User", "altSecurityIdentities", ReadOnlyOu))
    End Sub

    <Fact>
    Public Sub GetAllCertificatesWarnsForAUserNode()
        ' Selecting a user node instead of a container before clicking the bulk button must give a
        ' warning box rather than a run.
        Dim output As String() = RunForm("""" & UserPath("Test User") & """ user", "wait:tree;tab:_tab_main_TabPage2;select:cn=Jaan Tamm,ou=Testing,ou=Company,ou=Users,ou=Org,dc=corp,dc=example;click:Button2_Bulk_Cert;show;click:button_cancel")
        Assert.Contains(output, Function(l) l.StartsWith("MSGBOX:Warning!:Please select from the following: "))
    End Sub
End Class
