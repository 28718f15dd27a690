''' <summary>
''' Shares two global Boolean flags across the program; both start False.
''' </summary>
Module modConst

    '// エコーバック
    Public Echo As Boolean

    '// 送信中止
    Public CancelSend As Boolean

End Module
