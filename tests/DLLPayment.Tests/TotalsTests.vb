''' <summary>
''' Checks clsPayment's totals for registration R1 and payment 1001. Each test resets settings with
''' Reset, adds detail lines with AddLine and loads them as a detail view and a discount view. It
''' then calls the separate Cal methods or calAmt, which writes two-decimal totals into six labels.
''' The discount rows are shared state: each calculation writes its own payDtl_subtotal back into
''' them, so assertions on those rows depend on which method ran last.
''' </summary>
Public Class TotalsTests
    Private lblSub, lblBeforeTax, lblTaxExcluded, lblTax, lblVoucher, lblDue As Label

    Private Sub NewLabels()
        lblSub = New Label() : lblBeforeTax = New Label() : lblTaxExcluded = New Label()
        ' lblTax starts as "untouched" so a test can tell whether calAmt wrote the tax label at
        ' all.
        lblTax = New Label() With {.Text = "untouched"} : lblVoucher = New Label() : lblDue = New Label()
    End Sub

    <Fact>
    Public Sub CalAmtFillsSubtotalDiscountsTaxExemptionVouchersAndAmountDue()
        Reset("pay_rounding", "1", "tax_default", "1", "tax_rate", "0.05", "tax_name_tc", "稅", "tax_name_sc", "税", "tax_name_en", "Tax")
        SeedRegistration()
        ' Only payment group 2 gets a payment_item row here; it is the group of the 100 line and
        ' the zero-priced sixth line.
        Exec("INSERT INTO payment_item (payGrp_id, payItem_id, payItem_type_tc, payItem_type_en, payItem_herb_cost_setting_tc) VALUES (2, 1, '藥費', 'Herb', '配藥價')")
        AddLine("1001", 1, "診金", "ITEM", 1, 1, 150, "*", 1, 150)
        AddLine("1001", 2, "藥費", "ITEM", 2, 1, 100, "*", 1, 100)
        AddLine("1001", 3, "醫療劵", "Voucher", 9, 1, -50, "*", 1, -50)
        ' The 0.9 rate on the 250 item total gives the -25.00 checked below, and the "-" line
        ' takes a flat 20, so before tax is 250 - 25 - 20 = 205.
        AddLine("1001", 4, "九折", "DISCOUNT", 1, 1, 0, "*", 0.9, 0)
        AddLine("1001", 5, "減20", "DISCOUNT", 1, 2, 0, "-", 20, 0)
        AddLine("1001", 6, "藥費", "ITEM", 2, 1, 0, "*", 1, 0)
        Dim dtPres As DataTable = Table("pres_id, pres_day", {"RX1", 5})
        Dim dtPresDtl As DataTable = Table("pres_id, herb_id, presDtl_qty", {"RX1", "H1", 6.0}, {"RX1", "H2", 4.0})
        ' Only H1 is flagged herb_tax_excluded = 1.
        Dim dtItem As DataTable = Table("herb_id, herb_tax_excluded, herb_disp_cost, herb_weight", {"H1", 1, 10.0, 10.0}, {"H2", 0, 40.0, 100.0})

        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        NewLabels()
        pay.calAmt(pay.RefreshPayment().DataTable, dvDtl, dvDisct, dtPres.DefaultView, dtPresDtl.DefaultView, dtItem, pay.iTaxRate,
                   lblSub, lblBeforeTax, lblTaxExcluded, lblTax, lblVoucher, lblDue, False)
        ' Amount due 163.80 is before-tax 205 plus the -50 voucher plus tax 8.80; the voucher
        ' stays out of the 250 subtotal.
        Assert.Equal({"250.00", "205.00", "1.50", "8.80", "-50.00", "163.80"}, {lblSub.Text, lblBeforeTax.Text, lblTaxExcluded.Text, lblTax.Text, lblVoucher.Text, lblDue.Text})
        Assert.Equal({"-25.00", "-20.00"}, {dvDisct(0)("payDtl_subtotal"), dvDisct(1)("payDtl_subtotal")})
    End Sub

    <Fact>
    Public Sub DiscountsCompoundAndAreCappedOnlyInTheRunningTotals()
        Reset("pay_rounding", "0")
        SeedRegistration()
        AddLine("1001", 1, "診金", "ITEM", 1, 1, 100, "*", 1, 100)
        AddLine("1001", 2, "醫療劵", "Voucher", 9, 1, -20, "*", 1, -20)
        AddLine("1001", 3, "九七折", "DISCOUNT", 1, 1, 0, "*", 0.968, 0)
        AddLine("1001", 4, "減200", "DISCOUNT", 1, 2, 0, "-", 200, 0)
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        ' CalPayAmt counts the -20 voucher (100 - 20 = 80), while CalPaySubTotal counts only the
        ' item.
        Assert.Equal(80.0, pay.CalPayAmt(dvDtl))
        Assert.Equal(100.0, pay.CalPaySubTotal(dvDtl))

        ' The 0.968 rate takes 3.2 off 100, checked as -3.00, and the flat 200 is cut to the 97
        ' left, so the net comes out at 0 rather than negative.
        Assert.Equal(0.0, pay.CalNetAmtBeforeTax(dvDtl, dvDisct))
        Assert.Equal({"-3.00", "-97.00"}, {dvDisct(0)("payDtl_subtotal"), dvDisct(1)("payDtl_subtotal")})
        ' CalDisctSubTotal rewrites the same rows as -4.00 and -96.00, which still sum to the 100
        ' item total.
        Assert.Equal(0.0, pay.CalDisctSubTotal(dvDtl, dvDisct))
        Assert.Equal({"-4.00", "-96.00"}, {dvDisct(0)("payDtl_subtotal"), dvDisct(1)("payDtl_subtotal")})

        NewLabels()
        ' calAmt runs with no prescription data, tax rate 0 and no tax-excluded label, and
        ' overwrites the discount rows once more, this time capping the flat one at -100.00.
        pay.calAmt(pay.RefreshPayment().DataTable, dvDtl, dvDisct, Nothing, Nothing, Nothing, 0, lblSub, lblBeforeTax, Nothing, lblTax, lblVoucher, lblDue, False)
        Assert.Equal({"-3.00", "-100.00"}, {dvDisct(0)("payDtl_subtotal"), dvDisct(1)("payDtl_subtotal")})
        Assert.Equal({"100.00", "-20.00", "-23.00"}, {lblSub.Text, lblVoucher.Text, lblDue.Text})
    End Sub

    <Fact>
    Public Sub PrepaymentModeTotalsThePrepaidAmounts()
        Reset("pay_rounding", "0", "tax_default", "1", "tax_rate", "0.05", "tax_name_tc", "稅", "tax_name_sc", "税", "tax_name_en", "Tax")
        SeedRegistration()
        AddLine("1001", 1, "診金", "ITEM", 1, 1, 100, "*", 0.8, 0, Nothing, 1, 30)
        AddLine("1001", 2, "覆診", "ITEM", 1, 2, 50, "*", 1, 50, Nothing, 0, 20)
        AddLine("1001", 3, "減10", "DISCOUNT", 1, 2, 0, "-", 10, 0)
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        pay.bUpdatePaySubTotal(dvDtl, True)
        ' The first line's 0.8 rate gives a discounted amount of 100 × 0.8 = 80 after
        ' bUpdatePaySubTotal.
        Assert.Equal({80D, 50D, 50D}, {CDec(dvDtl(0)("payDtl_discounted_amt")), CDec(dvDtl(0)("payDtl_subtotal")), CDec(dvDtl(1)("payDtl_subtotal"))})

        NewLabels()
        pay.calAmt(pay.RefreshPayment().DataTable, dvDtl, dvDisct, Nothing, Nothing, Nothing, pay.iTaxRate, lblSub, lblBeforeTax, lblTaxExcluded, lblTax, lblVoucher, lblDue, True)
        ' In prepayment mode the tax label keeps its starting text and before-tax is blanked. Due
        ' 40.00 is the 50.00 subtotal less the flat 10.
        Assert.Equal({"50.00", "untouched", "", "40.00"}, {lblSub.Text, lblTax.Text, lblBeforeTax.Text, lblDue.Text})
    End Sub
End Class
