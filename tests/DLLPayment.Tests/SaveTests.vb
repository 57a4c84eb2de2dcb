''' <summary>
''' Saves payments for R1 through each save method of clsPayment and reads them back with the
''' loaders. ListView supplies list rows of 855 with 5% tax, which is 42.75. AddDtl adds lines
''' straight into a loaded detail table, so they are new rows to be saved. The full save takes a
''' total of 950, made of a 150 consultation and an 800 package, less a 九折 discount of 95.
''' </summary>
Public Class SaveTests
    ''' <summary>
    ''' The payment list view as a payment screen fills it: piRows rows of amount and tax.
    ''' </summary>
    Private Shared Function ListView(ByVal pay As clsPayment, ByVal piRows As Integer) As DataView
        Dim dt As DataTable = pay.GetPaymentList("R1").DataTable
        For i As Integer = 1 To piRows
            Dim dr As DataRow = dt.NewRow()
            dr("pay_amt") = 855 : dr("pay_tax_rate") = 5 : dr("pay_tax_name_en") = "Tax" : dr("pay_tax_amt") = 42.75
            dt.Rows.Add(dr)
        Next
        Return dt.DefaultView
    End Function

    Private Shared Sub AddDtl(ByVal pdt As DataTable, ByVal piID As Integer, ByVal psType As String, ByVal piGrp As Integer, ByVal pdAmt As Double, ByVal psPatPackID As String)
        Dim dr As DataRow = pdt.NewRow()
        dr("payDtl_id") = piID : dr("payDtl_order") = piID : dr("payDtl_type") = psType : dr("payDtl_class") = "ITEM" : dr("payGrp_id") = piGrp
        dr("payItem_id") = 1 : dr("payDtl_name_tc") = psType : dr("payDtl_amt") = pdAmt : dr("payDtl_formula") = "*" : dr("payDtl_val") = 1
        dr("payDtl_subtotal") = pdAmt : dr("payDtl_prepaid") = 0 : dr("patPack_id") = psPatPackID
        pdt.Rows.Add(dr)
    End Sub

    <Fact>
    Public Sub FullSaveWritesListLinesAndDiscountsForReEditing()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("tc", 0)
        Dim sPayID As String = pay.generatePaymentID()
        ' Before any save the registration has no payment, so bChkEdit returns False and leaves
        ' sPayNo as it was.
        Assert.True(CInt(sPayID) > 0)
        Dim sPayNo As String = "none"
        Assert.False(pay.bChkEdit("R1", sPayNo))
        Assert.Equal("none", sPayNo)

        Dim dvList As DataView = ListView(pay, 1)
        Dim dtDtl As DataTable = pay.RefreshPatPaymentDtl("R1", False).DataTable
        AddDtl(dtDtl, 1, "診金", 1, 150, Nothing)
        ' This package line's patPack_id is just ;1 and gets the new pay_id as its prefix on save.
        AddDtl(dtDtl, 2, "套票", 5, 800, ";1")
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        ' The discount row used is 九折, and CalDisctSubTotal turns it into 950 × (0.9 − 1) = −95 on
        ' the discount line.
        pay.addDisctItem(sPayID, dtDtl.DefaultView, dvDisct, pay.RefreshDiscount().DataTable.Rows(0), False, "陳", "陈", "Chan")
        pay.CalDisctSubTotal(dtDtl.DefaultView, dvDisct)
        Dim drMethod As DataRow = pay.GetPaymentMethod().DataTable.Rows(0)
        Dim dbSave As New Database()
        Assert.True(pay.Full_SavePayment(sPayID, "P1", "R1", "S1", "李醫師", "李医师", "Dr Lee", "CMP1", dvList, dtDtl.DefaultView, dvDisct, "admin", Now, dbSave,
                                         "診金", "诊金", "Consultation", False, True, 1, 950, -95, 855, 0, 0, False, drMethod, True))

        With pay.GetPaymentCU(sPayID).DataTable.Rows(0)
            Assert.Equal({"950.00", "1", "Dr Lee", "1", "855.00", "42.75"}, {CStr(.Item("pay_total_amt")), CStr(.Item("payMethod_id")), .Item("pay_staff_en"),
                         CStr(.Item("pay_in_payment")), CStr(.Item("pay_amt")), CStr(.Item("pay_tax_amt"))})
        End With
        Dim dtSaved As DataTable = pay.RefreshPatPaymentDtl("R1", False).DataTable
        Assert.Equal(2, dtSaved.Rows.Count)
        ' The saved package line now carries the pay_id prefix.
        Assert.Equal(sPayID & ";1", dtSaved.Rows(1)("patPack_id"))
        Assert.Equal("-95.00", pay.RefreshPatDisctDtl("R1").DataTable.Rows(0)("payDtl_subtotal"))
        ' Once the payment is saved, bChkEdit finds it and writes its pay_id into sPayNo.
        Assert.True(pay.bChkEdit("R1", sPayNo))
        Assert.Equal(sPayID, sPayNo)
        Assert.Equal(1, pay.chkRegID("R1"))
        Assert.Equal(CInt(sPayID), pay.getPayID("R1"))
        ' The next generated ID differs from the one now in use.
        Assert.NotEqual(sPayID, pay.generatePaymentID())

        Assert.True(pay.UpdatePaymentColumnByPayId(dbSave, sPayID, "pay_status", "2"))
        Assert.Equal(2, Scalar("SELECT pay_status FROM payment WHERE pay_id = ?", sPayID))
        ' An unknown column gives False.
        Assert.False(pay.UpdatePaymentColumnByPayId(dbSave, sPayID, "no_such_column", "2"))
        ' Saving the same pay_id again through the short overload is refused.
        Assert.False(pay.Full_SavePayment(sPayID, "P1", "R1", "S1", "李醫師", "李医师", "Dr Lee", "CMP1", dvList, dtDtl.DefaultView, dvDisct, "admin", Now, dbSave,
                                          "診金", "诊金", "Consultation", False, True))
    End Sub

    <Fact>
    Public Sub PlainSavesWriteEveryListRowAndLinesUnlessCleaned()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("tc", 0)
        Dim dbSave As New Database()
        Assert.True(pay.SavePayment("2001", "P1", "R1", "S1", "李醫師", "CMP1", ListView(pay, 2), "admin", Now, dbSave, "診金", 1, 950, 855))
        Dim dtList As DataTable = pay.GetPaymentList("R1").DataTable
        ' Each list row becomes its own payment row, numbered by pay_row from 0, with the group
        ' name, staff name and status 1.
        Assert.Equal({"0", "1"}, dtList.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("pay_row"))).ToArray)
        Assert.Equal({"診金", "李醫師", "1"}, {dtList.Rows(1)("payGrp_name_tc"), dtList.Rows(1)("pay_staff_tc"), CStr(dtList.Rows(1)("pay_status"))})

        Assert.True(pay.SavePayment_Full("2002", "P1", "R1", "S1", "李醫師", "李医师", "Dr Lee", "CMP1", ListView(pay, 1), "admin", Now, dbSave,
                                         "診金", "诊金", "Consultation", True, 1, 950, -95, 855, 5))
        ' The full flag is stored as 1, and the last argument, 5, is stored as the refund amount.
        Assert.Equal({"1", "5.00"}, {CStr(Scalar("SELECT pay_full FROM payment WHERE pay_id = '2002'")), CStr(Scalar("SELECT pay_refund_amt FROM payment WHERE pay_id = '2002'"))})

        Dim dtDtl As DataTable = pay.RefreshPatPaymentDtl("R1", False).DataTable
        AddDtl(dtDtl, 1, "診金", 1, 150, Nothing)
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl("R1").DataView
        ' With the final True, no detail lines remain for the registration.
        Assert.True(pay.SavePaymentDtl("2001", "P1", "R1", "李醫師", "CMP1", dtDtl.DefaultView, dvDisct, "admin", Now, dbSave, True))
        Assert.Equal(0, pay.RefreshPatPaymentDtl("R1", False).DataTable.Rows.Count)
        Assert.True(pay.SavePaymentDtl("2001", "P1", "R1", "李醫師", "CMP1", dtDtl.DefaultView, dvDisct, "admin", Now, dbSave))
        ' Without that flag the line is written, with the staff name argument as update_by.
        Assert.Equal("李醫師", pay.RefreshPatPaymentDtl("R1", False).DataTable.Rows(0)("update_by"))
    End Sub
End Class
