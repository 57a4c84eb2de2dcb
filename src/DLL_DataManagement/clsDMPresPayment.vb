Imports DLL_Connection

Namespace Global.DLL_DataManagement
    ''' <summary>
    ''' The herb fee methods and the herb fee settings of one location, as UpdateHerbAmt prices
    ''' with them.
    ''' </summary>
    Public Class clsDMPresPayment
        Private msLocationID As String
        Public dtMethod As DataTable
        Public dtPresPay As DataTable

        Public Sub New(ByVal psLang As String, ByVal piGuard As Integer, ByVal psLocationID As String)
            msLocationID = psLocationID
        End Sub

        ''' <summary>
        ''' Loads the herb cost items into dtMethod and the location's settings into dtPresPay,
        ''' for one pay group and one herb cost item, or for all where Nothing is passed.
        ''' </summary>
        Public Sub fetchPresPaySetting(ByVal psPayGrpID As String, ByVal psHerbCostItemID As String)
            dtMethod = New Database("SELECT * FROM herb_cost_item ORDER BY herbCostItem_id").DataTable
            dtPresPay = New Database(New SqlStatement("SELECT * FROM herb_cost_setting WHERE location_id = ? AND (? IS NULL OR payGrp_id = ?) " &
                                                      "AND (? IS NULL OR herbCostItem_id = ?)", msLocationID, psPayGrpID, psPayGrpID,
                                                      psHerbCostItemID, psHerbCostItemID)).DataTable
        End Sub
    End Class
End Namespace
