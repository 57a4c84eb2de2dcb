''' <summary>
''' Checks how addDisctItem numbers new discount lines and what it writes into them, using rows
''' loaded through clsPayment. Each test resets and seeds the data, loads the payment and discount
''' views for registration R1, and adds discounts taken from the discount list.
''' </summary>
Public Class DiscountTests
    <Fact>
    Public Sub AddDisctItemAddsANumberedDiscountLine()
        Reset()
        SeedRegistration()
        AddLine("1001", 1, "診金", "ITEM", 1, 1, 150, "*", 1, 150)
        AddLine("1001", 4, "覆診", "ITEM", 1, 2, 50, "*", 1, 50)
        AddLine("1001", 6, "減20", "DISCOUNT", 1, 2, 0, "-", 20, -20)
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        Dim dtDisctItem As DataTable = pay.RefreshDiscount().DataTable
        ' The seeded ids are 1 and 4 in the payment view and 6 in the discount view, so the two
        ' new lines get ids 7 and 8, and the view's orders become 1 to 3.
        pay.addDisctItem("1001", dvDtl, dvDisct, dtDisctItem.Select("payDisct_id = 1")(0), True, "陳", "陈", "Chan")
        pay.addDisctItem("1001", dvDtl, dvDisct, dtDisctItem.Select("payDisct_id = 2")(0), False, "陳", "陈", "Chan")
        Assert.Equal(3, dvDisct.Count)
        With dvDisct(1)
            Assert.Equal({"7", "2", "DISCOUNT", "九折", "90.0%", "1", "", "Chan"}, {CStr(.Item("payDtl_id")), CStr(.Item("payDtl_order")), .Item("payDtl_class"),
                         .Item("payDtl_type"), .Item("payDtl_combined"), CStr(.Item("payDtl_prepaid")), .Item("payDtl_subtotal"), .Item("payDtl_staff_en")})
        End With
        ' The second discount was added with prepaid False, so it reads back as 0, and its value
        ' of 20 shows with the literal minus prefix.
        Assert.Equal({"8", "-20.00", "0"}, {CStr(dvDisct(2)("payDtl_id")), dvDisct(2)("payDtl_combined"), CStr(dvDisct(2)("payDtl_prepaid"))})
        Assert.Equal("1", CStr(dvDisct(0)("payDtl_order")))

        ' Subtotals are filled only here, after both additions. The blank subtotal checked above
        ' is what addDisctItem leaves.
        Assert.Equal(142.0, pay.CalDisctSubTotal(dvDtl, dvDisct))
        Assert.Equal("-18.00", dvDisct(1)("payDtl_subtotal"))
    End Sub

    <Fact>
    Public Sub FirstDiscountOnAnEmptyBillIsNumberedOne()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        ' No lines are seeded in this test, so both MAX lookups find no rows and the first
        ' discount gets id 1.
        pay.addDisctItem("", dvDtl, dvDisct, pay.RefreshDiscount().DataTable.Rows(0), False, "", "", "")
        Assert.Equal(1, CInt(dvDisct(0)("payDtl_id")))
    End Sub
End Class
