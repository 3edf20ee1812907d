' Holds the constants and shared state that every module reads: the screen area, flag values,
' state codes for Func, direction indices, resource handles, game counters and the map grid.
Imports DxLibDLL.DX

Module ValiableAndConstModule

    '----------------------------------------------------------------------
    '定数の定義
    '----------------------------------------------------------------------
    Public Const SCREEN_X As Integer = 112              '描画エリアの座標
    Public Const SCREEN_Y As Integer = 0
    Public Const SCREEN_W As Integer = 416                '描画エリアの幅
    Public Const SCREEN_H As Integer = 480             '描画エリアの高さ
    Public Const DTRUE As Integer = 1
    Public Const DFALSE As Integer = 0
    Public Const FUNC_INIT As Integer = 0
    Public Const FUNC_TITLE As Integer = 100
    Public Const FUNC_PLAYINIT As Integer = 200
    Public Const FUNC_STAGEINIT As Integer = 250
    Public Const FUNC_MAIN As Integer = 300
    Public Const FUNC_CLEAR As Integer = 400
    Public Const FUNC_GAMEOVER As Integer = 500
    Public Const FUNC_QUIT As Integer = 600
    ''' <summary>
    ''' Directions run clockwise from 0 and index the four-element arrays vKey, vMoveKey and sArrow.
    ''' KEY_LEFT, the largest, serves as their loop bound.
    ''' </summary>
    Public Const KEY_UP As Integer = 0
    Public Const KEY_RIGHT As Integer = 1
    Public Const KEY_DOWN As Integer = 2
    Public Const KEY_LEFT As Integer = 3
    '----------------------------------------------------------------------
    'バリアブル（シンク）の定義
    '----------------------------------------------------------------------
    '制御変数
    Public WindowMode As Integer            '実行モード
    Public sTitle As String                 'タイトル
    Public Func As Integer                  '工程番号
    'ハンドル
    Public hNeko As Integer
    Public hBlock As Integer
    Public hHokori As Integer
    Public hTitle As Integer
    Public hClear As Integer
    Public hGameOver As Integer
    Public hSBGM As Integer
    Public hSGet As Integer
    Public hSClear As Integer
    Public hSGameOver As Integer
    '変数
    Public vStage As Integer
    Public vTime As Integer
    Public vScore As Integer
    Public vHisc As Integer
    Public vGets As Integer
    Public vPush As Integer
    Public oNeko As Neko
    Public vKey(3) As Integer
    Public vMoveKey(3) As Integer
    Public sArrow(3) As String
    '配列
    Public aMap(13, 15) As Integer

End Module
