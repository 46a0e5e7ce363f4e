' Stand-in for the insurer's rating web service, which can't be had here. It answers the one
' operation that AsyncRater calls, CalcAutoQuote (SOAP 1.1, document/literal), on HttpListener.
' Credentials are not checked. A request it cannot read gets a SOAP fault.
'
' Tariff: each cover element in the request costs 0.2% of its InsuredValue (of the car value when
' that is 0) less its Exemption; the sum is scaled by the days from the start to the expiry date
' over 365 and rounded to cents.
Imports System.Net
Imports System.Xml.Linq
Imports <xmlns="http://tempuri.org/">
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">

Public Module StandInService

    Public Const DefaultAddress As String = "http://localhost:8731/RenvarexRaterService.asmx"

    ''' <summary>
    ''' The last CalcAutoQuote element read, and the premium computed for it.
    ''' </summary>
    Public Property LastRequest As XElement
    Public Property LastPremium As Decimal

    Sub Main(args() As String)
        Dim address = If(args.Length > 0, args(0), DefaultAddress)
        Start(address)
        Console.WriteLine("Rating service stand-in listening at " & address)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Listens on the address's host and port and answers on a background thread until stopped.
    ''' </summary>
    Public Function Start(address As String) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add(New Uri(address).GetLeftPart(UriPartial.Authority) & "/")
        listener.Start()
        Dim thread As New Threading.Thread(Sub() Serve(listener))
        thread.IsBackground = True
        thread.Start()
        Return listener
    End Function

    Private Sub Serve(listener As HttpListener)
        Try
            Do
                Answer(listener.GetContext())
            Loop
        Catch ex As Exception When Not listener.IsListening
        End Try
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim body As XElement
        Try
            Dim quote = XDocument.Load(context.Request.InputStream)...<CalcAutoQuote>.Single()
            Dim premium = Rate(quote)
            LastRequest = quote
            LastPremium = premium
            Console.WriteLine("CalcAutoQuote: " & String.Join(", ", quote...<Covers>.Elements().Select(Function(c) c.Name.LocalName)) & "; premium " & premium)
            body = <CalcAutoQuoteResponse><CalcAutoQuoteResult><TotalPremium><%= premium %></TotalPremium></CalcAutoQuoteResult></CalcAutoQuoteResponse>
        Catch ex As Exception
            context.Response.StatusCode = 500
            body = <soap:Fault><faultcode>soap:Client</faultcode><faultstring><%= ex.Message %></faultstring></soap:Fault>
        End Try
        Dim envelope = <soap:Envelope><soap:Body><%= body %></soap:Body></soap:Envelope>
        context.Response.ContentType = "text/xml; charset=utf-8"
        envelope.Save(context.Response.OutputStream)
        context.Response.Close()
    End Sub

    Private Function Rate(quote As XElement) As Decimal
        Dim info = quote...<QuoteInfo>.Single()
        Dim start As New Date(CInt(info.<StartYear>.Value), CInt(info.<StartMonth>.Value), CInt(info.<StartDay>.Value))
        Dim expiry As New Date(CInt(info.<ExpiryYear>.Value), CInt(info.<ExpiryMonth>.Value), CInt(info.<ExpiryDay>.Value))
        Dim sum As Decimal = 0
        For Each cover In quote...<Covers>.Elements()
            Dim value = CDec(cover.<InsuredValue>.Value)
            If value = 0 Then value = CDec(info.<CarValue>.Value)
            sum += (value - CDec(cover.<Exemption>.Value)) * 0.002D
        Next
        Return Math.Round(sum * (expiry - start).Days / 365, 2)
    End Function

End Module
