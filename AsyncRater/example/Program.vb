' Does the part of the older desktop program that loads AsyncRater through COM: it fills a
' request, starts the worker and pumps messages until the premium comes back.
Imports System.Windows.Forms
Imports AsyncRater

Module Program

    ''' <summary>
    ''' Set by the WorkerCompleted handler and read by the wait loop in Main; it stays False when no
    ''' completion arrives.
    ''' </summary>
    Private answered As Boolean

    Sub Main()
        Dim worker As New Worker
        Dim request As New ComQuoteRequest
        request.Username = "broker"
        request.Password = "secret"
        request.CarValue = 15000
        request.RenewalType = 1
        request.RiskPackage = 11
        request.OwnDamage = True
        request.OwnDamageExemption = 300
        request.WindshieldDamage = True
        request.WindshieldAmount = 600
        request.RoadAssistance = True
        ' Attached before Init is called. A Nothing result is the failure case, and either way the
        ' handler ends the wait by setting answered.
        AddHandler worker.WorkerCompleted, Sub(result As ComRaterResponse)
                                               If result Is Nothing Then
                                                   Console.WriteLine("The quote failed; the event log has the reason.")
                                               Else
                                                   Console.WriteLine("Premium: " & result.TotalPremium)
                                               End If
                                               answered = True
                                           End Sub
        worker.Init(request)
        Dim watch = Diagnostics.Stopwatch.StartNew()
        ' DoEvents handles pending window messages on this thread while waiting, and the 10 ms
        ' sleep keeps the loop from spinning, so the 30-second bound allows at most about 3000
        ' passes.
        Do Until answered OrElse watch.Elapsed.TotalSeconds > 30
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        If Not answered Then Console.WriteLine("No answer from the rating service within 30 seconds.")
    End Sub

End Module
