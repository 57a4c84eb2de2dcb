<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test data on the test database of App.config, written and read through the library's Database.
''' </summary>
Public Module TestDb
    Private ReadOnly sTables() As String = {"general_setting", "location", "patient", "registration_status", "registration", "reg_status_history",
        "herb", "payment_group", "payment_item", "payment_discount", "payment_method", "package_detail", "patient_package", "payment",
        "payment_detail", "voucher_item", "voucher", "package_history", "herb_cost_setting"}

    Public Sub Exec(ByVal psSQL As String, ByVal ParamArray poValues() As Object)
        Assert.True(New Database().bExNonQuery(New SqlStatement(psSQL, poValues), True, "", "tcma"), psSQL)
    End Sub

    Public Function Rows(ByVal psSQL As String, ByVal ParamArray poValues() As Object) As DataTable
        Return New Database(New SqlStatement(psSQL, poValues)).DataTable
    End Function

    Public Function Scalar(ByVal psSQL As String, ByVal ParamArray poValues() As Object) As Object
        Return Rows(psSQL, poValues).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Empties every table but the seeded herb cost items, then sets the given general settings.
    ''' </summary>
    Public Sub Reset(ByVal ParamArray psSettings() As String)
        For Each sTable As String In sTables
            Exec("DELETE FROM " & sTable)
        Next
        For i As Integer = 0 To psSettings.Length - 1 Step 2
            Exec("INSERT INTO general_setting VALUES (?, ?)", psSettings(i), psSettings(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' A patient P1 with registration R1 at location L1, payment groups, items, discounts, a payment
    ''' method, a package, and a package P1 bought earlier (group 5, 8 uses left).
    ''' </summary>
    Public Sub SeedRegistration()
        Exec("INSERT INTO location VALUES ('L1', 'Main')")
        Exec("INSERT INTO patient VALUES ('P1', '陳大文', 'Chan Tai Man')")
        Exec("INSERT INTO registration (reg_id, pat_id, location_id, regStatus_id, reg_pay_order) VALUES ('R1', 'P1', 'L1', 1, 1)")
        Exec("INSERT INTO payment_group VALUES (1, '診金', '诊金', 'Consultation'), (5, '套票', '套票', 'Package')")
        Exec("INSERT INTO payment_item (payGrp_id, payItem_id, payItem_name_tc, payItem_type_tc, payItem_type_en, payItem_herb_day, payItem_cost, payItem_order) " &
             "VALUES (1, 1, '診金', '診金連藥費', 'Consult', 3, 150, 1), (1, 2, '覆診', '診金', 'Consult', NULL, 100, 2)")
        Exec("INSERT INTO payment_discount VALUES (1, 1, '九折', '九折', '10% off', '*', 0.9, 1), (1, 2, '減20', '减20', 'Less 20', '-', 20, 1), " &
             "(1, 3, '八折', '八折', '20% off', '*', 0.8, 0), (1, 4, '九折', '九折', '10% off', '*', 0.9, 1)")
        Exec("INSERT INTO payment_method VALUES (1, '現金', '现金', 'Cash')")
        Exec("INSERT INTO package_detail VALUES (5, 1, 1, '針灸', '针灸', 'Acupuncture', 10)")
        Exec("INSERT INTO patient_package (patpack_id, pat_id, pay_id, payGrp_id, patpack_pack_name_tc, patpack_packDtl_name_tc, patpack_used, patpack_total) " &
             "VALUES ('900;1', 'P1', '900', 5, '針灸套票', '針灸', 8, 10)")
    End Sub

    ''' <summary>
    ''' A payment detail or discount line of pay_id psPayID for R1.
    ''' </summary>
    Public Sub AddLine(ByVal psPayID As String, ByVal piID As Integer, ByVal psType As String, ByVal psClass As String, ByVal piGrp As Integer, ByVal piItem As Integer,
                       ByVal pdAmt As Double, ByVal psFormula As String, ByVal pdVal As Double, ByVal pdSubtotal As Double,
                       Optional ByVal psPatPackID As String = Nothing, Optional ByVal piPrepaid As Integer = 0, Optional ByVal pdPrepaidAmt As Double = 0)
        Exec("INSERT INTO payment_detail (pay_id, payDtl_id, pat_id, reg_id, payDtl_order, payDtl_type, payDtl_class, payGrp_id, payItem_id, payDtl_name_tc, " &
             "payDtl_amt, payDtl_formula, payDtl_val, payDtl_subtotal, patPack_id, payDtl_prepaid, payDtl_prepaid_amt) VALUES (?, ?, 'P1', 'R1', ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
             psPayID, piID, piID, psType, psClass, piGrp, piItem, psType, pdAmt, psFormula, pdVal, pdSubtotal, psPatPackID, piPrepaid, pdPrepaidAmt)
    End Sub

    ''' <summary>
    ''' An in-memory table whose column types follow the first row, for the host's prescription data.
    ''' </summary>
    Public Function Table(ByVal psColumns As String, ByVal ParamArray poRows()() As Object) As DataTable
        Dim dt As New DataTable
        Dim sNames() As String = psColumns.Split(","c)
        For i As Integer = 0 To sNames.Length - 1
            dt.Columns.Add(sNames(i).Trim, poRows(0)(i).GetType)
        Next
        For Each oRow As Object() In poRows
            dt.Rows.Add(oRow)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' The header texts of the grid's visible columns, comma separated.
    ''' </summary>
    Public Function Shown(ByVal pgrd As DataGridView) As String
        Return String.Join(",", pgrd.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText))
    End Function
End Module
