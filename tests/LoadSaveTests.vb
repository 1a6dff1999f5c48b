<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LoadSaveTests
    <Fact>
    Public Sub OpensWithTheAddRowAndNoPlaceholderRow()
        ' A page with no item renders no placeholder data row. The footer then takes the name
        ' prefix that Row(1) produces, and no lblOutlet label appears.
        Dim _page As New PageClient()
        Assert.Contains("Outlet Monthly Issue Limit", _page.Html)
        Assert.True(_page.HasButton("btnLoad"))
        Assert.True(_page.HasButton("btSave"))
        Assert.True(_page.HasButton("btClose"))
        Assert.Contains("txtOutletFoot", _page.Html)
        Assert.True(_page.HasButton(PageClient.Row(1) & "btn_Add"))
        Assert.DoesNotContain("lblOutlet", _page.Html)
    End Sub

    <Fact>
    Public Sub LoadListsTheItemsLimits()
        Seed("T-LOAD", "OU01", "OU03")
        ' Only OU01 and OU03 are seeded. Rows follow outlet code order, numbered 1 and 2, and the
        ' second outlet holds 20.
        Dim _page As New PageClient("T-LOAD")
        _page.Click("btnLoad")
        Assert.Equal("1", _page.Cell(0, "lblID"))
        Assert.Equal("Main Pharmacy", _page.Cell(0, "lblOutlet"))
        Assert.Equal("10", _page.Cell(0, "lblJan"))
        Assert.Equal("2", _page.Cell(1, "lblID"))
        Assert.Equal("Ward Store", _page.Cell(1, "lblOutlet"))
        Assert.Equal("20", _page.Cell(1, "lblDec"))
        ' Exactly two data rows, so index 2 has no label.
        Assert.Null(_page.Cell(2, "lblOutlet"))
    End Sub

    <Fact>
    Public Sub LoadWarnsWhenNoItemIsPickedOrItHasNoLimits()
        Dim _page As New PageClient()
        ' Load with no item picked warns first. An item seeded with no outlets then warns that no
        ' data was found and renders no rows.
        _page.Click("btnLoad")
        Assert.True(_page.HasScript("ShowError('Warning','Please Select Item');"))
        Seed("T-NONE")
        _page = New PageClient("T-NONE")
        _page.Click("btnLoad")
        Assert.True(_page.HasScript("ShowError('Warning','No Data Found')"))
        Assert.DoesNotContain("lblOutlet", _page.Html)
    End Sub

    <Fact>
    Public Sub SaveAnswersAndReloads()
        Seed("T-SAVE", "OU01")
        Dim _page As New PageClient("T-SAVE")
        _page.Click("btnLoad")
        ' Saving an unchanged grid answers with a success message and a loadclick call, and the
        ' stored row stays as seeded.
        _page.Click("btSave")
        Assert.True(_page.HasScript("ShowError('Info','Data Saved Successfully');"))
        Assert.True(_page.HasScript("loadclick();"))
        Assert.Equal({"OU01:10,10,10,10,10,10,10,10,10,10,10,10"}, Stored("T-SAVE"))
    End Sub

    <Fact>
    Public Sub SaveMonthlyIssueLimitWritesNewAndUpdatedRowsAndRemovesDeletedOnes()
        Seed("T-BLL", "OU01", "OU02", "OU03")
        Dim _list As New List(Of StoreIssueLimitDto)
        For Each _outlet In {"OU01", "OU02", "OU03", "OU04"}
            _list.Add(New StoreIssueLimitDto With {.OU_CODE = _outlet, .IT_CODE = "T-BLL", .MH_CODE = "HO1", .OLN_YEAR = New Date(2026, 1, 1),
                .OLN_JAN = "5", .OLN_FEB = "5", .OLN_MAR = "5", .OLN_APR = "5", .OLN_MAY = "5", .OLN_JUN = "5",
                .OLN_JUL = "5", .OLN_AUG = "5", .OLN_SEP = "5", .OLN_OCT = "5", .OLN_NOV = "5", .OLN_DEC = "7"})
        Next
        _list(0).Update = True
        _list(1).Delete = True
        _list(3).SaveNew = True
        ' This blank row has no flag, so the save skips it instead of failing on its empty codes.
        _list.Add(New StoreIssueLimitDto With {.OU_CODE = "", .IT_CODE = "", .OLN_JAN = ""})
        Dim _bll As New PharmacyStoreBLL
        ' Assert.Same checks that the very list passed in comes back.
        Assert.Same(_list, _bll.SaveMonthlyIssueLimit(_list, "HO1"))
        Assert.Equal({"OU01:5,5,5,5,5,5,5,5,5,5,5,7", "OU03:30,30,30,30,30,30,30,30,30,30,30,30", "OU04:5,5,5,5,5,5,5,5,5,5,5,7"}, Stored("T-BLL"))
    End Sub
End Class
