''' <summary>
''' Writes patient packages and package history through clsPayment with its own Database object,
''' then reads them back. AddPack fills a group-5 acupuncture row with 10 uses in total, and works
''' on any table shaped like RefreshPatPackage's result. Querying a patient with no packages
''' therefore supplies an empty table with the right columns. UpdatePatPackage is handed one table
''' edited in three ways at once, and the reloaded rows must reflect each change.
''' </summary>
Public Class PackageTests
    Private Shared Sub AddPack(ByVal pdt As DataTable, ByVal psID As String, ByVal piUsed As Integer)
        Dim dr As DataRow = pdt.NewRow()
        dr("patpack_id") = psID : dr("payGrp_id") = 5 : dr("patpack_pack_name_tc") = "針灸套票" : dr("patpack_packDtl_name_tc") = "針灸"
        dr("patpack_used") = piUsed : dr("patpack_total") = 10
        pdt.Rows.Add(dr)
    End Sub

    <Fact>
    Public Sub PatientPackagesAreInsertedUpdatedAndDeleted()
        Reset()
        SeedRegistration()
        Dim pay As New clsPayment("tc", 0)
        Dim dbSave As New Database()
        Dim dtNew As DataTable = pay.RefreshPatPackage("P9").DataTable
        AddPack(dtNew, "2001;1", 10)
        AddPack(dtNew, "2001;2", 10)
        ' Inserted rows are stored for P1 under pay_id 2001 and come back ordered by patpack_id,
        ' next to the seeded 900;1.
        Assert.True(pay.InsertPatPackage("2001", "P1", "R1", "Amy", "CMP1", dtNew.DefaultView, "admin", Now, dbSave))
        Dim dt As DataTable = pay.RefreshPatPackage("P1").DataTable
        Assert.Equal({"2001;1", "2001;2", "900;1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("patpack_id"))).ToArray)
        Assert.Equal("2001", dt.Rows(0)("pay_id"))

        ' One row is changed, one deleted and one added in the same table, and the single save
        ' must apply all three.
        dt.Rows(2)("patpack_used") = 7
        dt.Rows(1).Delete()
        AddPack(dt, "2001;3", 4)
        Assert.True(pay.UpdatePatPackage("2001", "P1", "R1", "Amy", "CMP1", dt, "admin", Now, dbSave))
        dt = pay.RefreshPatPackage("P1").DataTable
        Assert.Equal({"2001;1:10", "2001;3:4", "900;1:7"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("patpack_id") & ":" & r("patpack_used")).ToArray)
    End Sub

    <Fact>
    Public Sub PackageHistoryIsAddedRemovedAndSaved()
        Reset()
        SeedRegistration()
        ' The pack name holds an apostrophe, so it goes in as a parameter, and it must survive the
        ' save unchanged.
        Exec("INSERT INTO patient_package (patpack_id, pat_id, payGrp_id, patpack_pack_name_tc, patpack_packDtl_name_tc, patpack_used) VALUES ('5', 'P1', 5, ?, '推拿', 3)", "Tui Na's 套票")
        AddLine("1001", 1, "套票項目", "PACKAGE", 5, 1, 0, "*", 1, 0, "5")
        Dim pay As New clsPayment("tc", 0)
        Dim dbSave As New Database()
        Dim drUse As DataRow = pay.RefreshPatPaymentDtl("R1", False).DataTable.Rows(0)
        Dim dtHist As DataTable = Rows("SELECT * FROM package_history")

        ' Removing the use just added leaves the in-memory history empty again.
        pay.addPackHist("P1", "R1", "3001", "L1", drUse, dtHist)
        pay.removePackHist("P1", "R1", "3001", drUse, dtHist)
        Assert.Equal(0, dtHist.Rows.Count)

        pay.addPackHist("P1", "R1", "3001", "L1", drUse, dtHist)
        Assert.True(pay.SavePackHist("3001", "P1", "Amy", dtHist, "admin", Now, dbSave))
        dtHist = Rows("SELECT * FROM package_history")
        With dtHist.Rows(0)
            ' The history row takes pay_id 1001 and pack 5 from the used detail line. It takes the
            ' using payment 3001, the location and the creator from the arguments, and records one
            ' use.
            Assert.Equal({"1001", "5", "1", "Tui Na's 套票", "推拿", "1", "3001", "L1", "admin"}, {.Item("packHist_pay_id"), .Item("packHist_pack_id"), .Item("packHist_packDtl_id"),
                         .Item("packHist_pack_name_tc"), .Item("packHist_packDtl_name_tc"), CStr(.Item("packHist_used")), .Item("packHist_used_pay_id"), .Item("location_id"), .Item("create_by")})
        End With

        ' Removing after a save and then saving again deletes the stored row.
        pay.removePackHist("P1", "R1", "3001", drUse, dtHist)
        Assert.True(pay.SavePackHist("3001", "P1", "Amy", dtHist, "admin", Now, dbSave))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM package_history"))
    End Sub
End Class
