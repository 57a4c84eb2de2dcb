''' <summary>
''' Builds each grid layout of clsPayment on a fresh DataGridView and checks it through Shown, which
''' joins the headers of the visible columns only, so hidden columns never appear in the expected
''' strings. The language code given to the constructor picks both the header texts and the bound
''' name fields. A prepayment flag switches the payment detail layout, and a site-kind argument
''' switches the queue layout. Layouts that read discount or package rows rely on what
''' SeedRegistration adds after Reset.
''' </summary>
Public Class GridTests
    <Fact>
    Public Sub LayoutsFollowTheLanguage()
        Reset()
        SeedRegistration()
        Dim grd As New DataGridView()
        Call New clsPayment("tc", 0).AddPaymentColumns(grd)
        ' Twenty columns exist in all, yet the single visible header is 收費項目.
        Assert.Equal(20, grd.Columns.Count)
        Assert.Equal("收費項目", Shown(grd))

        grd = New DataGridView()
        Call New clsPayment("sc", 0).AddDiscountColumns(grd)
        Assert.Equal("优惠项目", Shown(grd))
        ' The simplified Chinese layout binds the name column to the _sc field, so the language
        ' changes the bound data as well as the header.
        Assert.Equal("payDisct_name_sc", grd.Columns(2).DataPropertyName)

        grd = New DataGridView()
        Call New clsPayment("en", 0).AddPatientPackageColumns(grd)
        Assert.Equal("Item Name,Remaining,Total", Shown(grd))

        grd = New DataGridView()
        Call New clsPayment("sc", 0).AddPackageDetailColumn(grd)
        Assert.Equal("项目,数量", Shown(grd))
        Assert.True(grd.Columns("packDtl_total_amt").ReadOnly)

        grd = New DataGridView()
        Call New clsPayment("en", 0).AddDiscountDtlColumns(grd)
        Assert.Equal("Item Name,Prepaid,Amount,Formula,Sub-total", Shown(grd))
    End Sub

    <Fact>
    Public Sub PaymentDetailGridFollowsPrepaymentModeAndOffersDiscounts()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("sc", 0)
        Dim grd As New DataGridView()
        ' Outside prepayment mode, the prepaid amount column is visible but read-only, and the
        ' sub-total column is shown.
        pay.AddPaymentDtlColumns(grd, False)
        Assert.Equal("名称,金额,折扣项,算式,预缴金额,小计", Shown(grd))
        Assert.True(grd.Columns("payDtl_prepaid_amt").ReadOnly)
        ' The combo lists the no-discount entry first and then 九折 only once. The seeded 减20 and 八折
        ' are left out, as is the second 九折 row.
        Assert.Equal({"无折扣(*1)", "九折(*0.9)"}, CType(grd.Columns("payment_discount"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray)
        ' Editable columns are marked by a LightSalmon selection fore colour, while read-only ones
        ' keep Color.Empty.
        Assert.Equal(Color.LightSalmon, grd.Columns("payDtl_amt").DefaultCellStyle.SelectionForeColor)
        Assert.Equal(Color.Empty, grd.Columns("payDtl_prepaid_amt").DefaultCellStyle.SelectionForeColor)
        ' Amounts show one decimal place followed by a literal 0, so 12.3 displays as 12.30.
        Assert.Equal("####0.0\0", grd.Columns("payDtl_amt").DefaultCellStyle.Format)
        Assert.Equal(DataGridViewContentAlignment.MiddleRight, grd.Columns("payDtl_amt").DefaultCellStyle.Alignment)
        Assert.False(grd.AutoGenerateColumns)

        ' Calling again on the same grid replaces the layout instead of appending to it.
        ' Prepayment mode swaps the sub-total for 折实金额 and unlocks the prepaid amount.
        pay.AddPaymentDtlColumns(grd, True)
        Assert.Equal("名称,金额,折扣项,算式,折实金额,预缴金额", Shown(grd))
        Assert.False(grd.Columns("payDtl_prepaid_amt").ReadOnly)
        Assert.Equal(Color.LightSalmon, grd.Columns("payDtl_prepaid_amt").DefaultCellStyle.SelectionForeColor)
    End Sub

    <Fact>
    Public Sub DiscountDetailFormulaIsEditableOnlyInTraditionalChinese()
        Reset()
        Dim grdTc As New DataGridView()
        Call New clsPayment("tc", 0).AddDiscountDtlColumns(grdTc)
        Assert.Equal("名稱,已預繳,預繳金額,算式,優惠金額", Shown(grdTc))
        Assert.False(grdTc.Columns("payDtl_combined").ReadOnly)
        Assert.Equal(Color.LightSalmon, grdTc.Columns("payDtl_combined").DefaultCellStyle.SelectionForeColor)
        Assert.IsType(Of DataGridViewCheckBoxColumn)(grdTc.Columns("payDtl_prepaid"))
        ' The editable formula column also gets a background different from the name column's.
        Assert.NotEqual(grdTc.Columns("payDtl_name_tc").DefaultCellStyle.BackColor, grdTc.Columns("payDtl_combined").DefaultCellStyle.BackColor)

        Dim grdSc As New DataGridView()
        Call New clsPayment("sc", 0).AddDiscountDtlColumns(grdSc)
        ' In simplified Chinese the same column is read-only and has no highlight.
        Assert.True(grdSc.Columns("payDtl_combined").ReadOnly)
        Assert.Equal(Color.Empty, grdSc.Columns("payDtl_combined").DefaultCellStyle.SelectionForeColor)
    End Sub

    <Fact>
    Public Sub PaymentQueueColumnsFollowTheSiteKind()
        Reset()
        Dim grd As New DataGridView()
        ' Site kind "0" shows two patient name columns, both headed 病人姓名. No column of the queue
        ' may be sorted by the user.
        Call New clsPayment("tc", 0, "0").AdducPaymentListColumns(grd)
        Assert.Equal("狀態,登記編號,病人編號,病人姓名,病人姓名,登記醫師", Shown(grd))
        Assert.All(grd.Columns.Cast(Of DataGridViewColumn), Sub(c) Assert.Equal(DataGridViewColumnSortMode.NotSortable, c.SortMode))

        grd = New DataGridView()
        ' Site kind "1" shows one name column and adds the dispensing location.
        Call New clsPayment("tc", 0, "1").AdducPaymentListColumns(grd)
        Assert.Equal("狀態,登記編號,病人編號,病人姓名,登記醫師,配藥地點", Shown(grd))
    End Sub

    <Fact>
    Public Sub VoucherItemGridLoadsItemsInOrder()
        Reset()
        Exec("INSERT INTO voucher_item (voucherItem_id, voucherItem_order, voucherItem_name_tc, voucherItem_name_en, voucherItem_val) " &
             "VALUES (1, 2, '醫療券', 'Health Voucher', 50), (2, 1, '長者券', 'Elderly Voucher', 100)")
        Dim grd As New DataGridView()
        Dim dt As DataTable = Nothing
        ' The table goes in as Nothing and comes back filled, bound as the grid's DataSource.
        Call New clsPayment("en", 0).addVoucherItemColumn(grd, dt)
        Assert.Equal("Name(Eng),Amt.,Status", Shown(grd))
        Assert.Same(dt, grd.DataSource)
        ' Rows follow voucherItem_order rather than the id: id 2 has order 1, so it comes first.
        Assert.Equal({2, 1}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("voucherItem_id"))).ToArray)
        Assert.Equal("####0.0\0", grd.Columns("voucherItem_val").DefaultCellStyle.Format)
    End Sub
End Class
