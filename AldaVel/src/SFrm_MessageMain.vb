' Exposes flags and data as properties over fields kept elsewhere in the partial class, and sets
' the starting focus when the form is shown. On Activated, the first activation enables
' Timer_SetFocus. Its tick turns the timer off and calls MoveFirstCtrl, so focus moves after the
' activation event has finished. A pending search-key refresh flag is likewise consumed and handed
' to Timer_AutoSearchKeyRefresh.
Imports AldaVel.NSDSystemTable

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

#Region " 変数 "

    ''' <summary>
    ''' 伝票入力を呼ぶとTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CallDenpyouIn() As Boolean
        Get
            Return BlnCls_CallDenpyouInput
        End Get
        Set(ByVal Value As Boolean)
            BlnCls_CallDenpyouInput = Value
        End Set
    End Property

    ''' <summary>
    ''' 商品情報初期値設定呼出し判定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SetInitData() As Boolean
        Get
            Return BlnCls_SetInitData
        End Get
        Set(ByVal Value As Boolean)
            BlnCls_SetInitData = Value
        End Set
    End Property

    ''' <summary>
    ''' 商品情報値設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InitGoodsInfo() As Object()
        Get
            Return Cls_InitGoodsInfo
        End Get
        Set(ByVal Value As Object())
            ' The array is stored by reference, so later changes to the caller's array are seen
            ' through this property.
            Cls_InitGoodsInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' 商品情報設定元
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InitGoodsTableNo() As TableNo()
        Get
            Return IntCls_InitGoodsTableNo
        End Get
        Set(ByVal Value As TableNo())
            IntCls_InitGoodsTableNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 書き込んだレコードのID保持用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WriteIDList() As Collections.ArrayList
        Get
            ' Returns the form's own list, not a copy, so items a caller adds go straight into it.
            Return Cls_WriteIDList
        End Get
        Set(ByVal Value As Collections.ArrayList)
            Cls_WriteIDList = Value
        End Set
    End Property

#End Region

#Region " SFrm_Main_Activated "

    Private Sub SFrm_Main_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try

#Region " SFrm_MainSecond_Activated "
            'SFrm_MainSecond_Activatedの処理を行うこと。
            If BlnCls_Start = False Then
                ' Setting the flag before enabling the timer makes the focus move happen only
                ' once; later activations skip this block.
                BlnCls_Start = True
                Timer_SetFocus.Enabled = True
            End If
#End Region

            If BlnCls_RefreshSearchKey = True Then
                ' The flag is cleared first so each request starts the refresh timer once, even if
                ' the form is activated again before the tick.
                BlnCls_RefreshSearchKey = False
                Timer_AutoSearchKeyRefresh.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Timer_SetFocus_Tick(初期起動仕様)"

    Private Sub Timer_SetFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_SetFocus.Tick
        Try
            ' Disabling the timer on its first tick makes it fire once per enable.
            DirectCast(sender, System.Windows.Forms.Timer).Enabled = False

            MoveFirstCtrl()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " MoveFirstCtrl処理 "

    ''' <summary>
    ''' 初期起動時に、1番目のテキストボックスにフォーカスをセットする
    ''' </summary>
    ''' <remarks>初期起動時に、1番目のテキストボックスにフォーカスをセットする</remarks>
    Private Sub MoveFirstCtrl()
        Try
            ' Scans the text boxes of the first table entry in order; the first entry whose
            ' SetTextBox is set gets focus and the scan stops. With none set, focus stays where it
            ' was.
            For i As Integer = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox.Length - 1
                If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(i).SetTextBox Is Nothing = False Then
                    Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(i).SetTextBox.Focus()
                    Exit Sub
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
