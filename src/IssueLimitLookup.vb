Imports System.Web
Imports Cylaza.Mediware.CAS.Core

Public Class IssueLimitLookup
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            ' The handler keeps no per-request state, so one instance may serve many requests.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Writes a JSON object of code to description. It returns outlets of the hocode head office
    ''' when list is "outlet", and items otherwise. A missing text matches as empty text, and a
    ''' missing hocode is passed on as Nothing.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim _phStoreBll As New PharmacyStoreBLL
        Dim _text As String = If(context.Request.QueryString("text"), "")
        Dim _lookup As Dictionary(Of String, String)
        If context.Request.QueryString("list") = "outlet" Then
            _lookup = _phStoreBll.LoadOutletLookup(context.Request.QueryString("hocode"), _text)
        Else
            _lookup = _phStoreBll.LoadItemLookup(_text)
        End If
        context.Response.ContentType = "application/json"
        context.Response.Write(New Script.Serialization.JavaScriptSerializer().Serialize(_lookup))
    End Sub
End Class
