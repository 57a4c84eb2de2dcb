''' <summary>
''' Voids and deletes a paid payment from one shared seed: payment 1001 of R1, two lines that use
''' package 900;1, one line tied to package 1001;1, and vouchers on payments 1001 and 1002.
''' voidPayment marks the payment void with its reason and removes package 1001;1. Depending on its
''' last argument, it also changes the use count of 900;1. The delete test passes one Database
''' object through successive calls and checks the tables after each.
''' </summary>
Public Class VoidTests
    ''' <summary>
    ''' Payment 1001 of R1 used package group 5 twice and bought package group 6 (1001;1).
    ''' </summary>
    Private Shared Sub SeedPaidPayment()
        Reset()
        SeedRegistration()
        ' This package row carries pay_id 1001 and is fully used (10 of 10); both void tests
        ' expect it gone afterwards.
        Exec("INSERT INTO patient_package (patpack_id, pat_id, pay_id, payGrp_id, patpack_used, patpack_total) VALUES ('1001;1', 'P1', '1001', 6, 10, 10)")
        Exec("INSERT INTO payment (pay_id, pay_row, reg_id, pat_id) VALUES ('1001', 0, 'R1', 'P1')")
        AddLine("1001", 1, "套票項目", "PACKAGE", 5, 1, 0, "*", 1, 0, "900;1")
        AddLine("1001", 2, "套票項目", "PACKAGE", 5, 1, 0, "*", 1, 0, "900;1")
        AddLine("1001", 3, "套票", "ITEM", 6, 1, 800, "*", 1, 800, "1001;1")
        ' The voucher on payment 1002 is the row that DeleteVoucher must leave in place.
        Exec("INSERT INTO voucher (reg_id, pay_id, pat_id, voucherItem_id, voucher_amt) VALUES ('R1', '1001', 'P1', 1, 50), ('R1', '1002', 'P1', 1, 50)")
    End Sub

    <Fact>
    Public Sub VoidGivesBackPackageUsesAndDropsPackagesBought()
        SeedPaidPayment()
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Assert.True(pay.voidPayment(New Database(), "R1", "1001", "陳", "陈", "Chan", "wrong patient", "P1", dvDtl, 0))
        Assert.Equal({"1", "wrong patient"}, {CStr(Scalar("SELECT pay_void FROM payment WHERE pay_id = '1001'")), Scalar("SELECT pay_void_reason FROM payment WHERE pay_id = '1001'")})
        ' With the last argument 0 the count of 900;1 reads 10; the next test, with 1, reads 8,
        ' two less, one for each package line of the payment.
        Assert.Equal(10, Scalar("SELECT patpack_used FROM patient_package WHERE patpack_id = '900;1'"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM patient_package WHERE patpack_id = '1001;1'"))
    End Sub

    <Fact>
    Public Sub VoidOfUsedPackagesKeepsTheirCount()
        SeedPaidPayment()
        Dim pay As New clsPayment("tc", 0)
        Assert.True(pay.voidPayment(New Database(), "R1", "1001", "陳", "陈", "Chan", "", "P1", pay.RefreshPatPaymentDtl("R1", False).DataView, 1))
        Assert.Equal(8, Scalar("SELECT patpack_used FROM patient_package WHERE patpack_id = '900;1'"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM patient_package WHERE patpack_id = '1001;1'"))
    End Sub

    <Fact>
    Public Sub DeletesRemoveThePrepaymentAndVouchers()
        SeedPaidPayment()
        Dim pay As New clsPayment("tc", 0)
        Dim dbSave As New Database()
        Assert.True(pay.DeletePrePayment("1001", dbSave))
        ' Only payment 1001 is seeded, so both counts reaching 0 show that its header and all
        ' three lines were removed.
        Assert.Equal({0L, 0L}, {Scalar("SELECT COUNT(*) FROM payment"), Scalar("SELECT COUNT(*) FROM payment_detail")})
        Assert.True(pay.DeleteVoucher("1001", dbSave))
        Assert.Equal("1002", pay.RefreshVoucher("R1").Rows(0)("pay_id"))
        ' bVoidVoucher works by registration, so the 1002 voucher of R1 goes as well.
        Assert.True(pay.bVoidVoucher(dbSave, "R1"))
        Assert.Equal(0, pay.RefreshVoucher("R1").Rows.Count)
    End Sub
End Class
