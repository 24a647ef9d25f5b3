Namespace Global.NSDClass
    ''' <summary>
    ''' コンボボックス情報（フォーカス時に枠色を変えるグループ、選択位置）
    ''' </summary>
    Public Class NSD_Combobox_Info
        Implements IDisposable

        ''' <summary>コンボボックス</summary>
        Public Cls_Cmb As System.Windows.Forms.ComboBox
        ''' <summary>フォーカス時に枠色を変更するグループ</summary>
        Public Cls_BColorChangeCtrl As Global.NSDCtrl.NSDGroupBox
        ''' <summary>選択位置</summary>
        Public Int_SelectedIndex As Integer
        ''' <summary>変更前の選択位置</summary>
        Public Int_BeforeSelectedIndex As Integer

        ''' <param name="TabCtrl">コンボボックスのあるタブ（このクラスでは使わない）</param>
        ''' <remarks>The callers pass the group as Object; anything but an NSDGroupBox becomes Nothing.</remarks>
        Public Sub New(ByVal Cmb As System.Windows.Forms.ComboBox, ByVal BColorChangeCtrl As Object, ByVal TabCtrl As Object)
            Cls_Cmb = Cmb
            ' TryCast gives Nothing for any other type, so code using Cls_BColorChangeCtrl must
            ' check it for Nothing.
            Cls_BColorChangeCtrl = TryCast(BColorChangeCtrl, Global.NSDCtrl.NSDGroupBox)
            ' Without a combo box the index is -1, the same value a ComboBox reports when nothing
            ' is selected.
            Int_SelectedIndex = If(Cmb Is Nothing, -1, Cmb.SelectedIndex)
            ' Both indexes start equal, so they differ only after one of them is assigned.
            Int_BeforeSelectedIndex = Int_SelectedIndex
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only the references are dropped; neither control is disposed here.
            Cls_Cmb = Nothing
            Cls_BColorChangeCtrl = Nothing
        End Sub
    End Class
End Namespace
