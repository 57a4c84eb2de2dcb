''' <summary>
''' Seeds one saved payment for registration R1 and reads it back through each Refresh and Get
''' loader of clsPayment. The payment has tax settings, a consultation line, a prepaid package line,
''' a 九折 discount line, and two vouchers, one of them void. The prepayment flag of
''' RefreshPatPaymentDtl and the lookup of an item's herb days are also checked against NULL and
''' missing data.
''' </summary>
Public Class LoadTests
    Private Sub SeedPayment()
        Reset("tax_default", "1", "tax_rate", "0.05", "tax_name_tc", "稅", "tax_name_sc", "税", "tax_name_en", "Tax")
        SeedRegistration()
        Exec("INSERT INTO payment (pay_id, pay_row, reg_id, pat_id, pay_total_amt, pay_tax_rate, pay_tax_name_en, pay_tax_amt) VALUES ('1001', 0, 'R1', 'P1', 150, 5, 'Tax', 7.5)")
        AddLine("1001", 1, "診金", "ITEM", 1, 1, 150, "*", 1, 150)
        AddLine("1001", 2, "套票項目", "PACKAGE", 5, 1, 0, "*", 1, 0, "900;1", 1, 0)
        AddLine("1001", 3, "九折", "DISCOUNT", 1, 1, 0, "*", 0.9, -15)
        Exec("INSERT INTO voucher (reg_id, pay_id, pat_id, voucherItem_id, voucher_amt, voucher_void) VALUES ('R1', '1001', 'P1', 1, 50, 0), ('R1', '1001', 'P1', 1, 50, 1)")
    End Sub

    <Fact>
    Public Sub LoadsTheRegistrationsPaymentData()
        SeedPayment()
        Dim pay As New clsPayment("tc", 0)
        Assert.Equal("陳大文", pay.RefreshPatInfo("P1").DataTable.Rows(0)("pat_chi_name"))
        Assert.Equal(2, pay.RefreshPaymentGrp().DataTable.Rows.Count)
        Assert.Equal(2, pay.RefreshDisctGrp().DataTable.Rows.Count)
        Assert.Equal("診金連藥費", pay.RefreshPayment().DataTable.Rows(0)("payItem_type_tc"))
        Assert.Equal(3, pay.RefreshDiscount().DataTable.Rows.Count)
        Assert.Equal("針灸", pay.RefreshPackage().DataTable.Rows(0)("packDtl_name_tc"))
        Assert.Equal(8, pay.RefreshPatPackage("P1").DataTable.Rows(0)("patpack_used"))
        Assert.Equal("1001", pay.GetPaymentList("R1").DataTable.Rows(0)("pay_id"))
        Assert.Equal("Cash", pay.GetPaymentMethod().DataTable.Rows(0)("payMethod_name_en"))
        Dim dtDtl As DataTable = pay.RefreshPatPaymentDtl("R1", False).DataTable
        ' Only the item and package lines are detail lines. The discount line comes back through
        ' RefreshPatDisctDtl instead, with its subtotal as text to two decimals.
        Assert.Equal(2, dtDtl.Rows.Count)
        Assert.Equal("針灸", dtDtl.Rows(1)("patpack_packDtl_name_tc"))
        Dim dtDisct As DataTable = pay.RefreshPatDisctDtl("R1").DataTable
        Assert.Equal("-15.00", dtDisct.Rows(0)("payDtl_subtotal"))
        ' The void voucher is left out.
        Assert.Equal(1, pay.RefreshVoucher("R1").Rows.Count)
        Assert.Equal(150D, CDec(pay.GetPaymentCU("1001").DataTable.Rows(0)("pay_total_amt")))
        Assert.Equal("Main", pay.refreshLocationID().DataTable.Rows(0)("location_name"))
        Assert.Equal(7.5D, CDec(pay.GetTaxDtl("R1").Rows(0)("pay_tax_amt")))
        ' Returns the item's payItem_herb_day of 3.
        Assert.Equal(3.0, pay.GetConsultWithPresDay(1, 1))
    End Sub

    <Fact>
    Public Sub PrepaymentModeAndMissingItemsLoadLess()
        SeedPayment()
        Dim pay As New clsPayment("tc", 0)
        ' In prepayment mode, only the prepaid package line of group 5 is loaded.
        Assert.Equal(5, pay.RefreshPatPaymentDtl("R1", True).DataTable.Rows(0)("payGrp_id"))
        Assert.Equal(1, pay.RefreshPatPaymentDtl("R1", True).DataTable.Rows.Count)
        ' A NULL herb-day value and an unknown item both give 0 rather than an error.
        Assert.Equal(0.0, pay.GetConsultWithPresDay(1, 2))
        Assert.Equal(0.0, pay.GetConsultWithPresDay(9, 9))
    End Sub
End Class
