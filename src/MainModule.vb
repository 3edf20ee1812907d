Imports DxLibDLL.DX

''' <summary>
''' Func holds the current step and each step sets the next one: INIT, TITLE, PLAYINIT, STAGEINIT,
''' MAIN, then CLEAR back to STAGEINIT or GAMEOVER back to TITLE.
''' </summary>
Module MainModule

    '----------------------------------------------------------------------
    '機能：ウィンドウを開き、工程番号に従って毎フレーム処理と描画を行う関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub Main()
        WindowMode = DTRUE
        sTitle = "hokori"
        ChangeWindowMode(WindowMode)
        SetMainWindowText(sTitle)
        If DxLib_Init() = -1 Then
            Exit Sub
        End If
        ' Drawing goes to the back buffer, and each loop pass clears it, runs one step and shows
        ' the result with ScreenFlip.
        SetDrawScreen(DX_SCREEN_BACK)

        ' The loop ends when ProcessMessage returns nonzero, as on a closed window, or when Func
        ' becomes FUNC_QUIT.
        Do While ProcessMessage() = 0 And Func <> FUNC_QUIT
            ClearDrawScreen()
            Call GameMain()
            ScreenFlip()
        Loop

        DxLib_End()
    End Sub

    '----------------------------------------------------------------------
    '機能：工程番号の工程を1フレーム分実行する関数（Escで終了）
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub GameMain()
        ' One step runs per frame, and a set-up step only changes Func, so PlayInit, StageInit and
        ' the first PlayMain take three frames.
        Select Case Func
            Case FUNC_INIT
                Call GameInit()
            Case FUNC_TITLE
                Call TitleMain()
            Case FUNC_PLAYINIT
                Call PlayInit()
            Case FUNC_STAGEINIT
                Call StageInit()
            Case FUNC_MAIN
                Call PlayMain()
            Case FUNC_CLEAR
                Call ClearMain()
            Case FUNC_GAMEOVER
                Call GameOverMain()
        End Select
        ' Esc is read as a held state, not through StickB, and it is checked after the step, so it
        ' overrides whatever Func the step just set.
        If (GetJoypadInputState(DX_INPUT_KEY_PAD1) And PAD_INPUT_9) <> 0 Then
            Func = FUNC_QUIT
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：画像と音を読み込み、キーの割り当てと表示文字を設定する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub GameInit()
        ' Assets come from a data folder under the program's base directory, and their handles go
        ' into shared fields that the later steps use.
        Dim sPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data/")

        hNeko = LoadGraph(sPath & "neko.png")
        hBlock = LoadGraph(sPath & "block.png")
        hHokori = LoadGraph(sPath & "hokori.png")
        hTitle = LoadGraph(sPath & "title.png")
        hClear = LoadGraph(sPath & "clear.png")
        hGameOver = LoadGraph(sPath & "gameover.png")
        hSBGM = LoadSoundMem(sPath & "bgm.wav")
        hSGet = LoadSoundMem(sPath & "get.wav")
        hSClear = LoadSoundMem(sPath & "clear.wav")
        hSGameOver = LoadSoundMem(sPath & "gameover.wav")

        ' Both tables are indexed by the KEY_ direction constants.
        vKey(KEY_UP) = PAD_INPUT_UP
        vKey(KEY_RIGHT) = PAD_INPUT_RIGHT
        vKey(KEY_DOWN) = PAD_INPUT_DOWN
        vKey(KEY_LEFT) = PAD_INPUT_LEFT
        sArrow(KEY_UP) = "↑"
        sArrow(KEY_RIGHT) = "→"
        sArrow(KEY_DOWN) = "↓"
        sArrow(KEY_LEFT) = "←"
        Func = FUNC_TITLE
    End Sub

    '----------------------------------------------------------------------
    '機能：タイトル画面（スタートキーでゲーム開始）
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub TitleMain()
        DrawGraph(0, 0, hTitle, DFALSE)
        ' StickB reports only new presses, so a start key still held from the previous screen does
        ' not start the game at once.
        If (StickB() And PAD_INPUT_10) <> 0 Then
            Func = FUNC_PLAYINIT
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：得点とステージを初期化する関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub PlayInit()
        ' Score and stage are reset only here, so they carry across StageInit from one stage to
        ' the next.
        vScore = 0
        vStage = 1
        Func = FUNC_STAGEINIT
    End Sub

    '----------------------------------------------------------------------
    '機能：マップと欠片とネコを用意してステージを始める関数
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub StageInit()
        Call CreateMap()
        Call PutHokori()
        vGets = 0
        ' PlayMain takes one from vTime each frame, so the stage ends in a game over after 3000
        ' frames unless something adds to the count.
        vTime = 3000
        oNeko = New Neko
        PlaySoundMem(hSBGM, DX_PLAYTYPE_LOOP)
        Func = FUNC_MAIN
    End Sub

    '----------------------------------------------------------------------
    '機能：ゲーム本編（時間切れでゲームオーバー）
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub PlayMain()
        Call DrawMap()
        Call DrawInfo()
        Call DrawArrow()
        Call NekoMain()
        ' The time-out check runs after NekoMain, so on a frame where Func was already changed and
        ' vTime reaches zero, FUNC_GAMEOVER is what remains.
        vTime = vTime - 1
        If vTime <= 0 Then
            StopSoundMem(hSBGM)
            PlaySoundMem(hSGameOver, DX_PLAYTYPE_BACK)
            Func = FUNC_GAMEOVER
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：クリア画面（スタートキーで次のステージ）
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub ClearMain()
        DrawGraph(0, 0, hClear, DFALSE)
        If (StickB() And PAD_INPUT_10) <> 0 Then
            ' vStage goes up only here, before StageInit rebuilds the map for it.
            vStage = vStage + 1
            Func = FUNC_STAGEINIT
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：ゲームオーバー画面（スタートキーでタイトルへ）
    '引数：なし
    '戻値：なし
    '----------------------------------------------------------------------
    Public Sub GameOverMain()
        DrawGraph(0, 0, hGameOver, DFALSE)
        If (StickB() And PAD_INPUT_10) <> 0 Then
            Func = FUNC_TITLE
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：前回の呼び出しから新たに押されたパッドのビットを返す関数
    '引数：なし
    '戻値：押された瞬間のビット
    '----------------------------------------------------------------------
    Public Function StickB() As Integer
        Dim Key As Integer = GetJoypadInputState(DX_INPUT_KEY_PAD1)

        ' Only new presses come back: with 512 before and 520 now, 520 And Not 512 gives 8. vPush
        ' is shared, so a second call in one frame with unchanged keys gives 0.
        StickB = Key And Not vPush
        vPush = Key
    End Function

End Module
