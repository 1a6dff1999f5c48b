''' <summary>
''' Drives the grid of the hosted issue limit page through PageClient. Each test seeds its own item
''' code, loads it, clicks footer, row and save buttons, then checks rendered labels, hidden mode
''' fields and stored rows. Row and Cell indexes count data rows from zero, while lblID shows a
''' serial number from one. The assertions rely on OU01, OU02 and OU03 showing as Main Pharmacy,
''' Emergency Pharmacy and Ward Store, with the nth seeded outlet holding 10 times n in every month.
''' </summary>
Public Class GridTests
    ''' <summary>
    ''' Seeds three outlets and presses Load, so the grid shows data rows 0 to 2.
    ''' </summary>
    Private Shared Function Loaded(ByVal itemCode As String) As PageClient
        Seed(itemCode, "OU01", "OU02", "OU03")
        Dim _page As New PageClient(itemCode)
        _page.Click("btnLoad")
        Return _page
    End Function

    ''' <summary>
    ''' The hidden field carries the outlet code that ends up stored; the text box holds only the
    ''' shown name.
    ''' </summary>
    Private Shared Sub FillFooter(ByVal page As PageClient, ByVal quantity As String)
        page.SetField("txtOutletFoot", "Outpatient Pharmacy")
        page.SetField("hdnOutletFoot", "OU04")
        For Each _month In {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
            page.SetField("txt" & _month & "Foot", quantity)
        Next
    End Sub

    <Fact>
    Public Sub AddAppendsTheRowAndSaveWritesIt()
        Dim _page = Loaded("T-ADD")
        FillFooter(_page, "8")
        _page.Click("btn_Add")
        Assert.Equal("4", _page.Cell(3, "lblID"))
        Assert.Equal("Outpatient Pharmacy", _page.Cell(3, "lblOutlet"))
        Assert.Equal("8", _page.Cell(3, "lblDec"))
        ' An added row is marked SaveNew while loaded rows keep an empty mode, which is why only
        ' the added row is written as new.
        Assert.Equal("SaveNew", _page.Field(PageClient.Row(3) & "hdnGrdMode"))
        Assert.Equal("", _page.Field(PageClient.Row(0) & "hdnGrdMode"))
        _page.Click(PageClient.Row(3) & "btn_Edit")
        _page.SetField(PageClient.Row(3) & "txtJan", "9")
        _page.Click(PageClient.Row(3) & "btn_Update")
        ' Editing a row that is not yet stored keeps SaveNew rather than switching to Update. So
        ' the save inserts it with January 9 and every other month 8.
        Assert.Equal("SaveNew", _page.Field(PageClient.Row(3) & "hdnGrdMode"))
        _page.Click("btSave")
        Assert.Equal("OU04:9,8,8,8,8,8,8,8,8,8,8,8", Stored("T-ADD")(3))
    End Sub

    <Fact>
    Public Sub AddWarnsAndLeavesTheGridWhenTheItemOrTheOutletIsNotPickedOrAMonthIsMissing()
        Dim _page = Loaded("T-ADDW")
        FillFooter(_page, "8")
        ' Each warning case starts from a fully filled footer and blanks one input, so the message
        ' shown comes from that input alone.
        _page.SetField("hdnOutletFoot", "")
        _page.Click("btn_Add")
        Assert.True(_page.HasScript("ShowError('Warning','Please Select Outlet');"))
        FillFooter(_page, "8")
        _page.SetField("txtJunFoot", "")
        _page.Click("btn_Add")
        Assert.True(_page.HasScript("ShowError('Warning','Quantity must be greater than zero');"))
        FillFooter(_page, "8")
        _page.SetField("hdnItemcode", "")
        _page.Click("btn_Add")
        Assert.True(_page.HasScript("ShowError('Warning','Please Select Item');"))
        Assert.Equal("Ward Store", _page.Cell(2, "lblOutlet"))
        ' None of the rejected clicks added a fourth row.
        Assert.Null(_page.Cell(3, "lblOutlet"))
    End Sub

    <Fact>
    Public Sub EditOpensOnlyThatRow()
        Dim _page = Loaded("T-EDIT")
        _page.Click(PageClient.Row(1) & "btn_Edit")
        Assert.Equal("20", _page.Field(PageClient.Row(1) & "txtJan"))
        Assert.Equal("Emergency Pharmacy", _page.Field(PageClient.Row(1) & "txtOutlet"))
        ' Only the clicked row renders text boxes; the other rows keep labels, so Field finds no
        ' txtJan there.
        Assert.Null(_page.Field(PageClient.Row(0) & "txtJan"))
        Assert.Null(_page.Field(PageClient.Row(2) & "txtJan"))
        Assert.Equal("10", _page.Cell(0, "lblJan"))
    End Sub

    <Fact>
    Public Sub UpdateShowsTheNewValuesAndSaveWritesThem()
        Dim _page = Loaded("T-UPD")
        _page.Click(PageClient.Row(1) & "btn_Edit")
        _page.SetField(PageClient.Row(1) & "txtJan", "99")
        _page.Click(PageClient.Row(1) & "btn_Update")
        Assert.Equal("99", _page.Cell(1, "lblJan"))
        Assert.Equal("Update", _page.Field(PageClient.Row(1) & "hdnGrdMode"))
        _page.Click("btSave")
        ' Only OU02's January changed; the other rows keep their seeded values.
        Assert.Equal({"OU01:10,10,10,10,10,10,10,10,10,10,10,10", "OU02:99,20,20,20,20,20,20,20,20,20,20,20", "OU03:30,30,30,30,30,30,30,30,30,30,30,30"}, Stored("T-UPD"))
    End Sub

    <Fact>
    Public Sub CancelLeavesEditModeAndShowsTheStoredValues()
        Dim _page = Loaded("T-CANCEL")
        _page.Click(PageClient.Row(1) & "btn_Edit")
        _page.SetField(PageClient.Row(1) & "txtJan", "99")
        _page.Click(PageClient.Row(1) & "btn_Cancel")
        Assert.Null(_page.Field(PageClient.Row(1) & "txtJan"))
        Assert.Equal("20", _page.Cell(1, "lblJan"))
    End Sub

    <Fact>
    Public Sub DeleteThenSaveRemovesOnlyThatRow()
        Dim _page = Loaded("T-DEL")
        _page.Click(PageClient.Row(1) & "btn_Del")
        ' Deleting hides the row's labels but keeps its place, so Ward Store stays at index 2 and
        ' later row names do not shift.
        Assert.Null(_page.Cell(1, "lblOutlet"))
        Assert.Equal("Ward Store", _page.Cell(2, "lblOutlet"))
        _page.Click("btSave")
        Assert.Equal({"OU01:10,10,10,10,10,10,10,10,10,10,10,10", "OU03:30,30,30,30,30,30,30,30,30,30,30,30"}, Stored("T-DEL"))
    End Sub

    <Fact>
    Public Sub EditAfterADeleteOpensTheClickedRow()
        Dim _page = Loaded("T-DELEDIT")
        _page.Click(PageClient.Row(1) & "btn_Del")
        ' Row 2 is still Ward Store after row 1 was deleted, so the edit must open that row and
        ' not a neighbour.
        _page.Click(PageClient.Row(2) & "btn_Edit")
        Assert.Equal("Ward Store", _page.Field(PageClient.Row(2) & "txtOutlet"))
        Assert.Equal("30", _page.Field(PageClient.Row(2) & "txtJan"))
    End Sub
End Class
