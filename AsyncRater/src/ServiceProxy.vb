''' <summary>
''' The joint between the worker and the rating web service's proxy.
''' </summary>
Friend Module ServiceProxy

    Friend Function CalcAutoQuote(request As RenvarexRaterService.QuoteRequest, username As String, password As String) As RenvarexRaterService.QuoteResponse
        Using service As New RenvarexRaterService.RenvarexRaterService
            Return service.CalcAutoQuote(request, username, password)
        End Using
    End Function

End Module
