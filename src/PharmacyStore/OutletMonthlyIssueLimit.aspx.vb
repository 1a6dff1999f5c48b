Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Partial Public Class OutletMonthlyIssueLimit
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Shared helper for the page's logging, client script calls and date parsing; a new one is
    ''' made for each page instance, so each request gets its own.
    ''' </summary>
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' Filled only by LoadFunction with the rows returned for the selected item. The page object is
    ''' rebuilt on every request, so this list starts empty on each postback and holds nothing
    ''' between requests; grid state between requests lives in ViewState("Gridlist") instead.
    ''' </summary>
    Dim _storeIssueList As List(Of StoreIssueLimitDto) = New List(Of StoreIssueLimitDto)
    ''' <summary>
    ''' Runs the setup only on the first GET. Later postbacks depend on the hidden fields filled
    ''' here and on ViewState, so these values must be set before any grid event can use them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (IsPostBack) Then
            ' A query string value is used only when it is present and the session has no value;
            ' otherwise the session value wins. For example, ?Counter=5 with no StoreCounter in
            ' session gives "5", but an existing session value overrides the query string.
            If (IsNothing(Request.QueryString("Counter")) = False) AndAlso IsNothing(Session("StoreCounter")) Then
                hdnCounter.Value = Request.QueryString("Counter")
            Else
                hdnCounter.Value = Session("StoreCounter")
            End If

            If (IsNothing(Request.QueryString("Hocode")) = False) AndAlso IsNothing(Session("HoCode")) Then
                hdnHocode.Value = Request.QueryString("Hocode")
            Else
                hdnHocode.Value = Session("HoCode")
            End If
            If (IsNothing(Request.QueryString("User")) = False) AndAlso IsNothing(Session("UserCode")) Then
                hdnUsercode.Value = Request.QueryString("User")
            Else
                hdnUsercode.Value = Session("UserCode")
            End If
            ' Binds the one-row placeholder grid so the footer entry row is available before any
            ' item is loaded.
            LoadGridInitial()
        End If
    End Sub
    ''' <summary>
    ''' Rebinds the grid from the DataTable that LoadFunction, RowDeleting, RowUpdating and the Add
    ''' command last stored in ViewState("Gridlist"). Unsaved adds, edits and deletes therefore
    ''' survive postbacks without touching the database. Errors are logged and not rethrown, so the
    ''' grid keeps its previous state.
    ''' </summary>
    Private Sub LoadFromViewState()
        Try
            rptIssueLimit.DataSource = DirectCast(Me.ViewState("Gridlist"), DataTable)
            rptIssueLimit.DataBind()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one record per grid row and sends them all in one call together with the head office
    ''' code. Every row is read through its item-mode Label controls, so no row should be in edit
    ''' mode when Save is pressed. Rows hidden during binding are still in Rows, so rows marked for
    ''' deletion reach the save call with their Delete flag. There is no Try block here, so an
    ''' exception skips the success message.
    ''' </summary>
    Protected Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click

        Dim _phStoreBll As New PharmacyStoreBLL
        Dim _storeIssueList As New List(Of StoreIssueLimitDto)
        Dim _storeIssue As StoreIssueLimitDto
        Dim _year As New DateTime
        Dim index As Integer
        ' Uses Row.RowIndex to re-index rptIssueLimit.Rows; the same pattern is used in every
        ' handler that rebuilds the list from the grid.
        For Each Row As GridViewRow In rptIssueLimit.Rows
            index = Row.RowIndex

            _storeIssue = New StoreIssueLimitDto

            _storeIssue.OU_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value
            _storeIssue.OU_DESC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOutlet"), Label).Text
            _storeIssue.OLN_JAN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJan"), Label).Text
            _storeIssue.OLN_FEB = DirectCast(rptIssueLimit.Rows(index).FindControl("lblFeb"), Label).Text
            _storeIssue.OLN_MAR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMar"), Label).Text
            _storeIssue.OLN_APR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblApr"), Label).Text
            _storeIssue.OLN_MAY = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMay"), Label).Text
            _storeIssue.OLN_JUN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJun"), Label).Text
            _storeIssue.OLN_JUL = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJul"), Label).Text
            _storeIssue.OLN_AUG = DirectCast(rptIssueLimit.Rows(index).FindControl("lblAug"), Label).Text
            _storeIssue.OLN_SEP = DirectCast(rptIssueLimit.Rows(index).FindControl("lblSep"), Label).Text
            _storeIssue.OLN_OCT = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOct"), Label).Text
            _storeIssue.OLN_NOV = DirectCast(rptIssueLimit.Rows(index).FindControl("lblNov"), Label).Text
            _storeIssue.OLN_DEC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblDec"), Label).Text
            _storeIssue.IT_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnItemCodetbl"), HtmlInputHidden).Value
            _storeIssue.MH_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnMhCode"), HtmlInputHidden).Value
            ' The hidden year text is parsed with the day/month/year pattern into _year, and _year
            ' is then copied to OLN_YEAR. If _year is not filled, the default DateTime is what
            ' gets stored.
            _genFun.ConvertToDate(DirectCast(rptIssueLimit.Rows(index).FindControl("hdnYear"), HtmlInputHidden).Value, _year, "dd/MM/yyyy")
            _storeIssue.OLN_YEAR = _year
            ' Only one of these three string tests can match a given hidden mode value. A row with
            ' any other value, such as an empty one, is sent with none of the SaveNew, Update or
            ' Delete flags set.
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "SaveNew" Then _storeIssue.SaveNew = True
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "Update" Then _storeIssue.Update = True
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "DeleteRow" Then _storeIssue.Delete = True

            _storeIssueList.Add(_storeIssue)
        Next
        ' The list goes to the business layer together with hdnHocode, the head office code
        ' captured on first load.
        _storeIssueList = _phStoreBll.SaveMonthlyIssueLimit(_storeIssueList, hdnHocode.Value)
        ' Shown only when the save call returns without throwing. loadclick is then run on the
        ' client after the message.
        _genFun.RunScript(Me, "ShowError('Info','Data Saved Successfully');", True)
        _genFun.RunScript(Me, "loadclick();", True)
    End Sub
    ''' <summary>
    ''' Builds a schema-only table from StoreIssueLimitDto's properties and adds one placeholder
    ''' row. A GridView with no data rows renders no footer, and the footer holds the controls used
    ''' by the Add command. The placeholder has an empty outlet code, so RowDataBound hides it, and
    ''' the Add command skips it when it rebuilds the list.
    ''' </summary>
    Private Sub LoadGridInitial()
        Dim Dt As DataTable = ConvertToDatatable(Of StoreIssueLimitDto)(New List(Of StoreIssueLimitDto))

        'Insert dummy row to  get default vales
        Dim dr As DataRow = Dt.NewRow
        ' Only these columns are given values. They are the date and the three Boolean mode flags,
        ' so the bound templates do not meet DBNull for them; all other columns stay DBNull.
        dr("OLN_YEAR") = Date.Now.Date
        dr("Delete") = False
        dr("SaveNew") = False
        dr("Update") = False
        Dt.Rows.Add(dr)

        rptIssueLimit.DataSource = Dt
        rptIssueLimit.DataBind()
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        LoadFunction()
    End Sub

    ''' <summary>
    ''' Loads the saved limits for the selected item from the business layer, binds them, and makes
    ''' them the new ViewState("Gridlist") baseline. Any unsaved rows kept in ViewState are
    ''' replaced. RowEditing and RowCancelingEdit both call this, so entering or cancelling edit
    ''' mode rebinds from the database rather than from ViewState.
    ''' </summary>
    Private Sub LoadFunction()
        Dim _phStoreBll As New PharmacyStoreBLL
        Dim _dtList As New DataTable
        Try
            ' An item must have been chosen in the page's item lookup; whitespace-only counts as
            ' none.
            If hdnItemcode.Value.Trim.Length > 0 Then

                _storeIssueList = _phStoreBll.LoadMonthlyIssueLimitDDL(hdnHocode.Value, hdnItemcode.Value)
                If _storeIssueList.Count > 0 Then
                    _dtList = ConvertToDatatable(Of StoreIssueLimitDto)(_storeIssueList)

                    rptIssueLimit.DataSource = _dtList
                    rptIssueLimit.DataBind()
                Else
                    ' No saved limits for the item: a warning is shown and the placeholder grid is
                    ' rebound so rows can still be added. _dtList is still the new empty table
                    ' with no columns here, and it is that table that gets stored in ViewState
                    ' below, not the placeholder table.
                    _genFun.RunScript(Me, "ShowError('Warning','No Data Found')", True)
                    LoadGridInitial()
                End If

            Else
                _genFun.RunScript(Me, "ShowError('Warning','Please Select Item');", True)
                txtItem.Focus()
                ' The field list is empty on a fresh request, so this binds a table with the DTO's
                ' columns and no rows.
                _dtList = ConvertToDatatable(Of StoreIssueLimitDto)(_storeIssueList)

                rptIssueLimit.DataSource = _dtList
                rptIssueLimit.DataBind()
            End If

            ' Reached on every path that does not throw, so ViewState always matches the last
            ' LoadFunction result, including the empty cases.
            Me.ViewState("Gridlist") = _dtList
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


    ''' <summary>
    ''' Hides two kinds of data rows: rows whose hidden mode is "DeleteRow", and rows with a blank
    ''' outlet code, such as the placeholder from LoadGridInitial. Hidden rows stay in the Rows
    ''' collection and are still read by Save, Delete, Update and Add. If a template lacks either
    ''' hidden control, the resulting exception is logged and the row stays visible.
    ''' </summary>
    Protected Sub rptIssueLimit_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles rptIssueLimit.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                If DirectCast(e.Row.FindControl("hdnGrdMode"), HtmlInputHidden).Value = "DeleteRow" Then
                    e.Row.Visible = False
                End If

                If DirectCast(e.Row.FindControl("hdnOutletCode"), HtmlInputHidden).Value = "" Then
                    e.Row.Visible = False
                End If

            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the edit row and then reloads from the database through LoadFunction. This relies on
    ''' the reloaded rows having the same order as the rows the user clicked, and it drops any
    ''' unsaved changes held in ViewState.
    ''' </summary>
    Protected Sub rptissuelimit_rowediting(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles rptIssueLimit.RowEditing
        rptIssueLimit.EditIndex = e.NewEditIndex


        LoadFunction()


    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid list with the chosen row marked for deletion, stores it in ViewState
    ''' and rebinds. Nothing is written to the database until Save. The match is on outlet code, so
    ''' every row sharing the clicked row's outlet is marked. For outlets A, B, A, deleting the
    ''' first row flags rows one and three, and SLNO becomes 1, 2, 3.
    ''' </summary>
    Protected Sub rptIssueLimit_RowDeleting(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles rptIssueLimit.RowDeleting
        Dim _dtList As DataTable

        Dim _slNo As Integer = 1
        Dim _storeIssue As New StoreIssueLimitDto
        Dim _storeIssuelist As New List(Of StoreIssueLimitDto)
        Dim index As Integer
        For Each Row As GridViewRow In rptIssueLimit.Rows
            index = Row.RowIndex

            _storeIssue = New StoreIssueLimitDto

            ' This is a single-line If, so only the Delete assignment depends on the match. The
            ' field copies and the SLNO increment that follow run for every row, whatever their
            ' indentation suggests.
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value = DirectCast(rptIssueLimit.Rows(e.RowIndex).FindControl("hdnOutletCode"), HtmlInputHidden).Value Then _storeIssue.Delete = True


                _storeIssue.SLNO = _slNo
                _storeIssue.OU_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value
                _storeIssue.OU_DESC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOutlet"), Label).Text
                _storeIssue.OLN_JAN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJan"), Label).Text
                _storeIssue.OLN_FEB = DirectCast(rptIssueLimit.Rows(index).FindControl("lblFeb"), Label).Text
                _storeIssue.OLN_MAR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMar"), Label).Text
                _storeIssue.OLN_APR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblApr"), Label).Text
                _storeIssue.OLN_MAY = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMay"), Label).Text
                _storeIssue.OLN_JUN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJun"), Label).Text
                _storeIssue.OLN_JUL = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJul"), Label).Text
                _storeIssue.OLN_AUG = DirectCast(rptIssueLimit.Rows(index).FindControl("lblAug"), Label).Text
                _storeIssue.OLN_SEP = DirectCast(rptIssueLimit.Rows(index).FindControl("lblSep"), Label).Text
                _storeIssue.OLN_OCT = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOct"), Label).Text
                _storeIssue.OLN_NOV = DirectCast(rptIssueLimit.Rows(index).FindControl("lblNov"), Label).Text
                _storeIssue.OLN_DEC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblDec"), Label).Text
                _storeIssue.IT_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnItemCodetbl"), HtmlInputHidden).Value
                _storeIssue.MH_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnMhCode"), HtmlInputHidden).Value
                ' The hidden year text is assigned straight to OLN_YEAR, relying on VB's implicit
                ' string-to-date conversion rather than the explicit format used in Save.
                _storeIssue.OLN_YEAR = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnYear"), HtmlInputHidden).Value

                _slNo = _slNo + 1


            ' Existing mode flags are carried over, so a row already marked SaveNew that is then
            ' deleted has both SaveNew and Delete set.
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "SaveNew" Then _storeIssue.SaveNew = True
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "Update" Then _storeIssue.Update = True
            If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "DeleteRow" Then _storeIssue.Delete = True

            _storeIssuelist.Add(_storeIssue)
        Next

        _dtList = ConvertToDatatable(Of StoreIssueLimitDto)(_storeIssuelist)
        Me.ViewState("Gridlist") = _dtList

        LoadFromViewState()
    End Sub
    ''' <summary>
    ''' Turns a list of T into a DataTable, with one column per property in TypeDescriptor order and
    ''' one row per item. An empty list gives a table with all columns and no rows, which
    ''' LoadGridInitial and LoadFunction use to get the schema. Column order and value order both
    ''' come from the same properties collection, so they always line up.
    ''' </summary>
    Private Shared Function ConvertToDatatable(Of T)(ByVal data As List(Of T)) As DataTable
        Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(GetType(T))
        Dim table As New DataTable()
        For i As Integer = 0 To properties.Count - 1
            Dim [property] As System.ComponentModel.PropertyDescriptor = properties(i)
            ' DataTable columns cannot be typed as Nullable(Of X), so the underlying type is used
            ' instead. A Boolean? property, for example, becomes a Boolean column.
            If [property].PropertyType.IsGenericType AndAlso [property].PropertyType.GetGenericTypeDefinition = GetType(Nullable(Of )) Then
                table.Columns.Add([property].Name, [property].PropertyType.GetGenericArguments()(0))
            Else
                table.Columns.Add([property].Name, [property].PropertyType)
            End If
        Next
        ' One buffer array is reused for every item. This works because Rows.Add copies the values
        ' into the new row before the next item overwrites them.
        Dim values As Object() = New Object(properties.Count - 1) {}
        For Each item As T In data
            For i As Integer = 0 To values.Length - 1
                values(i) = properties(i).GetValue(item)
            Next
            table.Rows.Add(values)
        Next
        Return table
    End Function

    ''' <summary>
    ''' Commits an in-grid edit to ViewState only. The edited row is read from its TextBox controls
    ''' and always flagged Update, while every other row is read from its Labels with its existing
    ''' mode flags. SLNO is renumbered as index + 1 for all rows. The edit index is then cleared and
    ''' the grid rebound from the new table.
    ''' </summary>
    Protected Sub rptIssueLimit_RowUpdating(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles rptIssueLimit.RowUpdating
        Dim _dtList As DataTable
        Dim _storeIssue As New StoreIssueLimitDto
        Dim _storeIssuelist As New List(Of StoreIssueLimitDto)
        Try

            For Each Row As GridViewRow In rptIssueLimit.Rows
                Dim index As Integer

                index = Row.RowIndex

                _storeIssue = New StoreIssueLimitDto
                ' e.RowIndex is the row in edit mode, the only row whose template has the txt
                ' controls; the other rows only have the lbl controls.
                If e.RowIndex = index Then


                    _storeIssue.SLNO = index + 1
                    _storeIssue.OU_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value
                    _storeIssue.OU_DESC = DirectCast(rptIssueLimit.Rows(index).FindControl("txtOutlet"), TextBox).Text
                    _storeIssue.OLN_JAN = DirectCast(rptIssueLimit.Rows(index).FindControl("txtJan"), TextBox).Text
                    _storeIssue.OLN_FEB = DirectCast(rptIssueLimit.Rows(index).FindControl("txtFeb"), TextBox).Text
                    _storeIssue.OLN_MAR = DirectCast(rptIssueLimit.Rows(index).FindControl("txtMar"), TextBox).Text
                    _storeIssue.OLN_APR = DirectCast(rptIssueLimit.Rows(index).FindControl("txtApr"), TextBox).Text
                    _storeIssue.OLN_MAY = DirectCast(rptIssueLimit.Rows(index).FindControl("txtMay"), TextBox).Text
                    _storeIssue.OLN_JUN = DirectCast(rptIssueLimit.Rows(index).FindControl("txtJun"), TextBox).Text
                    _storeIssue.OLN_JUL = DirectCast(rptIssueLimit.Rows(index).FindControl("txtJul"), TextBox).Text
                    _storeIssue.OLN_AUG = DirectCast(rptIssueLimit.Rows(index).FindControl("txtAug"), TextBox).Text
                    _storeIssue.OLN_SEP = DirectCast(rptIssueLimit.Rows(index).FindControl("txtSep"), TextBox).Text
                    _storeIssue.OLN_OCT = DirectCast(rptIssueLimit.Rows(index).FindControl("txtOct"), TextBox).Text
                    _storeIssue.OLN_NOV = DirectCast(rptIssueLimit.Rows(index).FindControl("txtNov"), TextBox).Text
                    _storeIssue.OLN_DEC = DirectCast(rptIssueLimit.Rows(index).FindControl("txtDec"), TextBox).Text
                    _storeIssue.IT_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnItemCodetbl"), HtmlInputHidden).Value
                    _storeIssue.MH_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnMhCode"), HtmlInputHidden).Value
                    _storeIssue.OLN_YEAR = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnYear"), HtmlInputHidden).Value
                    ' The SaveNew flag is taken from the ViewState table at the same index, so
                    ' that table's rows must line up with the grid's rows. If that table has no
                    ' SaveNew column, as in LoadFunction's no-data case, the exception is logged
                    ' and the grid is left unchanged.
                    _storeIssue.SaveNew = DirectCast(Me.ViewState("Gridlist"), DataTable).Rows(index)("SaveNew")
                    ' Only the edited row's Update flag is set here; its Delete flag is not read
                    ' from the hidden mode.
                    _storeIssue.Update = True
                Else
                    _storeIssue.SLNO = index + 1
                    _storeIssue.OU_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value
                    _storeIssue.OU_DESC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOutlet"), Label).Text
                    _storeIssue.OLN_JAN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJan"), Label).Text
                    _storeIssue.OLN_FEB = DirectCast(rptIssueLimit.Rows(index).FindControl("lblFeb"), Label).Text
                    _storeIssue.OLN_MAR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMar"), Label).Text
                    _storeIssue.OLN_APR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblApr"), Label).Text
                    _storeIssue.OLN_MAY = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMay"), Label).Text
                    _storeIssue.OLN_JUN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJun"), Label).Text
                    _storeIssue.OLN_JUL = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJul"), Label).Text
                    _storeIssue.OLN_AUG = DirectCast(rptIssueLimit.Rows(index).FindControl("lblAug"), Label).Text
                    _storeIssue.OLN_SEP = DirectCast(rptIssueLimit.Rows(index).FindControl("lblSep"), Label).Text
                    _storeIssue.OLN_OCT = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOct"), Label).Text
                    _storeIssue.OLN_NOV = DirectCast(rptIssueLimit.Rows(index).FindControl("lblNov"), Label).Text
                    _storeIssue.OLN_DEC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblDec"), Label).Text
                    _storeIssue.IT_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnItemCodetbl"), HtmlInputHidden).Value
                    _storeIssue.MH_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnMhCode"), HtmlInputHidden).Value
                    _storeIssue.OLN_YEAR = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnYear"), HtmlInputHidden).Value
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "SaveNew" Then _storeIssue.SaveNew = True
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "Update" Then _storeIssue.Update = True
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "DeleteRow" Then _storeIssue.Delete = True

                End If

                _storeIssuelist.Add(_storeIssue)
            Next

            _dtList = ConvertToDatatable(Of StoreIssueLimitDto)(_storeIssuelist)
            Me.ViewState("Gridlist") = _dtList
            rptIssueLimit.EditIndex = -1


            LoadFromViewState()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' RowCommand is raised for every command button in the grid, but only the Add and EditNew
    ''' commands are handled here. Add rebuilds the list from all real rows, checks the footer
    ''' entry, appends the footer row as a new record and rebinds from ViewState. EditNew puts a row
    ''' into edit mode without reloading from the database.
    ''' </summary>
    Protected Sub rptIssueLimit_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles rptIssueLimit.RowCommand
        Dim _storeIssue As New StoreIssueLimitDto
        Dim _storeIssuelist As New List(Of StoreIssueLimitDto)
        Dim _slNo As Integer = 1
        If (e.CommandName = "Add") Then
            Dim _dtList As DataTable

            For Each Row As GridViewRow In rptIssueLimit.Rows
                Dim index As Integer
                index = Row.RowIndex
                ' Skips rows with a blank outlet code, so the placeholder row is dropped and never
                ' reaches ViewState.
                If (DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value).Trim.Length > 0 Then
                    _storeIssue = New StoreIssueLimitDto
                    _storeIssue.SLNO = index + 1
                    _storeIssue.OU_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnOutletCode"), HtmlInputHidden).Value
                    _storeIssue.OU_DESC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOutlet"), Label).Text
                    _storeIssue.OLN_JAN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJan"), Label).Text
                    _storeIssue.OLN_FEB = DirectCast(rptIssueLimit.Rows(index).FindControl("lblFeb"), Label).Text
                    _storeIssue.OLN_MAR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMar"), Label).Text
                    _storeIssue.OLN_APR = DirectCast(rptIssueLimit.Rows(index).FindControl("lblApr"), Label).Text
                    _storeIssue.OLN_MAY = DirectCast(rptIssueLimit.Rows(index).FindControl("lblMay"), Label).Text
                    _storeIssue.OLN_JUN = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJun"), Label).Text
                    _storeIssue.OLN_JUL = DirectCast(rptIssueLimit.Rows(index).FindControl("lblJul"), Label).Text
                    _storeIssue.OLN_AUG = DirectCast(rptIssueLimit.Rows(index).FindControl("lblAug"), Label).Text
                    _storeIssue.OLN_SEP = DirectCast(rptIssueLimit.Rows(index).FindControl("lblSep"), Label).Text
                    _storeIssue.OLN_OCT = DirectCast(rptIssueLimit.Rows(index).FindControl("lblOct"), Label).Text
                    _storeIssue.OLN_NOV = DirectCast(rptIssueLimit.Rows(index).FindControl("lblNov"), Label).Text
                    _storeIssue.OLN_DEC = DirectCast(rptIssueLimit.Rows(index).FindControl("lblDec"), Label).Text
                    _storeIssue.IT_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnItemCodetbl"), HtmlInputHidden).Value
                    _storeIssue.MH_CODE = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnMhCode"), HtmlInputHidden).Value
                    _storeIssue.OLN_YEAR = DirectCast(rptIssueLimit.Rows(index).FindControl("hdnYear"), HtmlInputHidden).Value
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "SaveNew" Then _storeIssue.SaveNew = True
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "Update" Then _storeIssue.Update = True
                    If DirectCast(rptIssueLimit.Rows(index).FindControl("hdnGrdMode"), HtmlInputHidden).Value = "DeleteRow" Then _storeIssue.Delete = True

                    _storeIssuelist.Add(_storeIssue)
                    ' Tracks the next serial number after the last kept row. If rows 0 and 1 are
                    ' kept, _slNo ends as 3; if only the placeholder exists, it stays 1.
                    _slNo = index + 2
                End If
            Next

            Dim Row1 As GridViewRow = DirectCast(sender, GridView).FooterRow
            _storeIssue = New StoreIssueLimitDto
            ' The checks run in this order: item chosen, outlet chosen, then January through
            ' December each greater than zero. The first check that fails shows a warning and
            ' focuses its field, and nothing is added. ViewState is not changed on failure.
            If Len(hdnItemcode.Value) <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Please Select Item');", True)
                txtItem.Focus()
            Else
                If Len(DirectCast(Row1.FindControl("hdnOutletFoot"), HtmlInputHidden).Value) <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Select Outlet');", True)
                    DirectCast(Row1.FindControl("txtOutletFoot"), TextBox).Focus()
                Else
                    ' Val reads the leading number from the text, so "abc" gives 0 and is rejected
                    ' while "5x" gives 5 and passes. The original text, not the Val result, is
                    ' what gets stored in the record.
                    If Val(DirectCast(Row1.FindControl("txtJanFoot"), TextBox).Text) <= 0 Then
                        _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                        DirectCast(Row1.FindControl("txtJanFoot"), TextBox).Focus()
                    Else
                        If Val(DirectCast(Row1.FindControl("txtFebFoot"), TextBox).Text) <= 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                            DirectCast(Row1.FindControl("txtFebFoot"), TextBox).Focus()
                        Else
                            If Val(DirectCast(Row1.FindControl("txtMarFoot"), TextBox).Text) <= 0 Then
                                _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                DirectCast(Row1.FindControl("txtMarFoot"), TextBox).Focus()
                            Else
                                If Val(DirectCast(Row1.FindControl("txtAprFoot"), TextBox).Text) <= 0 Then
                                    _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                    DirectCast(Row1.FindControl("txtAprFoot"), TextBox).Focus()
                                Else
                                    If Val(DirectCast(Row1.FindControl("txtMayFoot"), TextBox).Text) <= 0 Then
                                        _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                        DirectCast(Row1.FindControl("txtMayFoot"), TextBox).Focus()
                                    Else
                                        If Val(DirectCast(Row1.FindControl("txtJunFoot"), TextBox).Text) <= 0 Then
                                            _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                            DirectCast(Row1.FindControl("txtJunFoot"), TextBox).Focus()
                                        Else
                                            If Val(DirectCast(Row1.FindControl("txtJulFoot"), TextBox).Text) <= 0 Then
                                                _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                DirectCast(Row1.FindControl("txtJulFoot"), TextBox).Focus()
                                            Else
                                                If Val(DirectCast(Row1.FindControl("txtAugFoot"), TextBox).Text) <= 0 Then
                                                    _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                    DirectCast(Row1.FindControl("txtAugFoot"), TextBox).Focus()
                                                Else
                                                    If Val(DirectCast(Row1.FindControl("txtSepFoot"), TextBox).Text) <= 0 Then
                                                        _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                        DirectCast(Row1.FindControl("txtSepFoot"), TextBox).Focus()
                                                    Else
                                                        If Val(DirectCast(Row1.FindControl("txtOctFoot"), TextBox).Text) <= 0 Then
                                                            _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                            DirectCast(Row1.FindControl("txtOctFoot"), TextBox).Focus()
                                                        Else
                                                            If Val(DirectCast(Row1.FindControl("txtNovFoot"), TextBox).Text) <= 0 Then
                                                                _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                                DirectCast(Row1.FindControl("txtNovFoot"), TextBox).Focus()
                                                            Else
                                                                If Val(DirectCast(Row1.FindControl("txtDecFoot"), TextBox).Text) <= 0 Then
                                                                    _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", True)
                                                                    DirectCast(Row1.FindControl("txtDecFoot"), TextBox).Focus()

                                                                Else


                                                                    _storeIssue.SLNO = _slNo
                                                                    _storeIssue.OU_CODE = DirectCast(Row1.FindControl("hdnOutletFoot"), HtmlInputHidden).Value
                                                                    _storeIssue.OU_DESC = DirectCast(Row1.FindControl("txtOutletFoot"), TextBox).Text
                                                                    _storeIssue.OLN_JAN = DirectCast(Row1.FindControl("txtJanFoot"), TextBox).Text
                                                                    _storeIssue.OLN_FEB = DirectCast(Row1.FindControl("txtFebFoot"), TextBox).Text
                                                                    _storeIssue.OLN_MAR = DirectCast(Row1.FindControl("txtMarFoot"), TextBox).Text
                                                                    _storeIssue.OLN_APR = DirectCast(Row1.FindControl("txtAprFoot"), TextBox).Text
                                                                    _storeIssue.OLN_MAY = DirectCast(Row1.FindControl("txtMayFoot"), TextBox).Text
                                                                    _storeIssue.OLN_JUN = DirectCast(Row1.FindControl("txtJunFoot"), TextBox).Text
                                                                    _storeIssue.OLN_JUL = DirectCast(Row1.FindControl("txtJulFoot"), TextBox).Text
                                                                    _storeIssue.OLN_AUG = DirectCast(Row1.FindControl("txtAugFoot"), TextBox).Text
                                                                    _storeIssue.OLN_SEP = DirectCast(Row1.FindControl("txtSepFoot"), TextBox).Text
                                                                    _storeIssue.OLN_OCT = DirectCast(Row1.FindControl("txtOctFoot"), TextBox).Text
                                                                    _storeIssue.OLN_NOV = DirectCast(Row1.FindControl("txtNovFoot"), TextBox).Text
                                                                    _storeIssue.OLN_DEC = DirectCast(Row1.FindControl("txtDecFoot"), TextBox).Text
                                                                    ' The item comes from the page-level item selection
                                                                    ' and MH_CODE is filled with the head office code,
                                                                    ' not from any footer field.
                                                                    _storeIssue.IT_CODE = hdnItemcode.Value
                                                                    _storeIssue.MH_CODE = hdnHocode.Value
                                                                    ' The full current date and time is stored, unlike
                                                                    ' LoadGridInitial, which stores only today's date.
                                                                    _storeIssue.OLN_YEAR = Date.Now
                                                                    _storeIssue.SaveNew = True


                                                                    _storeIssuelist.Add(_storeIssue)

                                                                    _dtList = ConvertToDatatable(Of StoreIssueLimitDto)(_storeIssuelist)
                                                                    ' The table stored here has the kept real rows
                                                                    ' followed by the new row, which becomes the
                                                                    ' baseline for later Update, Delete and EditNew
                                                                    ' commands.
                                                                    Me.ViewState("Gridlist") = _dtList


                                                                    LoadFromViewState()
                                                                    DirectCast(Row1.FindControl("txtOutletFoot"), TextBox).Focus()

                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        ElseIf (e.CommandName = "EditNew") Then
            ' The command argument is taken as one-based and shifted to the grid's zero-based
            ' index, so an argument of 3 edits row index 2. LoadFromViewState then rebinds from
            ' ViewState, so unsaved added rows stay in the grid, unlike the built-in Edit path,
            ' which reloads from the database.
            rptIssueLimit.EditIndex = CType(e.CommandArgument - 1, Integer)
            LoadFromViewState()

        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode and reloads from the database through LoadFunction, so unsaved adds, edits
    ''' and deletes held in ViewState are discarded, not just the current edit.
    ''' </summary>
    Protected Sub rptIssueLimit_RowCancelingEdit(sender As Object, e As GridViewCancelEditEventArgs) Handles rptIssueLimit.RowCancelingEdit
        rptIssueLimit.EditIndex = -1

        LoadFunction()
    End Sub

End Class
