Imports System.Runtime.InteropServices

''' <summary>
''' The rating service's answer as the COM host gets it in WorkerCompleted.
''' </summary>
<ComVisibleAttribute(True)> _
Public Class ComRaterResponse

    ''' <summary>
    ''' The premium, as a Double for COM callers.
    ''' </summary>
    Public TotalPremium As Double

    <ComVisible(False)> _
    Friend Shared Function FromResponse(response As RenvarexRaterService.QuoteResponse) As ComRaterResponse
        Dim result As New ComRaterResponse
        result.TotalPremium = response.TotalPremium
        Return result
    End Function

End Class
