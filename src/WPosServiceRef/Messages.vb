' WCF message contracts of the WPos ASMX service (http://tempuri.org/), in the form Reference.vb and the stand-in use them.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace WPosServiceRef

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderRequest
        ''' <summary>
        ''' With IsWrapped set to False no extra wrapper element is added, so this single body
        ''' member named NewOrder becomes the root of the message body. Its name and namespace must
        ''' match the service's element exactly.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="NewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As NewOrderRequestBody
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderRequestBody
        ''' <summary>
        ''' EmitDefaultValue False drops a string left as Nothing from the body instead of sending
        ''' an empty element. Order fixes the element sequence from 0 to 5, which must follow the
        ''' service's schema.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>  _
        Public body As String
        ''' <summary>
        ''' total_fee and post_type leave EmitDefaultValue at its default, so they are always
        ''' serialized. A fee of 0 or a type of 0 is still sent as a value, not omitted.
        ''' </summary>
        <DataMemberAttribute(Order:=3)>  _
        Public total_fee As Double
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=4)>  _
        Public attach As String
        <DataMemberAttribute(Order:=5)>  _
        Public post_type As Integer
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderResponse
        ''' <summary>
        ''' The reply body element is named NewOrderResponse, and the received message is read into
        ''' Body.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="NewOrderResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As NewOrderResponseBody
        ''' <summary>
        ''' Declaring the one-argument constructor stops VB from generating a default one, so this
        ''' explicit empty New() is what still allows an instance to be created without arguments.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As NewOrderResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderResponseBody
        ''' <summary>
        ''' The service's answer is one string. A missing element leaves NewOrderResult as Nothing,
        ''' so callers must check for Nothing before parsing it.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public NewOrderResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal NewOrderResult As String)
            Me.NewOrderResult = NewOrderResult
        End Sub
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class testNewOrderRequest
        ''' <summary>
        ''' This has the same wire shape as NewOrder, but the body sits under the testNewOrder
        ''' element, so it names a distinct operation with identical fields.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="testNewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As testNewOrderRequestBody
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class testNewOrderRequestBody
        ''' <summary>
        ''' The fields and their Order values mirror NewOrderRequestBody one for one, yet the two
        ''' classes are separate. A change to one body's fields is not carried over to the other.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>  _
        Public body As String
        <DataMemberAttribute(Order:=3)>  _
        Public total_fee As Double
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=4)>  _
        Public attach As String
        <DataMemberAttribute(Order:=5)>  _
        Public post_type As Integer
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class testNewOrderResponse
        <MessageBodyMemberAttribute(Name:="testNewOrderResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As testNewOrderResponseBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As testNewOrderResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class testNewOrderResponseBody
        ''' <summary>
        ''' testNewOrderResult is read the same way as NewOrderResult and is Nothing when the
        ''' element is absent.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public testNewOrderResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal testNewOrderResult As String)
            Me.testNewOrderResult = testNewOrderResult
        End Sub
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class refundRequest
        ''' <summary>
        ''' The refund body sends only the device, the trade number and the post type. No amount is
        ''' carried.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="refund", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As refundRequestBody
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class refundRequestBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        ''' <summary>
        ''' post_type is always written, even when 0, because EmitDefaultValue is left at its
        ''' default.
        ''' </summary>
        <DataMemberAttribute(Order:=2)>  _
        Public post_type As Integer
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class refundResponse
        <MessageBodyMemberAttribute(Name:="refundResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As refundResponseBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As refundResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class refundResponseBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public refundResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal refundResult As String)
            Me.refundResult = refundResult
        End Sub
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class notifyRequest
        ''' <summary>
        ''' The notify body carries device_ens, spelled differently from the device_en of the other
        ''' requests, plus a free-form data string.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="notify", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As notifyRequestBody
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class notifyRequestBody
        ''' <summary>
        ''' Element names come from the field names, so renaming device_ens or data changes what
        ''' goes on the wire.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_ens As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public data As String
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class notifyResponse
        <MessageBodyMemberAttribute(Name:="notifyResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As notifyResponseBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As notifyResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class notifyResponseBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public notifyResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal notifyResult As String)
            Me.notifyResult = notifyResult
        End Sub
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class queryRequest
        ''' <summary>
        ''' The query body identifies the order by out_trade_no alone.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="query", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As queryRequestBody
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class queryRequestBody
        ''' <summary>
        ''' If out_trade_no is Nothing its element is left out, and the query body goes out with no
        ''' content.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public out_trade_no As String
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class queryResponse
        <MessageBodyMemberAttribute(Name:="queryResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As queryResponseBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As queryResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class queryResponseBody
        ''' <summary>
        ''' Like the other replies, the result is a single string, and no further structure is
        ''' declared for it here.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public queryResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal queryResult As String)
            Me.queryResult = queryResult
        End Sub
    End Class

End Namespace
