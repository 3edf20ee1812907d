' Builds and draws the stage grid aMap, where 0 is empty, 1 a block and 2 a hokori piece, and
' draws the side panel text. CreateMap clears the grid and places blocks, PutHokori drops a piece
' into a free cell, and DrawMap renders the 13 by 15 playable cells at 32 pixels each.
Imports DxLibDLL.DX

Module MapModule

    '----------------------------------------------------------------------
    '機能：獲得した数や残り時間や各種得点などを表す文字を表示する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub DrawInfo()
        ' Format with "000000" zero-pads to six digits, so a score of 42 shows as SC:000042.
        DrawString(533, 340, "SC:" & Format(vScore, "000000"), GetColor(255, 255, 255))
        DrawString(533, 380, "HI:" & Format(vHisc, "000000"), GetColor(255, 255, 255))
        DrawString(533, 50, "TIME:" & Format(vTime, "0000"), GetColor(255, 255, 255))
    End Sub

    '----------------------------------------------------------------------
    '機能：マップ情報の初期化やブロックの設置位置の決定などマップを作成する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub CreateMap()
        ' ローカル変数を宣言
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Dim bMax As Integer

        ' マップを初期化
        For y = 0 To 15
            ' Clears the whole 14 by 16 array, which is one column and one row wider than the 13
            ' by 15 cells that placement and drawing use.
            For x = 0 To 13
                aMap(x, y) = 0
            Next
        Next

        ' ブロックの数を設定
        If vStage >= 5 Then
            bMax = 10
        Else
            bMax = vStage * 2
        End If
        ' The loop runs from 0 to bMax, so the block count is the base plus 8. Stage 1 gives base
        ' 2 and bMax 9, so 10 blocks; stage 5 or later gives 18.
        bMax = bMax + 8 - 1

        ' ブロックを配置
        For i = 0 To bMax

            Do
                x = GetRand(12)
                y = GetRand(14)
            Loop While (x = 6 And y = 7) Or aMap(x, y) <> 0
            aMap(x, y) = 1

        Next
    End Sub

    '----------------------------------------------------------------------
    '機能：新しい欠片を設置する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub PutHokori()
        Dim x As Integer
        Dim y As Integer

        Do
            x = GetRand(12)
            y = GetRand(14)
        Loop While aMap(x, y) <> 0
        aMap(x, y) = 2
    End Sub

    '----------------------------------------------------------------------
    '機能：マップ情報を表示する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub DrawMap()
        ' ローカル変数を宣言
        Dim x As Integer
        Dim y As Integer

        ' 枠を表示
        DrawBox(SCREEN_X, SCREEN_Y, SCREEN_X + SCREEN_W, SCREEN_Y + SCREEN_H, GetColor(0, 255, 0), DTRUE)

        ' マップに応じてブロックを配置
        For y = 0 To 14
            For x = 0 To 12
                If aMap(x, y) = 1 Then
                    DrawGraph(SCREEN_X + x * 32, SCREEN_Y + y * 32, hBlock, DTRUE)
                ElseIf aMap(x, y) = 2 Then
                    DrawGraph(SCREEN_X + x * 32, SCREEN_Y + y * 32, hHokori, DTRUE)
                End If
            Next
        Next
    End Sub

    '----------------------------------------------------------------------
    '機能：矢印キーをネコの動きに合わせて表示する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub DrawArrow()
        ' Each label is the arrow string for the key now mapped to that direction, laid out as a
        ' cross with 32 pixels between labels.
        DrawString(565, 230, sArrow(vMoveKey(KEY_UP)), GetColor(255, 255, 255))
        DrawString(565, 294, sArrow(vMoveKey(KEY_DOWN)), GetColor(255, 255, 255))
        DrawString(533, 262, sArrow(vMoveKey(KEY_LEFT)), GetColor(255, 255, 255))
        DrawString(597, 262, sArrow(vMoveKey(KEY_RIGHT)), GetColor(255, 255, 255))
    End Sub


End Module
