Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit
Imports <xmlns="http://tempuri.org/">
Imports StandIn = RenvarexRaterService.StandInService

Public Class WorkerTests

    ''' <summary>
    ''' Shared by every test. It starts once, when the class is first used;
    ''' FailedQuoteCompletesWithNothing stops it and then replaces it with a freshly started
    ''' listener.
    ''' </summary>
    Private Shared listener As Net.HttpListener = StandIn.Start(StandIn.DefaultAddress)

    ''' <summary>
    ''' Does what the COM host does: creates the worker, calls Init and pumps messages until
    ''' WorkerCompleted comes or the bound passes; a test's own handlers are added after the one that
    ''' waits. Returns the response, or Nothing.
    ''' </summary>
    Private Shared Function Rate(request As ComQuoteRequest, Optional handle As Action(Of Worker) = Nothing) As ComRaterResponse
        Dim worker As New Worker
        Dim response As ComRaterResponse = Nothing
        Dim answered = False
        AddHandler worker.WorkerCompleted, Sub(result As ComRaterResponse)
                                               response = result
                                               answered = True
                                           End Sub
        ' The waiting handler is already attached, so a test's handlers run after it. This is why
        ' a throwing test handler still leaves response set.
        If handle IsNot Nothing Then handle(worker)
        ' Cleared before each call, so assertions see only this call's request. A quote that never
        ' reaches the service leaves it Nothing.
        StandIn.LastRequest = Nothing
        worker.Init(request)
        Dim watch = Stopwatch.StartNew()
        ' A timeout returns Nothing, just as a failed quote does.
        Do Until answered OrElse watch.Elapsed.TotalSeconds > 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return response
    End Function

    ''' <summary>
    ''' Has no password and no optional covers, so the service gets only the base covers.
    ''' </summary>
    Private Shared Function NewRequest() As ComQuoteRequest
        Dim request As New ComQuoteRequest
        request.Username = "broker"
        request.CarValue = 20000
        request.RenewalType = 1
        request.RiskPackage = 21
        Return request
    End Function

    <Fact>
    Public Sub PremiumComesBackAsTheServiceComputedIt()
        Dim response = Rate(NewRequest())

        Assert.NotNull(response)
        ' The descendant axis finds CarValue in the default tempuri.org namespace imported above,
        ' whatever its depth.
        Assert.Equal("20000", StandIn.LastRequest...<CarValue>.Value)
        Assert.True(StandIn.LastPremium > 0)
        ' LastPremium is a Decimal, so it is converted to compare with the Double that COM callers
        ' get.
        Assert.Equal(CDbl(StandIn.LastPremium), response.TotalPremium)
    End Sub

    <Fact>
    Public Sub CoversReachTheServiceAsTheRulesSet()
        Dim request = NewRequest()
        request.RoadAssistance = True
        request.WindshieldDamage = True
        request.WindshieldAmount = 600
        request.WeatherDamage = True
        request.OwnDamage = True
        request.OwnDamageExemption = 300
        Rate(request)
        Dim covers = StandIn.LastRequest...<Covers>.Elements().ToDictionary(Function(c) c.Name.LocalName)
        ' The four base covers always come first, then the requested ones, compared in document
        ' order.
        Assert.Equal({"BodilyInjury", "PropertyDamage", "FeeProtect", "UninsuredCoverage", "RoadAssistance", "WindshieldDamage", "WeatherDamage", "OwnDamage"}, covers.Keys)
        Assert.Equal("600", covers("WindshieldDamage").<InsuredValue>.Value)
        ' Neither exemption, 50 for windshield or 200 for weather, is set on the request, so both
        ' must come from the worker. The own-damage exemption of 300 passes through unchanged.
        Assert.Equal("50", covers("WindshieldDamage").<Exemption>.Value)
        Assert.Equal("200", covers("WeatherDamage").<Exemption>.Value)
        Assert.Equal("300", covers("OwnDamage").<Exemption>.Value)

        Rate(NewRequest())
        ' With no optional cover requested, VehicleTowing is sent in place of them.
        Assert.Equal({"BodilyInjury", "PropertyDamage", "FeeProtect", "UninsuredCoverage", "VehicleTowing"},
                     StandIn.LastRequest...<Covers>.Elements().Select(Function(c) c.Name.LocalName))
    End Sub

    <Theory>
    <InlineData(1, 12)>
    <InlineData(0, 6)>
    Public Sub SeatsAndUseAreFixedAndTheTermFollowsRenewalType(renewalType As Integer, months As Integer)
        Dim request = NewRequest()
        request.RenewalType = renewalType
        Rate(request)
        Dim info = StandIn.LastRequest...<QuoteInfo>.Single()
        Assert.Equal("5", info.<CarSeatsNumber>.Value)
        Assert.Equal("500", info.<CarUseField>.Value)
        Dim start As New Date(CInt(info.<StartYear>.Value), CInt(info.<StartMonth>.Value), CInt(info.<StartDay>.Value))
        Assert.Equal(start.AddMonths(months), New Date(CInt(info.<ExpiryYear>.Value), CInt(info.<ExpiryMonth>.Value), CInt(info.<ExpiryDay>.Value)))
    End Sub

    <Fact>
    Public Sub FailedQuoteCompletesWithNothing()
        Dim completions = 0
        Dim count As Action(Of Worker) = Sub(worker) AddHandler worker.WorkerCompleted, Sub(result As ComRaterResponse) completions += 1
        Dim request = NewRequest()
        ' 3,000,000,000 is above Int32.MaxValue, 2,147,483,647. The next assertion expects the
        ' quote to fail before anything reaches the service.
        request.CarValue = 3000000000L
        Assert.Null(Rate(request, count))
        Assert.Null(StandIn.LastRequest)

        ' With the listener stopped the call cannot reach the service. The Finally block restarts
        ' it even if the assertion fails, so later tests still have a service.
        listener.Stop()
        Try
            Assert.Null(Rate(NewRequest(), count))
        Finally
            listener = StandIn.Start(StandIn.DefaultAddress)
        End Try
        ' Each failure must raise WorkerCompleted exactly once.
        Assert.Equal(2, completions)
    End Sub

    <Fact>
    Public Sub ThrowingHandlerIsLoggedNotRethrown()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Points Mono's event log at a fresh temporary folder, so entries can be read back as
        ' files.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & folder)
        ' The waiting handler runs before the throwing one, so the result is set, and the
        ' exception must not reach this call.
        Assert.NotNull(Rate(NewRequest(), Sub(worker) AddHandler worker.WorkerCompleted, Sub(result As ComRaterResponse) Throw New InvalidOperationException("host handler failed")))
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)

        Dim logged = Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f))
        Assert.Contains(logged, Function(text) text.Contains("RunWorkerComplete event exception") AndAlso text.Contains("host handler failed"))
    End Sub

    <Fact>
    Public Sub ProgressHandsOnTheRequestAboutToBeSent()
        Dim sent As Object = Nothing
        ' The progress argument is the request about to be sent, so its CarValue must still be
        ' NewRequest's 20000.
        Rate(NewRequest(), Sub(worker) AddHandler worker.WorkerProgress, Sub(parameters As Object) sent = parameters)

        Assert.Equal(20000, CType(sent, AsyncRater.RenvarexRaterService.QuoteRequest).QuoteInfo.CarValue)
    End Sub

End Class
