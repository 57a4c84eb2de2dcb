''' <summary>
''' Starts the WPos stand-in of stubs/ on the localhost address of App.config for the POS tests.
''' </summary>
Public Class WPosStandIn
    Implements IDisposable
    Private ReadOnly oProcess As Process

    Public Sub New()
        Dim sExe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WPosService.exe")
        ' Starts the service executable from the test output folder, with the service URL as its
        ' argument. Its output is redirected so the first line can be awaited.
        oProcess = Process.Start(New ProcessStartInfo("mono", """" & sExe & """ http://localhost:8731/PosService.asmx") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the service writes its first line.
        oProcess.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oProcess.Kill()
    End Sub
End Class

''' <summary>
''' The class fixture starts one service process for all tests here and kills it on dispose.
''' </summary>
Public Class PosTests
    Implements IClassFixture(Of WPosStandIn)

    <Fact>
    Public Sub OrderIsPaidQueriedAndRefunded()
        Dim pay As New clsPayment("tc", 0)
        ' A fresh 32-digit hex trade number per test keeps reruns against the same process clear
        ' of the duplicate check.
        Dim sNo As String = Guid.NewGuid().ToString("N")
        Assert.Equal("SUCCESS", pay.NewOrder("DEV1", sNo, "Consultation", "150", "R1", 1))
        Assert.Equal("PAID", pay.QueryOrderStatus(sNo))
        Assert.Equal("SUCCESS", pay.Refund("DEV1", sNo, 1))
        Assert.Equal("REFUNDED", pay.QueryOrderStatus(sNo))
    End Sub

    <Fact>
    Public Sub UnknownRepeatedRefundedAndFreeOrdersAreRefused()
        Dim pay As New clsPayment("tc", 0)
        Dim sNo As String = Guid.NewGuid().ToString("N")
        Assert.Equal("FAIL: unknown out_trade_no", pay.QueryOrderStatus(sNo))
        Assert.Equal("FAIL: unknown out_trade_no", pay.Refund("DEV1", sNo, 1))
        Assert.Equal("FAIL: total_fee must be above 0", pay.NewOrder("DEV1", sNo, "Consultation", "0", "R1", 1))
        Assert.Equal("SUCCESS", pay.NewOrder("DEV1", sNo, "Consultation", "150", "R1", 1))
        Assert.Equal("FAIL: duplicate out_trade_no", pay.NewOrder("DEV1", sNo, "Consultation", "150", "R1", 1))
        Assert.Equal("SUCCESS", pay.Refund("DEV1", sNo, 1))
        ' A refunded order counts as not paid, so a second refund is refused.
        Assert.Equal("FAIL: not paid", pay.Refund("DEV1", sNo, 1))
    End Sub
End Class
