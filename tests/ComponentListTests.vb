''' <summary>The component list's Add, Edit, Delete and Clear icons, and its look-up.</summary>
Public Class ComponentListTests
    ''' <summary>
    ''' Patient P0001 with an empty EditVal opens the form for a new request.
    ''' </summary>
    Private Const Form As String = "/src/BloodRequest.aspx?Pt_No=P0001&EditVal=&Cmodule=NS"

    Private Shared Function OpenForm() As FormClient
        Dim client As New FormClient
        client.Get(Form)
        Return client
    End Function

    <Fact>
    Public Sub AddRowListsEntriesAndKeepsTheHistoryTicked()
        Dim client = OpenForm()
        ' The history checkbox and remarks are posted in the same Add click as the footer. The
        ' test can then check they survive the postback.
        Dim entry = client.Footer("RBC", "C01", "Washed", "T03", "2")
        entry("chkTransfusionInfo") = "on"
        entry("txtTransfusionRemarks") = "Two units in 2024"
        client.Click(client.FieldName("$imgAdd"), entry)
        client.AddRow("FFP", "C02", "", "", "1")
        Assert.Empty(client.Warnings())
        ' Rows come back as "SL no:name|type|pints"; FFP has no type, hence the empty middle part.
        Assert.Equal({"1:RBC|Washed|2", "2:FFP||1"}, client.Rows())
        Assert.True(client.Checked("chkTransfusionInfo"))
        Assert.Equal("Two units in 2024", client.Value("txtTransfusionRemarks"))
        Assert.Contains("$('#txtTransfusionRemarks').removeAttr('disabled');", client.Html)
    End Sub

    <Fact>
    Public Sub AddRowRefusesEachBadEntryWithItsOwnWarning()
        Dim client = OpenForm()
        client.AddRow("RBC", "C01", "Washed", "T03", "2")
        ' Each case pairs footer input with the single warning expected. The last case shows that
        ' a second RBC is refused even with a different type.
        Dim refusals = {({"", "", "", "", "1"}, "Component name cannot be blank"),
                        ({"RBC", "C01", "", "", "1"}, "Type cannot be blank if Component is RBC"),
                        ({"FFP", "C02", "", "", ""}, "No. of Pints cannot be blank"),
                        ({"RBC", "C01", "Leucodepleted", "T02", "1"}, "Component already added")}
        For Each refusal In refusals
            Dim e = refusal.Item1
            ' Reloading gives a fresh form, so each refusal is checked against exactly one RBC
            ' row.
            client.Get(Form)
            client.AddRow("RBC", "C01", "Washed", "T03", "2")
            client.AddRow(e(0), e(1), e(2), e(3), e(4))
            ' A refusal must show only its own warning and leave the list as it was.
            Assert.Equal({refusal.Item2}, client.Warnings())
            Assert.Equal({"1:RBC|Washed|2"}, client.Rows())
        Next
    End Sub

    <Fact>
    Public Sub EditRowFillsTheFooterAndAddUpdatesThatRowInPlace()
        Dim client = OpenForm()
        client.AddRow("RBC", "C01", "Washed", "T03", "2")
        client.AddRow("FFP", "C02", "", "", "1")
        ' FieldNames keeps page order, so index 0 is the first row's Edit icon.
        client.Click(client.FieldNames("$imgEdit")(0))
        ' Footer with empty values is used only for its keys, the footer field names in the order
        ' Footer builds them.
        Dim footer = client.Footer("", "", "", "", "")
        Assert.Equal("RBC", client.Value(footer.Keys(0)))
        Assert.Equal("C01", client.Value(footer.Keys(1)))
        Assert.Equal("Washed", client.Value(footer.Keys(2)))
        Assert.Equal("2", client.Value(footer.Keys(4)))
        ' After Edit, Add replaces row 1 in place; the list still has two rows and FFP keeps its
        ' number.
        client.AddRow("RBC", "C01", "Leucodepleted", "T02", "3")
        Assert.Empty(client.Warnings())
        Assert.Equal({"1:RBC|Leucodepleted|3", "2:FFP||1"}, client.Rows())
    End Sub

    <Fact>
    Public Sub DeleteRowKeepsTheOthersRenumbered()
        Dim client = OpenForm()
        client.AddRow("RBC", "C01", "Washed", "T03", "2")
        client.AddRow("FFP", "C02", "", "", "1")
        client.AddRow("Platelets", "C03", "", "", "4")
        ' Index 1 deletes the FFP row; Platelets moves up from 3 to 2.
        client.Click(client.FieldNames("$imgDelete")(1))
        Assert.Equal({"1:RBC|Washed|2", "2:Platelets||4"}, client.Rows())
    End Sub

    <Fact>
    Public Sub LookUpOffersComponentsAndRbcTypesWithTheirCodes()
        Dim client As New FormClient
        ' The look-up's JSON must carry the description as label and the code as value.
        Assert.Contains("{""label"":""RBC"",""value"":""C01""}", client.Get("/src/BloodLookup.ashx?list=components"))
        Assert.Contains("{""label"":""Washed"",""value"":""T03""}", client.Get("/src/BloodLookup.ashx?list=types"))
    End Sub

    <Fact>
    Public Sub ClearRowsEmptiesTheFooter()
        Dim client = OpenForm()
        Dim footer = client.Footer("FFP", "C02", "", "", "3")
        ' The footer values are posted together with the Clear click, so the test sees whether
        ' Clear empties fields that were actually filled.
        client.Click(client.FieldName("$ImageBtnClear"), footer)
        For Each name In {footer.Keys(0), footer.Keys(2), footer.Keys(4)}
            Assert.Equal("", client.Value(name))
        Next
    End Sub
End Class
