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
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only the proxy in this assembly builds these; results holds the web method's
        ''' return values in order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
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
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Car()
            Get
                ' Same guard as the other results: a failed or cancelled call throws here.
                Me.RaiseExceptionIfNecessary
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
                Return CType(Me.results(0),CarInfo)
            End Get
        End Property
    End Class
    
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
        
        Public ReadOnly Property Result() As QuoteResponse
            Get
                ' Reading the quote after a failed call throws, so check Error or Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),QuoteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub CalcAutoQuoteCompletedEventHandler(ByVal sender As Object, ByVal e As CalcAutoQuoteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetBrandsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBrandsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Delegate Sub GetUsagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsagesCompletedEventArgs)
    
End Namespace
