' Stand-in for the WPos online POS payment server (the payment device itself is not rebuilt).
' Serves the PosServiceSoap contract over SOAP 1.1 (BasicHttpBinding) from an in-memory order list.
' Answers: NewOrder/testNewOrder/refund/notify -> "SUCCESS"; query -> "PAID" or "REFUNDED";
' errors -> "FAIL: unknown out_trade_no", "FAIL: duplicate out_trade_no", "FAIL: not paid",
' "FAIL: total_fee must be above 0".
' Usage: mono WPosService.exe [address]; it runs until killed.
Imports System.ServiceModel
Imports System.Threading
Imports DLL_Payment.WPosServiceRef

Public Class Order
    Public Device As String, TradeNo As String, Body As String, Fee As Double, Attach As String, PostType As Integer
    Public State As String
End Class

Public Class PosService
    Implements PosServiceSoap

    Private Shared ReadOnly Orders As New List(Of Order)

    Private Shared Function Find(no As String) As Order
        Return Orders.Find(Function(o) o.TradeNo = no)
    End Function

    Private Shared Function Record(device As String, no As String, body As String, fee As Double, attach As String, postType As Integer) As String
        SyncLock Orders
            If Find(no) IsNot Nothing Then Return "FAIL: duplicate out_trade_no"
            If Not (fee > 0) Then Return "FAIL: total_fee must be above 0"
            Orders.Add(New Order With {.Device = device, .TradeNo = no, .Body = body, .Fee = fee, .Attach = attach, .PostType = postType, .State = "PAID"})
            Return "SUCCESS"
        End SyncLock
    End Function

    Public Function NewOrder(request As NewOrderRequest) As NewOrderResponse Implements PosServiceSoap.NewOrder
        Dim b = request.Body
        Return New NewOrderResponse(New NewOrderResponseBody(Record(b.device_en, b.out_trade_no, b.body, b.total_fee, b.attach, b.post_type)))
    End Function

    Public Function testNewOrder(request As testNewOrderRequest) As testNewOrderResponse Implements PosServiceSoap.testNewOrder
        Dim b = request.Body
        Return New testNewOrderResponse(New testNewOrderResponseBody(Record(b.device_en, b.out_trade_no, b.body, b.total_fee, b.attach, b.post_type)))
    End Function

    Public Function refund(request As refundRequest) As refundResponse Implements PosServiceSoap.refund
        Dim r As String
        SyncLock Orders
            Dim o = Find(request.Body.out_trade_no)
            If o Is Nothing Then
                r = "FAIL: unknown out_trade_no"
            ElseIf o.State <> "PAID" Then
                r = "FAIL: not paid"
            Else
                o.State = "REFUNDED"
                r = "SUCCESS"
            End If
        End SyncLock
        Return New refundResponse(New refundResponseBody(r))
    End Function

    Public Function notify(request As notifyRequest) As notifyResponse Implements PosServiceSoap.notify
        Return New notifyResponse(New notifyResponseBody("SUCCESS"))
    End Function

    Public Function query(request As queryRequest) As queryResponse Implements PosServiceSoap.query
        Dim r As String
        SyncLock Orders
            Dim o = Find(request.Body.out_trade_no)
            r = If(o Is Nothing, "FAIL: unknown out_trade_no", o.State)
        End SyncLock
        Return New queryResponse(New queryResponseBody(r))
    End Function
End Class

Module Program
    Sub Main(args As String())
        Dim address = If(args.Length > 0, args(0), "http://localhost:8731/PosService.asmx")
        Dim host As New ServiceHost(GetType(PosService), New Uri(address))
        host.AddServiceEndpoint(GetType(PosServiceSoap), New BasicHttpBinding(), "")
        host.Open()
        Console.WriteLine("listening on " & address)
        Console.Out.Flush()
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
