Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RenvarexRaterService
    ''' <summary>
    ''' Event pattern for asynchronous Ping completion: sender plus completion arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub PingCompletedEventHandler(ByVal sender As Object, ByVal e As PingCompletedEventArgs)
    
    ''' <summary>
    ''' Completion arguments for the asynchronous GetModels call, handed to
    ''' GetModelsCompletedEventHandler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetModelsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Set once by the constructor and only read afterwards; Result reads element 0 alone, so
        ''' any further elements in the array are never used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only the proxy in this assembly builds these; results holds the web method's
        ''' return values in order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception, cancelled and userState as Error, Cancelled and
            ' UserState, which RaiseExceptionIfNecessary checks before Result may be read.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A completion handler can inspect Error and Cancelled without throwing, unlike Result, so
        ''' testing them first avoids an exception here.
        ''' </summary>
        Public ReadOnly Property Result() As Model()
            Get
                ' Throws instead of returning when the call failed or was cancelled: a
                ' TargetInvocationException wrapping Error on failure, an
                ' InvalidOperationException on cancel.
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the web method's return value; the cast expects the model array
                ' the service declares.
                Return CType(Me.results(0),Model())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for GetModels completion; sender is the object raising the completion and
    ''' e carries the model array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetModelsCompletedEventHandler(ByVal sender As Object, ByVal e As GetModelsCompletedEventArgs)
    
    ''' <summary>
    ''' Completion arguments for the asynchronous GetCars call; Result unpacks a car array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetCarsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array passed to the constructor; element 0 is expected to be a Car array or
        ''' Nothing.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend like the other completion arguments, so code outside this assembly cannot build
        ''' one with its own results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Car()
            Get
                ' Same guard as the other results: a failed or cancelled call throws here.
                Me.RaiseExceptionIfNecessary
                ' CType on Nothing yields Nothing, so an empty answer reaches the handler as
                ' Nothing rather than an empty array; any other element type raises
                ' InvalidCastException.
                Return CType(Me.results(0),Car())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetCarsCompletedEventHandler(ByVal sender As Object, ByVal e As GetCarsCompletedEventArgs)
    
    ''' <summary>
    ''' Completion arguments for GetCarInfo; Result holds a single CarInfo, not an array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetCarInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CarInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' A single CarInfo is cast directly, so the handler gets one object or Nothing,
                ' never an array.
                Return CType(Me.results(0),CarInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for GetCarInfo completion, receiving GetCarInfoCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetCarInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetCarInfoCompletedEventArgs)
    
    ''' <summary>
    ''' Completion arguments for CalcAutoQuote; Result carries the QuoteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class CalcAutoQuoteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Unpacks the premium answer for an asynchronous quote; the proxy's synchronous
        ''' CalcAutoQuote returns the same QuoteResponse directly.
        ''' </summary>
        Public ReadOnly Property Result() As QuoteResponse
            Get
                ' Reading the quote after a failed call throws, so check Error or Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),QuoteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for asynchronous quote completion, receiving
    ''' CalcAutoQuoteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub CalcAutoQuoteCompletedEventHandler(ByVal sender As Object, ByVal e As CalcAutoQuoteCompletedEventArgs)
    
    ''' <summary>
    ''' Its arguments carry no Result, so a handler learns only whether the call failed or was
    ''' cancelled, plus its UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetBrandsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBrandsCompletedEventArgs)
    
    ''' <summary>
    ''' Same shape as GetBrands: GetUsagesCompletedEventArgs exposes no result data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetUsagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsagesCompletedEventArgs)
    
    ''' <summary>
    ''' The rating web service's proxy. Its address is the application setting, which a host's .config can
    ''' point elsewhere.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="RenvarexRaterServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class RenvarexRaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each new proxy reads the configured address once here; changing Url afterwards affects
        ''' only that instance.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The value comes from My.MySettings.Default, so the .config value in effect when the
            ' proxy is built decides the endpoint.
            Me.Url = Global.AsyncRater.My.MySettings.Default.AsyncRater_RenvarexRaterService_RenvarexRaterService
        End Sub
        
        ''' <summary>
        ''' Document/literal, wrapped: the three parameters become child elements of one
        ''' CalcAutoQuote element, and the action and namespaces must match what the service
        ''' publishes or the request is not recognised.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CalcAutoQuote", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CalcAutoQuote(ByVal request As QuoteRequest, ByVal username As String, ByVal password As String) As QuoteResponse
            ' Invoke is synchronous: it serializes the arguments in the order given, which must
            ' follow the parameter list, posts them and blocks until the reply arrives or a SOAP
            ' fault is thrown as a SoapException.
            Dim results() As Object = Me.Invoke("CalcAutoQuote", New Object() {request, username, password})
            ' The reply is deserialized into an array whose element 0 is the return value; Worker
            ' makes this call from its background thread.
            Return CType(results(0),QuoteResponse)
        End Function
    End Class
    
    ''' <summary>
    ''' XmlSerializer writes each public read/write property as an element in the service namespace;
    ''' a property left Nothing is left out of the message.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class QuoteRequest
        ''' <summary>
        ''' Worker builds the request through ComQuoteRequest.ToQuoteRequest and then assigns Covers
        ''' itself, so any Covers that conversion produced is overwritten.
        ''' </summary>
        Public Property QuoteInfo As QuoteInfo
        Public Property FeeModifications As FeeModifications
        Public Property Switches As Switches
        Public Property Covers As Covers
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class QuoteInfo
        ''' <summary>
        ''' Value-type fields are always serialized, so an unset CarValue goes out as 0 rather than
        ''' being omitted.
        ''' </summary>
        Public Property CarValue As Integer
        Public Property EngineDisplacement As Short
        Public Property CarSeatsNumber As Short
        Public Property CarUseField As Short
        Public Property RenewalType As Short
        Public Property CarPowerKW As Decimal
        Public Property RiskPackage As Short
        ''' <summary>
        ''' Dates are split into day, month and year Short fields; 15 March 2020 travels as 15, 3
        ''' and 2020, and nothing here checks that they form a real date.
        ''' </summary>
        Public Property FirstReleaseDay As Short
        Public Property FirstReleaseMonth As Short
        Public Property FirstReleaseYear As Short
        Public Property TransferDay As Short
        Public Property TransferMonth As Short
        Public Property TransferYear As Short
        ''' <summary>
        ''' Unlike the value-type fields, a client left Nothing is omitted from the XML rather than
        ''' sent with a zero PostCode.
        ''' </summary>
        Public Property ClientA As Client
        Public Property EurotaxBrand As String
        Public Property EurotaxCarType As String
        Public Property PlateNumber As String
        Public Property StartDay As Short
        Public Property StartMonth As Short
        Public Property StartYear As Short
        Public Property ExpiryDay As Short
        Public Property ExpiryMonth As Short
        Public Property ExpiryYear As Short
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class Client
        Public Property PostCode As Integer
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class FeeModifications
        ''' <summary>
        ''' Driver birth and first-licence dates use the same day, month and year split as
        ''' QuoteInfo.
        ''' </summary>
        Public Property DriverAgeDay As Short
        Public Property DriverAgeMonth As Short
        Public Property DriverAgeYear As Short
        Public Property FirstDriverLicenceDay As Short
        Public Property FirstDriverLicenceMonth As Short
        Public Property FirstDriverLicenceYear As Short
        Public Property DiscountFamily As Decimal
        Public Property DiscountAlarm As Short
        ''' <summary>
        ''' Carried as strings rather than Booleans; the text is passed to the service unchanged.
        ''' </summary>
        Public Property DutyFreeVehicle As String
        Public Property DiscountFireLife As Decimal
        Public Property NumberOfWheels As Short
        Public Property SecondDriverLessThan23Years As String
        Public Property SecondDriverLicenceLessThanYear As String
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class Switches
        Public Property ClientType As Short
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class Covers
        ''' <summary>
        ''' Which covers are filled is decided entirely by Worker.GetCovers; a cover left Nothing is
        ''' not written to the request.
        ''' </summary>
        Public Property BodilyInjury As Cover
        Public Property PropertyDamage As Cover
        Public Property FeeProtect As Cover
        Public Property UninsuredCoverage As Cover
        Public Property RoadAssistance As Cover
        Public Property VehicleTowing As Cover
        Public Property WindshieldDamage As Cover
        Public Property LawCoverage As Cover
        Public Property WeatherDamage As Cover
        Public Property DriverInsurance As Cover
        Public Property Fire As Cover
        Public Property FireTerror As Cover
        Public Property TotalPartialTheft As Cover
        Public Property CarReplacement As Cover
        Public Property OwnDamage As Cover
        Public Property OwnDamageMalicious As Cover
        Public Property OwnDamageTheft As Cover
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class Cover
        ''' <summary>
        ''' Unset fields stay at 0 and False; a law coverage cover from GetCovers sets only
        ''' InsuredValue, so it is sent with Selected False and Exemption 0.
        ''' </summary>
        Public Property InsuredValue As Integer
        Public Property Selected As Boolean
        Public Property Exemption As Integer
    End Class
    
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class QuoteResponse
        ''' <summary>
        ''' Decimal keeps the premium exact; it is the only value the quote answer carries.
        ''' </summary>
        Public Property TotalPremium As Decimal
    End Class
    
    Public Class Model
    End Class
    
    Public Class Car
    End Class
    
    Public Class CarInfo
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class PingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Unlike the result-bearing arguments, the results array is accepted but not stored, so a
        ''' Ping handler has nothing to read back.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetBrandsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results are discarded here too; only Error, Cancelled and UserState reach a GetBrands
        ''' handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetUsagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' As with GetBrands, the results array is ignored and no Result property exists.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
End Namespace
