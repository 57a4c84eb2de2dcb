Partial Public Class clsPayment

#Region "Save Pack/Treatment History"
#Region "Save Update Data to Database"
    ''' <summary>
    ''' Saves the changes in pdtPackHist row by row. Added rows become INSERTs and deleted rows
    ''' become DELETEs by packHist_id. Rows in any other state are skipped. It stops at the first
    ''' statement that fails and returns False, leaving later rows unprocessed. Statements already
    ''' run are not undone here.
    ''' </summary>
    Public Function SavePackHist(ByVal psSavePayNo As String, ByVal psPatNo As String _
                             , ByVal psStaffName As String _
                             , ByVal pdtPackHist As DataTable _
                             , ByVal psCreateBy As String, ByVal pdtCreateDt As Date _
                             , ByRef dbSave As Database) As Boolean
        Dim sSQL As String = ""
        Dim oValues() As Object

        For Each dr As DataRow In pdtPackHist.Rows
            sSQL = ""
            oValues = {}
            Select Case dr.RowState
                Case DataRowState.Added
                    ' The creator stamp is written into the caller's DataRow, not just the SQL, so
                    ' the table keeps these values after the save.
                    dr.Item("create_by") = psCreateBy
                    dr.Item("create_dt") = pdtCreateDt
                    sSQL = " INSERT INTO package_history "
                    sSQL &= " (packHist_pat_id, packHist_reg_id, packHist_pay_id,  "
                    sSQL &= " packHist_pack_id, packHist_packDtl_id,  "
                    sSQL &= " packHist_pack_name_tc, packHist_pack_name_sc, packHist_pack_name_en,  "
                    sSQL &= " packHist_packDtl_name_tc, packHist_packDtl_name_sc, packHist_packDtl_name_en,  "
                    sSQL &= " packHist_used, packHist_used_pay_id, location_id, "
                    sSQL &= " create_by, create_dt, update_by, update_dt)  "
                    sSQL += " VALUES (?, ?, ?,  "
                    sSQL &= " ?, ?,  "
                    sSQL += " ?, ?, ?,  "
                    sSQL += " ?, ?, ?,  "
                    sSQL &= " ?, ?, ?,"
                    sSQL += " ?, ?, ?, NOW());"
                    ' There are 17 values, one for each placeholder, in column order. When the
                    ' row's pay id is blank, psSavePayNo is used instead. For example, a blank pay
                    ' id and psSavePayNo "P1" put "P1" into both packHist_pay_id and
                    ' packHist_used_pay_id. update_by is psStaffName, while update_dt comes from
                    ' NOW() on the server.
                    oValues = {dr.Item("packHist_pat_id").ToString, dr.Item("packHist_reg_id").ToString, _
                               IIf(dr.Item("packHist_pay_id").ToString = "", psSavePayNo, dr.Item("packHist_pay_id").ToString), _
                               dr.Item("packHist_pack_id").ToString, dr.Item("packHist_packDtl_id").ToString, _
                               dr.Item("packHist_pack_name_tc"), dr.Item("packHist_pack_name_sc"), dr.Item("packHist_pack_name_en"), _
                               dr.Item("packHist_packDtl_name_tc"), dr.Item("packHist_packDtl_name_sc"), dr.Item("packHist_packDtl_name_en"), _
                               dr.Item("packHist_used").ToString, psSavePayNo, dr.Item("location_id").ToString, _
                               dr.Item("create_by"), Format(dr.Item("create_dt"), "yyyy/MM/dd HH:mm:ss"), psStaffName}

                Case DataRowState.Deleted
                    ' Fields of a deleted row cannot be read, so RejectChanges restores the row
                    ' first. As a side effect, the caller's row is no longer marked deleted after
                    ' this call.
                    dr.RejectChanges()
                    sSQL = " DELETE FROM package_history WHERE packHist_id = '" & dr.Item("packHist_id").ToString & "';"

            End Select
            ' oValues is empty for DELETE, since the id is already in the SQL text.
            If sSQL <> "" AndAlso Not dbSave.bExNonQuery(New SqlStatement(sSQL, oValues), True, "", "tcma") Then Return False
        Next

        Return True
    End Function
#End Region


#End Region
    ''' <summary>
    ''' Each call opens its own client. The caller gets the service's reply on success or the
    ''' exception message on failure, both as a plain string, so the two cannot be told apart by
    ''' type.
    ''' </summary>
    Public Function NewOrder(ByVal psDevice As String, ByVal psOutTradeNo As String, ByVal psBody As String, ByVal pdTotalFee As String, ByVal psAttach As String, ByVal piPostType As Integer) As String
        Dim lowsClient As New WPosServiceRef.PosServiceSoapClient
        Dim sError As String = String.Empty
        Try
            Return lowsClient.NewOrder(psDevice, psOutTradeNo, psBody, pdTotalFee, psAttach, piPostType)
        Catch ex As Exception
            sError = ex.Message
        Finally
            ' The Finally block runs on both the success and failure paths, so the client is
            ' always aborted after the call.
            lowsClient.Abort()
        End Try
        Return sError
    End Function

    ''' <summary>
    ''' Uses the same per-call client and error-as-string pattern as NewOrder.
    ''' </summary>
    Public Function Refund(ByVal psDevice As String, ByVal psOutTradeNo As String, ByVal piPostType As Integer) As String
        Dim lowsClient As New WPosServiceRef.PosServiceSoapClient
        Dim sError As String = String.Empty
        Try
            Return lowsClient.refund(psDevice, psOutTradeNo, piPostType)
        Catch ex As Exception
            sError = ex.Message
        Finally
            lowsClient.Abort()
        End Try
        Return sError
    End Function

    ''' <summary>
    ''' Uses the same pattern as NewOrder; only the trade number is sent.
    ''' </summary>
    Public Function QueryOrderStatus(ByVal psOutTradeNo As String) As String
        Dim lowsClient As New WPosServiceRef.PosServiceSoapClient
        Dim sError As String = String.Empty
        Try
            Return lowsClient.query(psOutTradeNo)
        Catch ex As Exception
            sError = ex.Message
        Finally
            lowsClient.Abort()
        End Try
        Return sError
    End Function
End Class
