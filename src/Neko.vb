' Moves a cat over the aMap grid one cell per Control call, reading each direction through the
' shuffled vMoveKey table, and scores hokori pickups. The constructor seeds vMoveKey in identity
' order and puts the cat on cell (6, 7), which CreateMap leaves free. A blocked or off-grid move
' or a pickup reshuffles the keys, and the tenth pickup sets Func to FUNC_CLEAR.
Imports DxLibDLL.DX

Public Class Neko
    Inherits Sprite

    Private fMX As Integer
    Private fMY As Integer

    '----------------------------------------------------------------------
    '機能：メンバ変数をとネコの位置と動く方向の初期化とキーの配置を決定
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub New()
        Handle = hNeko
        ' 304 and 224 are the pixel position of cell (6, 7): 112 + 6 * 32 and 0 + 7 * 32.
        X = 304
        Y = 224
        fMX = 6
        fMY = 7
        For i = 0 To KEY_LEFT
            vMoveKey(i) = i
        Next
        Revise = DTRUE
    End Sub

    '----------------------------------------------------------------------
    '機能：ネコが動く方向の決定や新しい欠片の位置情報の決定や欠片を獲得して時の処理を行う関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub Control()
        Dim mx As Integer = 0
        Dim my As Integer = 0
        Dim Key As Integer

        Key = StickB()
        ' vMoveKey picks which vKey bit moves the cat each way. If opposite keys are held, down
        ' and right win, and a vertical plus a horizontal key give a diagonal step.
        If (Key And vKey(vMoveKey(KEY_UP))) <> 0 Then
            my = -1
        End If
        If (Key And vKey(vMoveKey(KEY_DOWN))) <> 0 Then
            my = 1
        End If
        If (Key And vKey(vMoveKey(KEY_LEFT))) <> 0 Then
            mx = -1
        End If
        If (Key And vKey(vMoveKey(KEY_RIGHT))) <> 0 Then
            mx = 1
        End If
        If fMX + mx < 0 Or fMX + mx > 12 Then
            Call ShufflePad()
            mx = 0
        End If
        If fMY + my < 0 Or fMY + my > 14 Then
            my = 0
            Call ShufflePad()
        End If
        ' An axis that would leave the grid is already zeroed, so this index stays in range. A
        ' block cancels both axes.
        If aMap(fMX + mx, fMY + my) = 1 Then
            mx = 0
            my = 0
            Call ShufflePad()
        End If
        fMX = fMX + mx
        fMY = fMY + my
        If aMap(fMX, fMY) = 2 Then
            ' The points equal the remaining time, so a pickup at time 120 adds 120 and raises the
            ' time to 130.
            vScore = vScore + vTime
            If vHisc < vScore Then
                vHisc = vScore
            End If
            vTime = vTime + 10
            aMap(fMX, fMY) = 0
            Call PutHokori()
            Call ShufflePad()
            vGets = vGets + 1
            If vGets = 10 Then
                StopSoundMem(hSBGM)
                PlaySoundMem(hSClear, DX_PLAYTYPE_BACK)
                Func = FUNC_CLEAR
                Exit Sub
            End If
            PlaySoundMem(hSGet, DX_PLAYTYPE_BACK)
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：ネコを表示する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub DrawEx()
        Call DrawGraph(SCREEN_X + fMX * 32, SCREEN_Y + fMY * 32, hNeko, DTRUE)
    End Sub

    '----------------------------------------------------------------------
    '機能：矢印キーの方向をランダムで再設定する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub ShufflePad()
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer

        For i = 0 To KEY_LEFT
            y = GetRand(KEY_LEFT)
            x = vMoveKey(i)
            ' Each step swaps two entries, so vMoveKey stays a permutation of 0–3 and every
            ' direction keeps exactly one key.
            vMoveKey(i) = vMoveKey(y)
            vMoveKey(y) = x
        Next
    End Sub
End Class
