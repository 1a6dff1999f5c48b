Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' One outlet's limits for an item. Month quantities are kept as text and converted on save.
    ''' SaveNew, Update and Delete tell SaveMonthlyIssueLimit what to write: Delete takes
    ''' precedence, and a row with none of them set is skipped.
    ''' </summary>
    Public Class StoreIssueLimitDto
        Public Property SLNO As Integer
        Public Property OU_CODE As String
        Public Property OU_DESC As String
        Public Property IT_CODE As String
        Public Property MH_CODE As String
        Public Property OLN_JAN As String
        Public Property OLN_FEB As String
        Public Property OLN_MAR As String
        Public Property OLN_APR As String
        Public Property OLN_MAY As String
        Public Property OLN_JUN As String
        Public Property OLN_JUL As String
        Public Property OLN_AUG As String
        Public Property OLN_SEP As String
        Public Property OLN_OCT As String
        Public Property OLN_NOV As String
        Public Property OLN_DEC As String
        Public Property OLN_YEAR As Date
        Public Property SaveNew As Boolean
        Public Property Update As Boolean
        Public Property Delete As Boolean
    End Class
End Namespace
