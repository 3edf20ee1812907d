' Holds an image handle with a pixel position and size, and moves it within the area given by
' SCREEN_X, SCREEN_Y, SCREEN_W and SCREEN_H. Setting Handle also records the image size, which
' Move needs for its right and bottom checks. When Revise is DTRUE, Move clamps the position to
' the area; otherwise it keeps the position and sets Out.
Imports DxLibDLL.DX

Public Class Sprite

    Private fHandle As Integer          '画像のハンドル名を格納
    Private fX As Double                '描画するx座標を格納
    Private fY As Double                'yイン同じく
    Private fW As Double               '幅を格納
    Private fH As Double               '高さ
    Private fHosei As Integer           '動かない時の補正の可否
    ''' <summary>
    ''' Once set to DTRUE, no member of this class clears it.
    ''' </summary>
    Private fOut As Integer             '補正の可否があるときの画面の外に出たか一応格納


    Public Sub New()
        '特になし
    End Sub

    '画像を描画
    Public Sub Draw()
        DrawGraph(fX, fY, fHandle, DTRUE)
    End Sub

    ' 座標を移動
    Public Sub Move(pVX As Double, pVY As Double)

        '移動先座標を算出
        fX += pVX
        fY += pVY

        ' 画面の外に出た場合の処理
        If fX < SCREEN_X Then
            If fHosei = DTRUE Then
                fX = SCREEN_X
            Else
                fOut = DTRUE
            End If
        End If
        If fX + fW > SCREEN_X + SCREEN_W Then
            If fHosei = DTRUE Then
                ' With width 32 at x 510 moving by 10, x plus width is 552, which is past 528, so
                ' x becomes 496.
                fX = SCREEN_X + SCREEN_W - fW
            Else
                fOut = DTRUE
            End If
        End If
        If fY < SCREEN_Y Then
            If fHosei = DTRUE Then
                fY = SCREEN_Y
            Else
                fOut = DTRUE
            End If
        End If
        If fY + fH > SCREEN_Y + SCREEN_H Then
            If fHosei = DTRUE Then
                fY = SCREEN_Y + SCREEN_H - fH
            Else
                fOut = DTRUE
            End If
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：プロパティーを作る関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Property Handle
        Set(value)
            fHandle = value
            ' GetGraphSize fills fW and fH with the image size, so Handle must be assigned before
            ' Move is called.
            GetGraphSize(fHandle, fW, fH)
        End Set
        Get
            Return fHandle
        End Get
    End Property
    Public Property X
        Set(value)
            fX = value
        End Set
        Get
            Return fX
        End Get
    End Property
    Public Property Y
        Set(value)
            fY = value
        End Set
        Get
            Return fY
        End Get
    End Property
    Public ReadOnly Property Width
        Get
            Return fW
        End Get
    End Property
    Public ReadOnly Property Height
        Get
            Return fH
        End Get
    End Property
    Public Property Revise
        Set(value)
            fHosei = value
        End Set
        Get
            Return fHosei
        End Get
    End Property
    Public ReadOnly Property Out
        Get
            Return fOut
        End Get
    End Property

End Class
