Partial Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    'メニュー

    'オリジナル 2014.02.05 No.43 入力画面、検索画面の色を整える start
    'オリジナル 2014.02.05 No.43 入力画面、検索画面の色を整える end

End Class
