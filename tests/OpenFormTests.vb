''' <summary>Opening the form for an admitted patient, behind the session check.</summary>
Public Class OpenFormTests
    Private Const Form As String = "/src/BloodRequest.aspx?Pt_No=P0001&EditVal=&Cmodule="

    <Fact>
    Public Sub OpensTheFormFilledForAnAdmittedPatient()
        Dim client As New FormClient
        ' Lower-case ns is appended here, and the blank registration and room fields near the end
        ' of this test depend on that, while hidCmodule still comes back as upper-case NS.
        client.Get(Form & "ns")
        Assert.Equal("Anita Thomas", client.Value("txtPatientName"))
        ' Expects the age for a birthday of 12 April 1986: on 11 April 2030 it is 2030 - 1986 - 1
        ' = 43, and from 12 April it is 44.
        Assert.Equal(CStr(Today.Year - 1986 - If(Today < New Date(Today.Year, 4, 12), 1, 0)), client.Value("txtAge"))
        Assert.Equal("Female", client.Value("txtGender"))
        Assert.Equal("A+", client.Value("txtBloodGroup"))
        Assert.Equal("BG1", client.Value("hidBloodGroup"))
        Assert.Equal("3-01", client.Value("txtWardorRoomNo"))
        Assert.Equal("B301", client.Value("hidWardorRoomNo"))
        Assert.Equal("IP26-0101", client.Value("hidIPno"))
        Assert.Equal("Post partum haemorrhage", client.Value("txtIndication"))
        Assert.Equal("RS1", client.Value("hidIndication"))
        Assert.Contains("background-color:Yellow", client.Html)
        Assert.Equal("Dr. Meera Nair,Obstetrics", client.Value("txtDoctor"))
        Assert.Equal("DR01", client.Value("hidDoctor"))
        Assert.Equal("NS", client.Value("hidCmodule"))
        ' Compared with the test machine's own clock, so the form is expected to stamp the current
        ' date in day-first order.
        Assert.Equal(Date.Now.ToString("dd/MM/yyyy"), client.Value("hidCdate"))
        ' Any whitespace may sit between the table cells, so only the order of the two dates and
        ' the bag number is fixed.
        Assert.Matches("10/12/2026\s*</td>\s*<td>\s*10/12/2026\s*</td>\s*<td>\s*BAG-2026-0457", client.Html)
        ' Only Cmodule=NS, exactly, fills the registration number and the room.
        Assert.Equal("", client.Value("txtdocregno"))
        Assert.Equal("", client.Value("txtRoom"))
        Assert.Contains("btnRegClose", client.Html)
        ' Without EditVal in the query string the form still opens, with no edit flag.
        client.Get("/src/BloodRequest.aspx?Pt_No=P0001&Cmodule=NS")
        Assert.Equal("Anita Thomas", client.Value("txtPatientName"))
        Assert.Equal("", client.Value("hidEditval"))
    End Sub

    <Fact>
    Public Sub NsModuleFillsRegistrationAndRoomAndTitleHideRemovesClose()
        Dim client As New FormClient
        client.Get(Form & "NS&TitleHide=1")
        Assert.Equal("TCMC-40211", client.Value("txtdocregno"))
        Assert.Equal("Ward 3 - Female", client.Value("txtRoom"))
        ' Looks for the element's id attribute rather than the bare text btnRegClose.
        Assert.DoesNotContain("id=""btnRegClose""", client.Html)
    End Sub

    <Fact>
    Public Sub WithoutASessionTheBrowserSignsInAndComesBack()
        ' Passing Nothing starts the client with no session, unlike the default constructor used
        ' in the other tests.
        Dim client As New FormClient(Nothing)
        client.Get(Form & "NS")
        ' The sign-in stub must carry the form's address in ReturnUrl, which the SignIn step below
        ' follows back to the form with its query string.
        Assert.Contains("/stubs/SignIn.aspx?ReturnUrl=", client.Url)
        Assert.DoesNotContain("Anita Thomas", client.Html)
        client.SignIn("H1")
        Assert.Contains("/src/BloodRequest.aspx?Pt_No=P0001", client.Url)
        Assert.Equal("Anita Thomas", client.Value("txtPatientName"))
    End Sub
End Class
