Imports System.Security.Cryptography
Imports System.Text
Imports HealthOnline.Lib.DAL

Namespace Global.DLL_Others
    Public Class clsOther
        ''' <summary>
        ''' Adds one column bound to psDataPropertyName and named after it. piType 3 is a combo box
        ''' of psItems, 4 a check box, anything else text. The column shows only when pbVisible is
        ''' True and piWidth is above 0. poStyle is a DataGridViewContentAlignment, or
        ''' DAO.aryColumnStyle.colDisplayOnly for a display-only look that leaves ReadOnly as given.
        ''' </summary>
        Public Sub addColumn(ByVal pdgv As DataGridView, ByVal psHeader As String, ByVal psDataPropertyName As String,
                             Optional ByVal piWidth As Integer = 0, Optional ByVal piType As Integer = 0,
                             Optional ByVal pbVisible As Boolean = True, Optional ByVal pbReadOnly As Boolean = True,
                             Optional ByVal piDividerWidth As Integer = 0, Optional ByVal psFormat As String = Nothing,
                             Optional ByVal poStyle As Object = Nothing, Optional ByVal psItems() As String = Nothing)
            Dim col As DataGridViewColumn
            Select Case piType
                Case 3
                    Dim cbo As New DataGridViewComboBoxColumn()
                    If psItems IsNot Nothing Then cbo.Items.AddRange(psItems)
                    col = cbo
                Case 4
                    col = New DataGridViewCheckBoxColumn()
                Case Else
                    col = New DataGridViewTextBoxColumn()
            End Select
            col.Name = psDataPropertyName
            col.HeaderText = psHeader
            col.DataPropertyName = psDataPropertyName
            col.Visible = pbVisible AndAlso piWidth > 0
            If piWidth > 0 Then col.Width = piWidth
            col.ReadOnly = pbReadOnly
            col.DividerWidth = piDividerWidth
            col.DefaultCellStyle.Format = psFormat
            If TypeOf poStyle Is DAO.aryColumnStyle Then
                col.DefaultCellStyle.BackColor = SystemColors.Control
            ElseIf poStyle IsNot Nothing Then
                col.DefaultCellStyle.Alignment = CType(poStyle, DataGridViewContentAlignment)
            End If
            pdgv.Columns.Add(col)
        End Sub

        ''' <summary>
        ''' Decrypts text stored as TO_BASE64(AES_ENCRYPT(text, key)) by MySQL: AES-128-ECB with
        ''' PKCS7 padding, the key folded into 16 bytes by XOR.
        ''' </summary>
        Public Function AES_Decrypt(ByVal psText As String, ByVal psKey As String) As String
            Dim bKey(15) As Byte
            Dim bPass As Byte() = Encoding.UTF8.GetBytes(psKey)
            For i As Integer = 0 To bPass.Length - 1
                bKey(i Mod 16) = bKey(i Mod 16) Xor bPass(i)
            Next
            Using oAes As Aes = Aes.Create()
                oAes.Mode = CipherMode.ECB
                oAes.Padding = PaddingMode.PKCS7
                oAes.Key = bKey
                Dim bText As Byte() = Convert.FromBase64String(psText)
                Return Encoding.UTF8.GetString(oAes.CreateDecryptor().TransformFinalBlock(bText, 0, bText.Length))
            End Using
        End Function
    End Class
End Namespace
