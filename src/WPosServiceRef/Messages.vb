' WCF message contracts for the WPos ASMX service (http://tempuri.org/), as a service reference generator emits them.
Namespace WPosServiceRef

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="NewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.NewOrderRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.NewOrderRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>  _
        Public body As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public total_fee As Double
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)>  _
        Public attach As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public post_type As Integer
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer)
            MyBase.New
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.body = body
            Me.total_fee = total_fee
            Me.attach = attach
            Me.post_type = post_type
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class NewOrderResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="NewOrderResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.NewOrderResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.NewOrderResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class NewOrderResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public NewOrderResult As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal NewOrderResult As String)
            MyBase.New
            Me.NewOrderResult = NewOrderResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class testNewOrderRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="testNewOrder", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.testNewOrderRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.testNewOrderRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class testNewOrderRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>  _
        Public body As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public total_fee As Double
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)>  _
        Public attach As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public post_type As Integer
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal body As String, ByVal total_fee As Double, ByVal attach As String, ByVal post_type As Integer)
            MyBase.New
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.body = body
            Me.total_fee = total_fee
            Me.attach = attach
            Me.post_type = post_type
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class testNewOrderResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="testNewOrderResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.testNewOrderResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.testNewOrderResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class testNewOrderResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public testNewOrderResult As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal testNewOrderResult As String)
            MyBase.New
            Me.testNewOrderResult = testNewOrderResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class refundRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="refund", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.refundRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.refundRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class refundRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_en As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public out_trade_no As String
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public post_type As Integer
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal device_en As String, ByVal out_trade_no As String, ByVal post_type As Integer)
            MyBase.New
            Me.device_en = device_en
            Me.out_trade_no = out_trade_no
            Me.post_type = post_type
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class refundResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="refundResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.refundResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.refundResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class refundResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public refundResult As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal refundResult As String)
            MyBase.New
            Me.refundResult = refundResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class notifyRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="notify", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.notifyRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.notifyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class notifyRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public device_ens As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>  _
        Public data As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal device_ens As String, ByVal data As String)
            MyBase.New
            Me.device_ens = device_ens
            Me.data = data
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class notifyResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="notifyResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.notifyResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.notifyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class notifyResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public notifyResult As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal notifyResult As String)
            MyBase.New
            Me.notifyResult = notifyResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class queryRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="query", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.queryRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.queryRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class queryRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public out_trade_no As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal out_trade_no As String)
            MyBase.New
            Me.out_trade_no = out_trade_no
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Partial Public Class queryResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="queryResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As DLL_Payment.WPosServiceRef.queryResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As DLL_Payment.WPosServiceRef.queryResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class queryResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>  _
        Public queryResult As String
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal queryResult As String)
            MyBase.New
            Me.queryResult = queryResult
        End Sub
    End Class

End Namespace
