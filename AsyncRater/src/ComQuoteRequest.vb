' Holds a vehicle insurance quote request that a COM client fills in field by field, then converts
' it into the nested request object expected by the rater service. The caller sets the
' credentials, quotation, driver and fee values first. ToQuoteRequest then builds the quote info,
' client, switches and fee modification objects, narrowing each numeric value to the service's
' type. The conversion also adds a start date taken from the current clock and an expiry one year
' or six months later, chosen by the renewal type.
Imports System.Runtime.InteropServices

''' <summary>
''' Exposing the class to COM lets unmanaged clients create it and set its public fields and
''' properties directly. ToQuoteRequest opts out with its own attribute and is Friend, so only
''' managed code in this assembly performs the conversion.
''' </summary>
<ComVisibleAttribute(True)> _
Public Class ComQuoteRequest

#Region " Credentials "

    Property Username As String

    Property Password As String

#End Region

#Region " Quotation Attributes "

    ''' <summary>
    ''' Several numeric fields are wider than the service fields they feed. ToQuoteRequest narrows
    ''' them with CShort or CInt, which throw an OverflowException when a value is outside the
    ''' target range, for example an EngineDisplacement above 32767.
    ''' </summary>
    Public ClientType As Integer
    Public CarValue As Long
    Public EngineDisplacement As Long

    ''' <summary>
    ''' Only a RenewalType of exactly 1 gives a one-year term in ToQuoteRequest. Every other value,
    ''' including 0, gives six months.
    ''' </summary>
    Public RenewalType As Long
    ''' <summary>
    ''' Converted with CDec, so a non-finite Double such as NaN throws an OverflowException during
    ''' conversion.
    ''' </summary>
    Public CarPowerKW As Double
    Public RiskPackage As Long

    ''' <summary>
    ''' Release and transfer dates travel as separate day, month and year numbers, each narrowed to
    ''' Short. They are copied unchanged, with no check that they form a real calendar date.
    ''' </summary>
    Public FirstReleaseDay As Long
    Public FirstReleaseMonth As Long
    Public FirstReleaseYear As Long
    Public TransferDay As Long
    Public TransferMonth As Long
    Public TransferYear As Long
    ''' <summary>
    ''' Copied onto the client sub-object of the quote info rather than onto the quote info itself.
    ''' </summary>
    Public PostCode As Long
    Public EurotaxBrand As String
    Public EurotaxCarType As String
    Public PlateNumber As String

    ' Driver Age and Licence
    Public DriverAgeDay As Integer
    Public DriverAgeMonth As Integer
    Public DriverAgeYear As Integer
    Public FirstDriverLicenceDay As Integer
    Public FirstDriverLicenceMonth As Integer
    Public FirstDriverLicenceYear As Integer

    ' Fee Modifications
    Public DiscountFamily As Double
    Public DiscountAlarm As Integer
    Public DutyFreeVehicle As String
    Public DiscountFireLife As Double

    Public NumberOfWheels As Integer
    Public SecondDriverLessThan23Years As String
    Public SecondDriverLicenceLessThanYear As String

#End Region

#Region " Coverages "

    Public Property BodilyInjury As Boolean
    Public Property PropertyDamage As Boolean
    Public Property ToolBodilyInjury As Boolean
    Public Property ToolPropertyDamage As Boolean
    Public Property FeeProtect As Boolean
    Public Property UninsuredCoverage As Boolean
    Public Property LawCoverage As Boolean
    Public Property WindshieldDamage As Boolean
    Public Property WeatherDamage As Boolean
    Public Property DriverInsurance As Boolean
    Public Property Fire As Boolean
    Public Property FireTerror As Boolean
    Public Property FireTrailer As Boolean
    Public Property TotalPartialTheft As Boolean
    Public Property OwnDamageTheft As Boolean
    Public Property CarReplacement As Boolean
    Public Property OwnDamage As Boolean
    Public Property OwnDamageMalicious As Boolean
    Public Property VehicleTowing As Boolean
    Public Property RoadAssistance As Boolean
    Public OwnDamageExemption As Integer
    Public WindshieldAmount As Integer
    Public LawCoverageAmount As Integer
    Public DriverInsuranceAmount As Integer

#End Region

    ''' <summary>
    ''' Builds a QuoteRequest structure from this object.
    ''' </summary>
    ''' <returns>A QuoteRequest structure.</returns>
    <ComVisible(False)> _
    Friend Function ToQuoteRequest() As RenvarexRaterService.QuoteRequest

        ' QuoteInfo, its ClientA and FeeModifications are created before any member is assigned,
        ' because setting a member on a nested object that is still Nothing throws a
        ' NullReferenceException.
        Dim quoteRequest As New RenvarexRaterService.QuoteRequest
        quoteRequest.QuoteInfo = New RenvarexRaterService.QuoteInfo
        quoteRequest.QuoteInfo.ClientA = New RenvarexRaterService.Client
        quoteRequest.FeeModifications = New RenvarexRaterService.FeeModifications

        ' General
        quoteRequest.QuoteInfo.CarValue = CInt(CarValue)
        quoteRequest.QuoteInfo.EngineDisplacement = CShort(EngineDisplacement)
        ' Seat count and use field are fixed here rather than taken from the caller, so every
        ' request carries the same two values.
        quoteRequest.QuoteInfo.CarSeatsNumber = 5
        quoteRequest.QuoteInfo.CarUseField = 500

        ' Release Date
        quoteRequest.QuoteInfo.RenewalType = CShort(RenewalType)
        quoteRequest.QuoteInfo.CarPowerKW = CDec(CarPowerKW)
        quoteRequest.QuoteInfo.RiskPackage = CShort(RiskPackage)
        quoteRequest.QuoteInfo.FirstReleaseDay = CShort(FirstReleaseDay)
        quoteRequest.QuoteInfo.FirstReleaseMonth = CShort(FirstReleaseMonth)
        quoteRequest.QuoteInfo.FirstReleaseYear = CShort(FirstReleaseYear)
        quoteRequest.QuoteInfo.TransferDay = CShort(TransferDay)
        quoteRequest.QuoteInfo.TransferMonth = CShort(TransferMonth)
        quoteRequest.QuoteInfo.TransferYear = CShort(TransferYear)
        quoteRequest.QuoteInfo.ClientA.PostCode = CInt(PostCode)
        quoteRequest.QuoteInfo.EurotaxBrand = EurotaxBrand
        quoteRequest.QuoteInfo.EurotaxCarType = EurotaxCarType
        quoteRequest.QuoteInfo.PlateNumber = PlateNumber

        ' Duration
        Dim today = Date.Now
        ' All start and expiry parts come from the single today value captured above, so a call
        ' running across midnight cannot mix days from two different dates.
        quoteRequest.QuoteInfo.StartDay = CShort(today.Day)
        quoteRequest.QuoteInfo.StartMonth = CShort(today.Month)
        quoteRequest.QuoteInfo.StartYear = CShort(today.Year)
        ' The test reads the value already narrowed to Short, so a RenewalType outside the Short
        ' range has thrown before reaching this branch.
        If quoteRequest.QuoteInfo.RenewalType = 1 Then
            quoteRequest.QuoteInfo.ExpiryDay = CShort(today.AddYears(1).Day)
            quoteRequest.QuoteInfo.ExpiryMonth = CShort(today.AddYears(1).Month)
            quoteRequest.QuoteInfo.ExpiryYear = CShort(today.AddYears(1).Year)
        Else
            ' AddMonths clamps to the last day of the target month, so a start on day 31 gives an
            ' expiry on day 30 when the month six months later has only 30 days.
            quoteRequest.QuoteInfo.ExpiryDay = CShort(today.AddMonths(6).Day)
            quoteRequest.QuoteInfo.ExpiryMonth = CShort(today.AddMonths(6).Month)
            quoteRequest.QuoteInfo.ExpiryYear = CShort(today.AddMonths(6).Year)
        End If

        ' Client Type
        quoteRequest.Switches = New RenvarexRaterService.Switches
        ' Switches is created just before this line, and ClientType is the only member set on it.
        quoteRequest.Switches.ClientType = CShort(ClientType)

        ' Driver Age and Licence
        quoteRequest.FeeModifications = New RenvarexRaterService.FeeModifications
        ' Driver birth and first licence dates are also passed as separate day, month and year
        ' parts, each narrowed with CShort.
        quoteRequest.FeeModifications.DriverAgeDay = CShort(DriverAgeDay)
        quoteRequest.FeeModifications.DriverAgeMonth = CShort(DriverAgeMonth)
        quoteRequest.FeeModifications.DriverAgeYear = CShort(DriverAgeYear)
        quoteRequest.FeeModifications.FirstDriverLicenceDay = CShort(FirstDriverLicenceDay)
        quoteRequest.FeeModifications.FirstDriverLicenceMonth = CShort(FirstDriverLicenceMonth)
        quoteRequest.FeeModifications.FirstDriverLicenceYear = CShort(FirstDriverLicenceYear)

        ' Fee Modifications
        quoteRequest.FeeModifications.DiscountFamily = CDec(DiscountFamily)
        quoteRequest.FeeModifications.DiscountAlarm = CShort(DiscountAlarm)
        ' String flags are passed through as given, so a Nothing value from the caller stays
        ' Nothing in the request.
        quoteRequest.FeeModifications.DutyFreeVehicle = DutyFreeVehicle
        quoteRequest.FeeModifications.DiscountFireLife = CDec(DiscountFireLife)
        quoteRequest.FeeModifications.NumberOfWheels = CShort(NumberOfWheels)
        quoteRequest.FeeModifications.SecondDriverLessThan23Years = SecondDriverLessThan23Years
        quoteRequest.FeeModifications.SecondDriverLicenceLessThanYear = SecondDriverLicenceLessThanYear

        Return quoteRequest

    End Function

End Class
