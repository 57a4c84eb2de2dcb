''' <summary>
''' Checks clsPayment's herb fee pricing against fixed herbs and the herb_cost_setting rows of
''' location L1. Prescriptions are in-memory tables built by PresList and PresDtl. Their column
''' types come from the first row, so every later row must use the same types, such as 6.0 rather
''' than 6 for a double. SeedHerbs writes an L2 day rate of 99 beside L1's 10, so expected values
''' built on 10 show that the L2 row is ignored. Most expected fees are a per-day amount times RX1's
''' 5 days.
''' </summary>
Public Class HerbTests
    ''' <summary>
    ''' Inserts one setting row per name/value pair of poSets, with all rows sharing the location,
    ''' group, item and type. An odd number of values throws on the missing last value.
    ''' </summary>
    Private Shared Sub Setting(ByVal psLocation As String, ByVal piGrp As Integer, ByVal piItem As Integer, ByVal piType As Integer, ByVal ParamArray poSets() As Object)
        For i As Integer = 0 To poSets.Length - 1 Step 2
            Exec("INSERT INTO herb_cost_setting (location_id, payGrp_id, herbCostItem_id, herbCostSet_type, herbCostSet_set, herbCostSet_val) VALUES (?, ?, ?, ?, ?, ?)",
                 psLocation, piGrp, piItem, piType, poSets(i), poSets(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Herbs H1, H2 (granule) and H3 (raw), and the pricing settings of location L1 (with a decoy
    ''' at L2).
    ''' </summary>
    Private Shared Sub SeedHerbs()
        Reset("pay_rounding", "1")
        SeedRegistration()
        Exec("INSERT INTO herb (herb_id, herb_type, herb_ratio, herb_pres_unit_tc, herb_cost, herb_disp_cost, herb_weight) VALUES " &
             "('H1', 1, 5, '克(濃)', 50, 50, 100), ('H2', 1, 4, '克(濃)', 20, 40, 100), ('H3', 0, 1, '克', 30, 30, 10)")
        Setting("L2", 2, 1, 1, "day_amt", 99)
        Setting("L1", 2, 1, 1, "day_amt", 10)
        Setting("L1", 2, 3, 1, "net_weight_a_max", 10, "net_weight_a_amt", 2, "net_weight_b_active", 0, "net_weight_b_min", 11, "net_weight_b_max", 20,
                "net_weight_b_amt", 3, "net_weight_c_active", 1, "net_weight_c_min", 11, "net_weight_c_max", 30, "net_weight_c_amt", 5,
                "net_weight_f_max", 30, "net_weight_f_amt", 9)
        Setting("L1", 2, 4, 1, "item_cost_a_max", 5, "item_cost_a_amt", 4)
        Setting("L1", 2, 4, 0, "item_cost_a_max", 100, "item_cost_a_amt", 7)
        Setting("L1", 2, 5, 1, "combo_qty_a_max", 3, "combo_qty_a_amt", 10)
        Setting("L1", 4, 6, 1, "no_of_item_active", 1, "no_of_item", 1, "no_of_item_amt", 2)
        Setting("L1", 4, 7, 1, "max_qty_active", 1, "max_qty", 8, "max_qty_amt", 1.5)
    End Sub

    Private Shared Function PresList(ByVal ParamArray poRows()() As Object) As DataTable
        Return Table("pres_id, pres_day, disp_at_site", poRows)
    End Function

    Private Shared Function PresDtl(ByVal ParamArray poRows()() As Object) As DataTable
        Return Table("pres_id, herb_id, presDtl_dispense, presDtl_qty, presDtl_unit_tc, presDtl_ratio, presDtl_disp_cost, presDtl_weight, presDtl_combo, " &
                     "presDtl_exp_day_cost, presDtl_exp_max_unit, presDtl_exp_unit_cost", poRows)
    End Function

    Private Shared Function GranulePres() As DataTable
        Return PresDtl({"RX1", "H1", 1, 6.0, "克(濃)", 5.0, 50.0, 100.0, "複", 0.0, 4.0, 2.0}, {"RX1", "H2", 1, 4.0, "克(濃)", 4.0, 40.0, 100.0, "複", 0.0, 0.0, 0.0})
    End Function

    <Fact>
    Public Sub UpdateHerbAmtPricesEveryHerbFeeLine()
        SeedHerbs()
        Exec("INSERT INTO payment_item (payGrp_id, payItem_id, payItem_type_tc, payItem_type_en, payItem_herb_cost_setting_tc, payItem_cost) VALUES " &
             "(2, 1, '藥費', 'Herb', '天數', 0), (2, 2, '藥費', 'Herb', '配藥價', 0), (2, 3, '藥費', 'Herb', '淨重', 0), (2, 4, '藥費', 'Herb', '成本價', 0), " &
             "(3, 1, '額外藥費', 'Extra', NULL, 10), (4, 1, '附加藥費', 'Addon', '味數', 0), (4, 2, '附加藥費', 'Addon', '用量', 0), (6, 1, '名貴藥材', 'Precious', NULL, 0)")
        Dim sTypes() As String = {"藥費", "藥費", "藥費", "藥費", "額外藥費", "附加藥費", "附加藥費", "名貴藥材"}
        Dim iGrps() As Integer = {2, 2, 2, 2, 3, 4, 4, 6}
        Dim iItems() As Integer = {1, 2, 3, 4, 1, 1, 2, 1}
        For i As Integer = 0 To sTypes.Length - 1
            AddLine("1001", i + 1, sTypes(i), "ITEM", iGrps(i), iItems(i), 0, "*", 1, 0)
        Next
        Dim pay As New clsPayment("tc", 0)
        Dim dvDtl As DataView = pay.RefreshPatPaymentDtl("R1", False).DataView
        Dim dtList As DataTable = PresList({"RX1", 5, 1}, {"RX9", 3, 1})
        ' AcceptChanges comes first, so Delete marks RX9 as deleted instead of dropping an added
        ' row. The default view then hides RX9, and its 3 days must not be charged.
        dtList.AcceptChanges()
        dtList.Rows(1).Delete()
        pay.UpdateHerbAmt(pay.RefreshPayment().DataView, dvDtl, dtList.DefaultView, GranulePres().DefaultView, 2, Rows("SELECT * FROM herb"), 0, "L1")
        Dim dtDtl As DataTable = dvDtl.Table
        ' The day line is 5 days at 10, giving 50. The net weight line comes from granule
        ' quantities 6 + 4 = 10, which falls in band a (up to 10, at 2), giving 2 × 5 = 10. The
        ' cost line is 4 a day over 5 days, giving 20.
        Assert.Equal({50D, 23D, 10D, 20D, 30D, 10D, 15D, 20D}, dtDtl.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("payDtl_amt"))).ToArray)
        Assert.Equal({50D, 23D, 10D, 20D, 30D, 10D, 15D, 20D}, dtDtl.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("payDtl_subtotal"))).ToArray)
    End Sub

    <Fact>
    Public Sub UnitConversionBetweenGramsConcentratedGramsAndQian()
        Dim pay As New clsPayment("tc", 0)
        ' 9 克 at ratio 5 is 9 / 5 = 1.8 克(濃), and 9 克 at 3 克 per 錢 is 3 錢. The later cases apply
        ' the same factors the other way.
        Assert.Equal(1.8, pay.UnitConversion(9, 5, "克", "克(濃)"), 6)
        Assert.Equal(3.0, pay.UnitConversion(9, 5, "克", "錢"), 6)
        Assert.Equal(10.0, pay.UnitConversion(2, 5, "克(濃)", "克"), 6)
        Assert.Equal(3.333333, pay.UnitConversion(2, 5, "克(濃)", "錢"), 6)
        Assert.Equal(0.6, pay.UnitConversion(1, 5, "錢", "克(濃)"), 6)
        Assert.Equal(3.0, pay.UnitConversion(1, 5, "錢", "克"), 6)
        ' An unknown unit such as 包 leaves the quantity unchanged.
        Assert.Equal(5.0, pay.UnitConversion(5, 5, "包", "克"), 6)
    End Sub

    <Fact>
    Public Sub BandsSkipInactiveTiersAndTotalsOutsideEveryBand()
        SeedHerbs()
        Dim pay As New clsPayment("tc", 0)
        Dim dtPresPay As DataTable = Rows("SELECT * FROM herb_cost_setting WHERE location_id = 'L1'")
        Dim dtItem As DataTable = Rows("SELECT * FROM herb")
        ' A quantity of 15 falls in active band c (11 to 30, 5 a day), giving 25 over 5 days. 35
        ' lies outside every band and takes band f's 9 a day, giving 45. 10.5 is above band a's
        ' max of 10 and below c's min of 11, and inactive band b cannot catch it, so the charge is
        ' 0.
        Dim dQty() As Double = {15, 35, 10.5}
        Dim dCharge() As Double = {25, 45, 0}
        For i As Integer = 0 To dQty.Length - 1
            Dim dtDtl As DataTable = PresDtl({"RX1", "H1", 1, dQty(i), "克(濃)", 5.0, 50.0, 100.0, "", 0.0, 0.0, 0.0})
            Assert.Equal(dCharge(i), pay.GetPresNetWeight(2, 3, PresList({"RX1", 5, 1}), dtDtl, dtItem, dtPresPay))
        Next
        ' An inactive band gives 0 even for a value inside it. An active band includes its upper
        ' limit, so 10 within 0 to 10 gives 9.
        Assert.Equal(0.0, pay.GetInRangeAmt(5, 0, 10, False, 9))
        Assert.Equal(9.0, pay.GetInRangeAmt(10, 0, 10, True, 9))
    End Sub

    <Fact>
    Public Sub GranuleAndRawArePricedApartButNotMixedInOnePrescription()
        SeedHerbs()
        Dim pay As New clsPayment("xx", 0)
        Dim dtPresPay As DataTable = Rows("SELECT * FROM herb_cost_setting WHERE location_id = 'L1'")
        Dim dtItem As DataTable = Rows("SELECT * FROM herb")
        Dim dtRaw As DataRow = PresDtl({"RX2", "H3", 0, 10.0, "克", 1.0, 30.0, 10.0, "", 0.0, 0.0, 0.0}).Rows(0)
        Dim dtApart As DataTable = GranulePres()
        dtApart.Rows.Add(dtRaw.ItemArray)
        ' Granule RX1 and raw RX2 each use their own item-cost row: 5 days at 4 plus 2 days at 7
        ' makes 34.
        Assert.Equal(34.0, pay.GetPresCost(2, 4, PresList({"RX1", 5, 1}, {"RX2", 2, 1}), dtApart, dtItem, dtPresPay))
        Dim dtMixed As DataTable = GranulePres()
        ' ItemArray copies the changed id, so the raw herb joins RX1. A prescription mixing
        ' granule and raw herbs is priced at 0 by both cost and net weight.
        dtRaw(0) = "RX1"
        dtMixed.Rows.Add(dtRaw.ItemArray)
        Assert.Equal(0.0, pay.GetPresCost(2, 4, PresList({"RX1", 5, 1}), dtMixed, dtItem, dtPresPay))
        Assert.Equal(0.0, pay.GetPresNetWeight(2, 3, PresList({"RX1", 5, 1}), dtMixed, dtItem, dtPresPay))
    End Sub

    <Fact>
    Public Sub DayAndCombinedFormulaCharges()
        SeedHerbs()
        Dim pay As New clsPayment("tc", 0)
        Dim dtList As DataTable = PresList({"RX1", 5, 1}, {"RX2", 2, 0}, {"RX3", 1, 1})
        Dim dtDtl As DataTable = GranulePres()
        dtDtl.Rows.Add("RX2", "H3", 0, 10.0, "克", 1.0, 30.0, 10.0, "", 0.0, 0.0, 0.0)
        ' At a day rate of 10, granule fees count RX1's 5 days (50) and raw fees count RX2's 2
        ' days (20). RX3 has no herbs, yet GetPresDay still sums all 8 days.
        Assert.Equal(50.0, pay.GetGrdPresDayAmt(dtList, dtDtl, 10))
        Assert.Equal(20.0, pay.GetRawPresDayAmt(dtList, dtDtl, 10))
        Assert.Equal(8, pay.GetPresDay(dtList))
        Assert.Equal(0, pay.GetDispAtSite(dtList, "RX2"))
        ' RX1's two 複 herbs fit the combo setting of up to 3 herbs at 10 a day, giving 5 days at
        ' 10.
        Assert.Equal(50.0, pay.GetPresComboQtyCost(2, 5, dtList, dtDtl, Rows("SELECT * FROM herb_cost_setting"), Nothing))
        ' Only RX1's 5 days at 10 are charged, so RX2 and RX3 add nothing.
        Assert.Equal(50.0, pay.GetPresDailyCost(2, 1, dtList, dtDtl, Rows("SELECT * FROM herb_cost_setting WHERE location_id = 'L1'")))
    End Sub
End Class
