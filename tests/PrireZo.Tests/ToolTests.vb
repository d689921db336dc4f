Imports PrireZo

''' <summary>
''' ModSub's date helpers.
''' </summary>
Public Class ToolTests

    ''' <summary>
    ''' JpnFormat leads with the era letter and the two-digit era year, so 2019-04-30 gives H31 and
    ''' 2026 gives R08.
    ''' </summary>
    <Fact>
    Public Sub JpnFormat_LeadsWithTheEraOfTheDate()
        Assert.Equal("H31/04/30", JpnFormat(New Date(2019, 4, 30)))
        Assert.Equal("R08/12/15", JpnFormat(New Date(2026, 12, 15)))
        Assert.Equal("R01年05月01日", JpnFormat2(New Date(2019, 5, 1)))
    End Sub

End Class
