' Runs the cat's movement step and then draws it, doing nothing until oNeko exists.
Imports DxLibDLL.DX

Module NekoModule

    '----------------------------------------------------------------------
    '機能：ネコの動作判定や画面表示をする関数
    Public Sub NekoMain()
        ' メンバ関数を呼び出し
        If oNeko IsNot Nothing Then
            oNeko.Control()
            oNeko.DrawEx()
        End If
    End Sub


End Module
