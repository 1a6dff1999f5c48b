Imports System.Net.Http

Public Class LookupTests
    ''' <summary>
    ''' Calls the lookup handler on the hosted site; the query string is passed as given, so callers
    ''' encode values themselves.
    ''' </summary>
    Private Shared Function Lookup(ByVal query As String) As String
        Using _client As New HttpClient()
            Return _client.GetStringAsync("http://127.0.0.1:8080/PharmacyStore/IssueLimitLookup.ashx?" & query).Result
        End Using
    End Function

    <Fact>
    Public Sub AnswersTheItemsMatchingTheTypedText()
        ' "MG " with its trailing space matches both tablets regardless of case, in description
        ' order; "zz%" matches nothing because % is taken literally.
        Assert.Equal("{""IT002"":""Amoxicillin 250mg Capsule"",""IT001"":""Paracetamol 500mg Tablet""}", Lookup("list=item&text=MG%20"))
        Assert.Equal("{}", Lookup("list=item&text=zz%25"))
    End Sub

    <Fact>
    Public Sub AnswersTheMatchingOutletsOfTheHeadOffice()
        ' Outlets are confined to the given head office, so Outpatient Pharmacy appears only under
        ' HO2.
        Assert.Equal("{""OU02"":""Emergency Pharmacy"",""OU01"":""Main Pharmacy""}", Lookup("list=outlet&hocode=HO1&text=pharmacy"))
        Assert.Equal("{""OU04"":""Outpatient Pharmacy""}", Lookup("list=outlet&hocode=HO2&text=pharmacy"))
        Assert.Equal("{}", Lookup("list=outlet&hocode=HO1&text=Outpatient"))
    End Sub
End Class
