' WCF message contracts for the WPos ASMX service (http://tempuri.org/), as a service reference generator emits them.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace WPosServiceRef

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderRequest
        <MessageBodyMemberAttribute(Name:="NewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As NewOrderRequestBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As NewOrderRequestBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderRequestBody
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
        Public Sub New()
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer)
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.body = body
            Me.total_fee = total_fee
            Me.attach = attach
            Me.post_type = post_type
        End Sub
    End Class

    <MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderResponse
        <MessageBodyMemberAttribute(Name:="NewOrderResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As NewOrderResponseBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As NewOrderResponseBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderResponseBody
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
        <MessageBodyMemberAttribute(Name:="testNewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As testNewOrderRequestBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As testNewOrderRequestBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class testNewOrderRequestBody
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
        Public Sub New()
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer)
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.body = body
            Me.total_fee = total_fee
            Me.attach = attach
            Me.post_type = post_type
        End Sub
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
        <MessageBodyMemberAttribute(Name:="refund", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As refundRequestBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As refundRequestBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class refundRequestBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <DataMemberAttribute(Order:=2)>  _
        Public post_type As Integer
        Public Sub New()
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal post_type As Integer)
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.post_type = post_type
        End Sub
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
        <MessageBodyMemberAttribute(Name:="notify", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As notifyRequestBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As notifyRequestBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class notifyRequestBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_ens As String
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public data As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal device_ens As String, ByVal data As String)
            Me.device_ens = device_ens
            Me.data = data
        End Sub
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
        <MessageBodyMemberAttribute(Name:="query", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As queryRequestBody
        Public Sub New()
        End Sub
        Public Sub New(ByVal Body As queryRequestBody)
            Me.Body = Body
        End Sub
    End Class

    <DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class queryRequestBody
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public out_trade_no As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal out_trade_no As String)
            Me.out_trade_no = out_trade_no
        End Sub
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
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public queryResult As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal queryResult As String)
            Me.queryResult = queryResult
        End Sub
    End Class

End Namespace
