Namespace Global.HealthOnline.Lib.DAL
    Public Class DAO
        ''' <summary>
        ''' Column looks that clsOther.addColumn takes in place of a cell alignment.
        ''' </summary>
        Public Enum aryColumnStyle
            colDisplayOnly
        End Enum
    End Class
End Namespace
