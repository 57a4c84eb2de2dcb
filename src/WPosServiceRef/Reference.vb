Imports System.ServiceModel
Imports System.ServiceModel.Channels

Namespace WPosServiceRef
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WPosServiceRef.PosServiceSoap")>  _
    Public Interface PosServiceSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/NewOrder", ReplyAction:="*")>  _
        Function NewOrder(ByVal request As DLL_Payment.WPosServiceRef.NewOrderRequest) As DLL_Payment.WPosServiceRef.NewOrderResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/testNewOrder", ReplyAction:="*")>  _
        Function testNewOrder(ByVal request As DLL_Payment.WPosServiceRef.testNewOrderRequest) As DLL_Payment.WPosServiceRef.testNewOrderResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/refund", ReplyAction:="*")>  _
        Function refund(ByVal request As DLL_Payment.WPosServiceRef.refundRequest) As DLL_Payment.WPosServiceRef.refundResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/notify", ReplyAction:="*")>  _
        Function notify(ByVal request As DLL_Payment.WPosServiceRef.notifyRequest) As DLL_Payment.WPosServiceRef.notifyResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/query", ReplyAction:="*")>  _
        Function query(ByVal request As DLL_Payment.WPosServiceRef.queryRequest) As DLL_Payment.WPosServiceRef.queryResponse
    End Interface
    
    ''' <summary>
    ''' A SOAP client that extends ClientBase and implements the contract. Each operation comes in
    ''' two forms. One takes and returns the wrapper types and hands them straight to the channel.
    ''' The other takes plain arguments, fills a fresh request body, calls the wrapper form through
    ''' the interface and returns just the result string from the response body. Code outside this
    ''' class can use either form, but the plain overloads are the ones intended for everyday use.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PosServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of DLL_Payment.WPosServiceRef.PosServiceSoap)
        Implements DLL_Payment.WPosServiceRef.PosServiceSoap
        
        ''' <summary>
        ''' Takes binding and address from the application's configuration for the contract name
        ''' given on PosServiceSoap, so a matching client endpoint entry must exist in config or
        ''' construction fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Chooses the named endpoint entry from configuration, which is needed when more than one
        ''' entry serves this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding from the named configuration entry but replaces its address with the
        ''' given string, so one config entry can serve several servers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all: the caller supplies both binding and address in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this wrapper-typed form from IntelliSense, steering
        ''' callers to the plain overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function NewOrder(ByVal request As DLL_Payment.WPosServiceRef.NewOrderRequest) As DLL_Payment.WPosServiceRef.NewOrderResponse Implements DLL_Payment.WPosServiceRef.PosServiceSoap.NewOrder
            ' Channel is created and opened by ClientBase on first use and reused for later calls
            ' on the same client, so every operation on this instance shares it.
            Return MyBase.Channel.NewOrder(request)
        End Function
        
        ''' <summary>
        ''' Copies each argument into the matching body field. For example, out_trade_no "A1" with
        ''' total_fee 9.5 sends those exact values, and whatever string the service puts in
        ''' NewOrderResult comes back unchanged; nothing in this method interprets it.
        ''' </summary>
        Public Function NewOrder(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer) As String
            Dim inValue As DLL_Payment.WPosServiceRef.NewOrderRequest = New DLL_Payment.WPosServiceRef.NewOrderRequest()
            inValue.Body = New DLL_Payment.WPosServiceRef.NewOrderRequestBody()
            inValue.Body.device_en = device_en
            inValue.Body.out_trade_no = out_trade_no
            inValue.Body.body = body
            inValue.Body.total_fee = total_fee
            inValue.Body.attach = attach
            inValue.Body.post_type = post_type
            ' The cast makes the call resolve to the interface implementation, which is the
            ' wrapper-typed method above, and so goes through the channel.
            Dim retVal As DLL_Payment.WPosServiceRef.NewOrderResponse = CType(Me,DLL_Payment.WPosServiceRef.PosServiceSoap).NewOrder(inValue)
            Return retVal.Body.NewOrderResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function testNewOrder(ByVal request As DLL_Payment.WPosServiceRef.testNewOrderRequest) As DLL_Payment.WPosServiceRef.testNewOrderResponse Implements DLL_Payment.WPosServiceRef.PosServiceSoap.testNewOrder
            Return MyBase.Channel.testNewOrder(request)
        End Function
        
        ''' <summary>
        ''' Same argument shape and flow as NewOrder, but it uses its own request and response types
        ''' and SOAP action, so the service treats it as a separate operation.
        ''' </summary>
        Public Function testNewOrder(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer) As String
            Dim inValue As DLL_Payment.WPosServiceRef.testNewOrderRequest = New DLL_Payment.WPosServiceRef.testNewOrderRequest()
            inValue.Body = New DLL_Payment.WPosServiceRef.testNewOrderRequestBody()
            inValue.Body.device_en = device_en
            inValue.Body.out_trade_no = out_trade_no
            inValue.Body.body = body
            inValue.Body.total_fee = total_fee
            inValue.Body.attach = attach
            inValue.Body.post_type = post_type
            Dim retVal As DLL_Payment.WPosServiceRef.testNewOrderResponse = CType(Me,DLL_Payment.WPosServiceRef.PosServiceSoap).testNewOrder(inValue)
            Return retVal.Body.testNewOrderResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function refund(ByVal request As DLL_Payment.WPosServiceRef.refundRequest) As DLL_Payment.WPosServiceRef.refundResponse Implements DLL_Payment.WPosServiceRef.PosServiceSoap.refund
            Return MyBase.Channel.refund(request)
        End Function
        
        ''' <summary>
        ''' Sends only the device, trade number and post type; no amount is carried, so the service
        ''' must identify what to refund from out_trade_no.
        ''' </summary>
        Public Function refund(ByVal device_en As String, ByVal out_trade_no As String, ByVal post_type As Integer) As String
            Dim inValue As DLL_Payment.WPosServiceRef.refundRequest = New DLL_Payment.WPosServiceRef.refundRequest()
            inValue.Body = New DLL_Payment.WPosServiceRef.refundRequestBody()
            inValue.Body.device_en = device_en
            inValue.Body.out_trade_no = out_trade_no
            inValue.Body.post_type = post_type
            Dim retVal As DLL_Payment.WPosServiceRef.refundResponse = CType(Me,DLL_Payment.WPosServiceRef.PosServiceSoap).refund(inValue)
            Return retVal.Body.refundResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function notify(ByVal request As DLL_Payment.WPosServiceRef.notifyRequest) As DLL_Payment.WPosServiceRef.notifyResponse Implements DLL_Payment.WPosServiceRef.PosServiceSoap.notify
            Return MyBase.Channel.notify(request)
        End Function
        
        ''' <summary>
        ''' Unlike the other operations it takes device_ens and a free-form data string, both passed
        ''' through unchanged.
        ''' </summary>
        Public Function notify(ByVal device_ens As String, ByVal data As String) As String
            Dim inValue As DLL_Payment.WPosServiceRef.notifyRequest = New DLL_Payment.WPosServiceRef.notifyRequest()
            inValue.Body = New DLL_Payment.WPosServiceRef.notifyRequestBody()
            inValue.Body.device_ens = device_ens
            inValue.Body.data = data
            Dim retVal As DLL_Payment.WPosServiceRef.notifyResponse = CType(Me,DLL_Payment.WPosServiceRef.PosServiceSoap).notify(inValue)
            Return retVal.Body.notifyResult
        End Function
        
        ''' <summary>
        ''' This implementation is not named query, so a call to query on the class reaches the
        ''' plain String overload below and not this method.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WPosServiceRef_PosServiceSoap_query(ByVal request As DLL_Payment.WPosServiceRef.queryRequest) As DLL_Payment.WPosServiceRef.queryResponse Implements DLL_Payment.WPosServiceRef.PosServiceSoap.query
            Return MyBase.Channel.query(request)
        End Function
        
        ''' <summary>
        ''' Identifies the order by out_trade_no alone; no device or post type is sent.
        ''' </summary>
        Public Function query(ByVal out_trade_no As String) As String
            Dim inValue As DLL_Payment.WPosServiceRef.queryRequest = New DLL_Payment.WPosServiceRef.queryRequest()
            inValue.Body = New DLL_Payment.WPosServiceRef.queryRequestBody()
            inValue.Body.out_trade_no = out_trade_no
            ' The cast is the only way to reach the wrapper-typed query by that name, since the
            ' class member implementing it has a different name.
            Dim retVal As DLL_Payment.WPosServiceRef.queryResponse = CType(Me,DLL_Payment.WPosServiceRef.PosServiceSoap).query(inValue)
            Return retVal.Body.queryResult
        End Function
    End Class
End Namespace
