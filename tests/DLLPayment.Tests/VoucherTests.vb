''' <summary>
''' Adds rows to a table from RefreshVoucher, writes them with SaveVoucher or InsertVoucher through
''' one shared Database, and reads the stored vouchers back to check amounts and counts.
''' </summary>
Public Class VoucherTests
    Private Shared Sub AddVoucher(ByVal pdt As DataTable, ByVal psRegID As String, ByVal pdAmt As Double)
        Dim dr As DataRow = pdt.NewRow()
        dr("reg_id") = psRegID : dr("pay_id") = "1001" : dr("pat_id") = "P1" : dr("voucherItem_id") = 1 : dr("voucher_amt") = pdAmt : dr("create_by") = "admin"
        pdt.Rows.Add(dr)
    End Sub

    <Fact>
    Public Sub VouchersAreSavedAndInsertedUntilOneFails()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("tc", 0)
        Dim dbSave As New Database()
        Dim dt As DataTable = pay.RefreshVoucher("R1")
        AddVoucher(dt, "R1", 50)
        AddVoucher(dt, "R1", 100)
        Assert.True(pay.SaveVoucher(dt, True, dbSave))
        Assert.Equal({50D, 100D}, pay.RefreshVoucher("R1").Rows.Cast(Of DataRow).Select(Function(r) CDec(r("voucher_amt"))).ToArray)

        dt = pay.RefreshVoucher("R9")
        AddVoucher(dt, "R1", 20)
        ' The 30-character reg_id is the row expected to fail. The count of 3 afterwards shows
        ' that the 20 before it stays stored and the 30 after it is never inserted.
        AddVoucher(dt, New String("R"c, 30), 20)
        AddVoucher(dt, "R1", 30)
        Assert.False(pay.InsertVoucher(dt, dbSave))
        Assert.Equal(3, pay.RefreshVoucher("R1").Rows.Count)
    End Sub
End Class
