' Exposes a COM-visible control that runs one auto quote on a BackgroundWorker and reports back
' through events. A caller passes a ComQuoteRequest to Init. DoWork converts the request, attaches
' covers from GetCovers, reports the built request as progress, then calls the rating service.
' RunWorkerCompleted turns either an error or a result into one WorkerCompleted event. Exceptions
' from event handlers are logged and not propagated.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports AsyncRater.RenvarexRaterService

''' <summary>
''' The three GUIDs passed to ComClass match the ClassId, InterfaceId and EventsId constants, so
''' each pair must be kept identical.
''' </summary>
<ComClass("db5b9236-4aa7-4a5d-a32d-ceb6af2dc3e2", "2c24921f-2357-4215-9759-0ba865a65d7a", "1c1e69dc-d641-41b3-9394-b002de631c4d")> _
Public Class Worker
    Inherits Control

    Public Const ClassId As String = "db5b9236-4aa7-4a5d-a32d-ceb6af2dc3e2"
    Public Const InterfaceId As String = "2c24921f-2357-4215-9759-0ba865a65d7a"
    Public Const EventsId As String = "1c1e69dc-d641-41b3-9394-b002de631c4d"

    ''' <summary>
    ''' Replaces the worker created in New. Because the field is WithEvents, this assignment moves
    ''' the Handles subscriptions to the new instance, so a run started by an earlier Init stops
    ''' raising events here. The request becomes e.Argument in DoWork.
    ''' </summary>
    Public Sub Init(request As ComQuoteRequest)
        mBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        mBackgroundWorker.WorkerReportsProgress = True
        mBackgroundWorker.WorkerSupportsCancellation = True
        mBackgroundWorker.RunWorkerAsync(request)
    End Sub

    Private WithEvents mBackgroundWorker As System.ComponentModel.BackgroundWorker

    Private Property Cancel As Boolean

    Public Event WorkerProgress(ByVal parameters As Object)
    Public Event WorkerCompleted(ByVal result As ComRaterResponse)

    ' Do not remove

    Public Sub New()
        mBackgroundWorker = New BackgroundWorker
        CreateHandle() ' Was not fired in VB6 hack
    End Sub

    ''' <summary>
    ''' Runs off the caller's thread; an exception here surfaces as e.Error in RunWorkerCompleted.
    ''' </summary>
    Private Sub mBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles mBackgroundWorker.DoWork
        Dim request = CType(e.Argument, ComQuoteRequest)

        Dim realRequest = request.ToQuoteRequest
        Dim selectedPackage As Package
        ' Each known RiskPackage maps to the Package member with the same value; a value matching
        ' none, such as 99, leaves selectedPackage at its default of 0.
        Select Case request.RiskPackage
            Case Package.Necessary
                selectedPackage = Package.Necessary
            Case Package.Enhanced
                selectedPackage = Package.Enhanced
            Case Package.Absolute
                selectedPackage = Package.Absolute
            Case Package.ProtectClassic
                selectedPackage = Package.ProtectClassic
            Case Package.ProtectExtra
                selectedPackage = Package.ProtectExtra
            Case Package.ProtectPremium
                selectedPackage = Package.ProtectPremium
            Case Package.E10
                selectedPackage = Package.E10
        End Select
        realRequest.Covers = GetCovers(request, selectedPackage, request.OwnDamageExemption)
        ' Reports 0 percent with the fully built request as UserState before the service call, so
        ' WorkerProgress listeners see what is sent.
        CType(sender, BackgroundWorker).ReportProgress(0, realRequest)
        ' A blocking call made with the caller's credentials; its converted response becomes
        ' e.Result.
        Dim result = ServiceProxy.CalcAutoQuote(realRequest, request.Username, request.Password)
        e.Result = ComRaterResponse.FromResponse(result)
    End Sub

    Private Sub mBackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles mBackgroundWorker.ProgressChanged
        Try
            RaiseEvent WorkerProgress(e.UserState)
        Catch ex As Exception
            Logger.Write("ProgressChanged event exception. Ex=" & ex.ToString, EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub mBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mBackgroundWorker.RunWorkerCompleted
        ' A quote that failed is logged and raised as WorkerCompleted(Nothing); otherwise
        ' WorkerCompleted is raised only for a non-null result. A handler's exception is logged
        ' and not rethrown.
        If e.Error IsNot Nothing Then Logger.Write("DoWork exception. Ex=" & e.Error.ToString, EventLogEntryType.Error)
        If e.Error IsNot Nothing OrElse Not e.Result Is Nothing Then
            Try
                ' e.Result is read only when Error is Nothing, because
                ' RunWorkerCompletedEventArgs.Result throws when the operation failed.
                RaiseEvent WorkerCompleted(If(e.Error Is Nothing, CType(e.Result, ComRaterResponse), Nothing))
            Catch ex As Exception
                Logger.Write("RunWorkerComplete event exception. Ex=" & ex.ToString, EventLogEntryType.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every request gets bodily injury and property damage at 1,000,000 each, plus fee protection
    ''' and uninsured coverage, all selected. Road assistance or vehicle towing is added, never
    ''' both. Each optional cover below is created only when its request flag is true; otherwise its
    ''' property stays unset.
    ''' </summary>
    Private Function GetCovers(ByVal comRequest As ComQuoteRequest, ByVal riskPackage As Package, ByVal ownDamageExemption As Integer) As Covers

        Dim result = New Covers
        result.BodilyInjury = New Cover
        result.BodilyInjury.InsuredValue = 1000000
        result.BodilyInjury.Selected = True
        result.PropertyDamage = New Cover
        result.PropertyDamage.InsuredValue = 1000000
        result.PropertyDamage.Selected = True
        result.FeeProtect = New Cover
        result.FeeProtect.Selected = True
        result.UninsuredCoverage = New Cover
        result.UninsuredCoverage.Selected = True
        If comRequest.RoadAssistance Then
            result.RoadAssistance = New Cover
            result.RoadAssistance.Selected = True
        Else
            result.VehicleTowing = New Cover
            result.VehicleTowing.Selected = True
        End If
        ' The windshield, law and driver covers take the requested amount as InsuredValue. The
        ' windshield exemption is fixed at 50.
        If comRequest.WindshieldDamage Then
            result.WindshieldDamage = New Cover
            result.WindshieldDamage.InsuredValue = comRequest.WindshieldAmount
            result.WindshieldDamage.Exemption = 50
        End If
        If comRequest.LawCoverage Then
            result.LawCoverage = New Cover
            result.LawCoverage.InsuredValue = comRequest.LawCoverageAmount
        End If
        ' Weather damage uses a fixed exemption of 200.
        If comRequest.WeatherDamage Then
            result.WeatherDamage = New Cover
            result.WeatherDamage.Selected = True
            result.WeatherDamage.Exemption = 200
        End If
        If comRequest.DriverInsurance Then
            result.DriverInsurance = New Cover
            result.DriverInsurance.InsuredValue = comRequest.DriverInsuranceAmount
        End If
        If comRequest.Fire Then
            result.Fire = New Cover
            result.Fire.Selected = True
        End If
        If comRequest.FireTerror Then
            result.FireTerror = New Cover
            result.FireTerror.Selected = True
        End If
        If comRequest.TotalPartialTheft Then
            result.TotalPartialTheft = New Cover
            result.TotalPartialTheft.Selected = True
        End If
        If comRequest.CarReplacement Then
            result.CarReplacement = New Cover
            result.CarReplacement.Selected = True
        End If
        ' The own damage exemption comes from the argument, which DoWork fills from
        ' request.OwnDamageExemption.
        If comRequest.OwnDamage Then
            result.OwnDamage = New Cover
            result.OwnDamage.Selected = True
            result.OwnDamage.Exemption = ownDamageExemption
        End If
        If comRequest.OwnDamageMalicious Then
            result.OwnDamageMalicious = New Cover
            result.OwnDamageMalicious.Selected = True
        End If
        If comRequest.OwnDamageTheft Then
            result.OwnDamageTheft = New Cover
            result.OwnDamageTheft.Selected = True
        End If
        Return result
    End Function

End Class
