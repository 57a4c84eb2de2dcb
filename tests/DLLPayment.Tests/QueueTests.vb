''' <summary>
''' Seeds three registrations whose names are stored through AES_ENCRYPT and TO_BASE64, then checks
''' clsPayment's payment queue and registration status updates. R1 and R2 wait with pay orders 2 and
''' 1, while R3 is paid, already has a payment, and starts earliest. The queue loader's first flag
''' and the site kind decide which registrations appear, in what order, and whether names come back
''' as plain text.
''' </summary>
Public Class QueueTests
    Private Sub SeedQueue()
        Reset()
        Exec("INSERT INTO registration_status VALUES (1, 'Waiting', 1), (2, 'Paid', 2)")
        Exec("INSERT INTO location VALUES ('L1', 'Main')")
        Exec("INSERT INTO patient VALUES ('P1', TO_BASE64(AES_ENCRYPT('陳大文', ?)), TO_BASE64(AES_ENCRYPT('Chan Tai Man', ?))), " &
             "('P2', TO_BASE64(AES_ENCRYPT('李小明', ?)), TO_BASE64(AES_ENCRYPT('Lee Siu Ming', ?)))", "ENCRYPTION_KEY_PLACEHOLDER", "ENCRYPTION_KEY_PLACEHOLDER",
             "ENCRYPTION_KEY_PLACEHOLDER", "ENCRYPTION_KEY_PLACEHOLDER")
        Exec("INSERT INTO registration (reg_id, pat_id, location_id, regStatus_id, reg_pay_order, reg_start_time) VALUES " &
             "('R1', 'P1', 'L1', 1, 2, '2026-12-16 09:00'), ('R2', 'P2', 'L1', 1, 1, '2026-12-16 10:00'), ('R3', 'P2', 'L1', 2, 3, '2026-12-16 08:00')")
        Exec("INSERT INTO payment (pay_id, pay_row, reg_id) VALUES ('3001', 0, 'R3')")
    End Sub

    <Fact>
    Public Sub QueueShowsDecryptedNamesInQueueOrder()
        SeedQueue()
        Dim dv As DataView = New clsPayment("tc", 0, "1").RefreshucPaymentList(False, "").DataView
        ' R2 (order 1) comes before R1 (order 2), and R3 is left out.
        Assert.Equal({"R2", "R1"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("reg_id"))).ToArray)
        Assert.Equal("陳大文", dv(1)("pat_chi_name"))
        Assert.Equal("Lee Siu Ming", dv(0)("pat_eng_name"))
        Assert.Equal("Waiting", dv(0)("regStatus_name"))
        Assert.Equal("Main", dv(0)("location_name"))
    End Sub

    <Fact>
    Public Sub QueueListsAllByTimeAndKeepsStoredNamesOffMySql()
        SeedQueue()
        ' Listing all under site kind 0 includes R3 and orders by start time: 08:00, then 09:00,
        ' then 10:00.
        Dim dt As DataTable = New clsPayment("tc", 0, "0").RefreshucPaymentList(True, "", 1).DataTable
        Assert.Equal({"R3", "R1", "R2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("reg_id"))).ToArray)
        ' Here the name is returned exactly as stored, still encoded.
        Assert.Equal(Scalar("SELECT pat_chi_name FROM patient WHERE pat_id = 'P1'"), dt.Rows(1)("pat_chi_name"))
        ' Given the key, RefreshPatInfo returns the plain English name.
        Assert.Equal("Chan Tai Man", New clsPayment("tc", 0).RefreshPatInfo("P1", "ENCRYPTION_KEY_PLACEHOLDER").DataTable.Rows(0)("pat_eng_name"))
    End Sub

    <Fact>
    Public Sub StatusIsKeptChangedAndRolledBack()
        SeedQueue()
        Dim pay As New clsPayment("tc", 0)
        ' 5 is returned while no temporary status is held.
        Assert.Equal(5, pay.GetTempStatus("R1"))
        pay.insertTempStatus("R1", 1)
        pay.insertTempStatus("R1", 3)
        ' A second insert replaces the first.
        Assert.Equal(3, pay.GetTempStatus("R1"))
        Assert.True(pay.updateStatus("R1", 2, "Amy"))
        Assert.Equal(2, Scalar("SELECT regStatus_id FROM registration WHERE reg_id = 'R1'"))
        Assert.True(pay.RollbackStatus("R1", 1, "Amy"))
        Assert.Equal(1, Scalar("SELECT regStatus_id FROM registration WHERE reg_id = 'R1'"))
        ' Rolling back also clears the temporary status.
        Assert.Equal(5, pay.GetTempStatus("R1"))
        ' A name with a quote and a trailing backslash must be stored unchanged.
        Assert.True(pay.updatePrePaid("R1", "O'Brien\"))
        Assert.Equal("O'Brien\", Scalar("SELECT update_by FROM registration WHERE reg_id = 'R1' AND reg_prepaid = 1"))
        Assert.True(pay.updateOrder("R1", "reg_pay_order", 7))
        Assert.Equal(7, Scalar("SELECT reg_pay_order FROM registration WHERE reg_id = 'R1'"))
        ' An unknown column name gives False instead of throwing.
        Assert.False(pay.updateOrder("R1", "no_such_column", 7))
    End Sub

    <Fact>
    Public Sub PayDisplaySettingMatchesOnlyTheStoredValue()
        Reset()
        Dim pay As New clsPayment("tc", 0)
        ' With no pay_disp row, the setting counts as 0.
        Assert.True(pay.GetPayDispSetting(0))
        Exec("INSERT INTO general_setting VALUES ('pay_disp', '1')")
        Assert.True(pay.GetPayDispSetting(1))
        Assert.False(pay.GetPayDispSetting(0))
    End Sub
End Class
