Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

' Drives the hosted page as a browser does: each click posts back the form's fields with the clicked button.
Public Class PageClient
    ''' <summary>
    ''' Every GET and postback goes to this one address, which fixes head office HO1 and user u1 for
    ''' all tests.
    ''' </summary>
    Public Const PageUrl As String = "http://127.0.0.1:8080/PharmacyStore/OutletMonthlyIssueLimit.aspx?Counter=1&Hocode=HO1&User=u1"
    Private ReadOnly _client As New HttpClient()
    ''' <summary>
    ''' Holds every named non-button input of the last response, hidden state fields included; each
    ''' response replaces it.
    ''' </summary>
    Private ReadOnly _fields As New Dictionary(Of String, String)
    Private ReadOnly _buttons As New Dictionary(Of String, String)
    Public Property Html As String

    Public Sub New(Optional ByVal itemCode As String = Nothing)
        Read(_client.GetStringAsync(PageUrl).Result)
        If itemCode IsNot Nothing Then
            SetField("txtItem", itemCode)
            SetField("hdnItemcode", itemCode)
        End If
    End Sub

    ''' <summary>
    ''' Inputs without a name are ignored, and a missing type counts as text. Only double-quoted
    ''' attributes are read.
    ''' </summary>
    Private Sub Read(ByVal page As String)
        Html = page
        _fields.Clear()
        _buttons.Clear()
        For Each _input As Match In Regex.Matches(page, "<input\b[^>]*>")
            Dim _attributes As New Dictionary(Of String, String)
            For Each _attribute As Match In Regex.Matches(_input.Value, "([\w-]+)=""([^""]*)""")
                ' Attribute names are lowercased so that TYPE and type are treated alike.
                _attributes(_attribute.Groups(1).Value.ToLower()) = WebUtility.HtmlDecode(_attribute.Groups(2).Value)
            Next
            If Not _attributes.ContainsKey("name") Then Continue For
            Dim _type As String = If(_attributes.ContainsKey("type"), _attributes("type"), "text")
            If _type = "image" OrElse _type = "submit" Then
                _buttons(_attributes("name")) = _type
            Else
                _fields(_attributes("name")) = If(_attributes.ContainsKey("value"), _attributes("value"), "")
            End If
        Next
    End Sub

    Private Shared Function FullName(ByVal names As IEnumerable(Of String), ByVal name As String) As String
        ' Single throws when no name matches or several do. So a name repeated in every row, such
        ' as btn_Edit, must be given with its Row prefix.
        Return names.Single(Function(n) n = name OrElse n.EndsWith("$" & name))
    End Function

    ' The name prefix of the grid's data row at that index.
    Public Shared Function Row(ByVal index As Integer) As String
        Return "rptIssueLimit$ctl" & (index + 2).ToString("00") & "$"
    End Function

    Public Function Field(ByVal name As String) As String
        ' Unlike FullName, no match gives Nothing, which the tests use to tell a label row from an
        ' edit row.
        Dim _name As String = _fields.Keys.SingleOrDefault(Function(n) n = name OrElse n.EndsWith("$" & name))
        Return If(_name Is Nothing, Nothing, _fields(_name))
    End Function

    Public Sub SetField(ByVal name As String, ByVal value As String)
        _fields(FullName(_fields.Keys, name)) = value
    End Sub

    Public Sub Click(ByVal name As String)
        ' Posts a copy of all fields plus only the clicked button, as a browser does. An image
        ' button sends click coordinates as name.x and name.y, which ASP.NET treats as a click on
        ' it.
        Dim _form As New Dictionary(Of String, String)(_fields)
        Dim _name As String = FullName(_buttons.Keys, name)
        If _buttons(_name) = "image" Then
            _form(_name & ".x") = "5"
            _form(_name & ".y") = "5"
        Else
            _form(_name) = "x"
        End If
        Read(_client.PostAsync(PageUrl, New FormUrlEncodedContent(_form)).Result.Content.ReadAsStringAsync().Result)
    End Sub

    Public Function HasButton(ByVal name As String) As Boolean
        ' Needs the exact full name, unlike Field, SetField and Click.
        Return _buttons.ContainsKey(name)
    End Function

    ' The text of a label in the grid's data row at that index, or Nothing when the row shows no such label.
    Public Function Cell(ByVal index As Integer, ByVal id As String) As String
        ' Ids use underscores where names use $, followed by a numeric suffix. For example,
        ' Cell(0, "lblJan") matches an id starting rptIssueLimit_ctl02_lblJan_ followed by digits.
        Dim _match = Regex.Match(Html, "<span id=""" & Row(index).Replace("$", "_") & id & "_\d+"">([^<]*)</span>")
        Return If(_match.Success, WebUtility.HtmlDecode(_match.Groups(1).Value), Nothing)
    End Function

    Public Function HasScript(ByVal script As String) As Boolean
        ' A plain substring search of the whole response, so part of a script also matches.
        Return Html.Contains(script)
    End Function
End Class
