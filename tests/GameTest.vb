''' <summary>
''' Drives the game frame by frame by setting DX.Pad and calling GameMain, then checks the shared
''' step, score, stage, map and cat state. Frame holds keys for one frame, Press adds a release
''' frame, and StartStage reaches play on a zeroed map. As all state is shared, every test but the
''' sprite one starts from FUNC_INIT.
''' </summary>
Public Class GameTest

    '押しっぱなしのキーを設定して工程を1フレーム進める
    Private Sub Frame(pPad As Integer)
        DX.Pad = pPad
        GameMain()
    End Sub

    'その方向にいま割り当てられたキーを押して離す
    Private Sub Press(ParamArray pDirs() As Integer)
        ' Presses the keys now bound to the given directions together, then releases them; the pad
        ' bits are distinct, so their sum equals their Or.
        Frame(pDirs.Sum(Function(d) vKey(vMoveKey(d))))
        Frame(0)
    End Sub

    Private Function Count(pCode As Integer) As Integer
        Return aMap.Cast(Of Integer).Count(Function(c) c = pCode)
    End Function

    'ステージ1を始め、マップを空にしてキーを元の割り当てに戻す
    Private Sub StartStage()
        Func = FUNC_INIT
        Frame(0)
        ' A frame without keys clears vPush, so a start key recorded as held by an earlier test
        ' cannot hide the press on the next frame.
        Frame(0)
        Frame(DX.PAD_INPUT_10)
        Frame(0)
        Frame(0)
        Array.Clear(aMap, 0, aMap.Length)
        oNeko = New Neko
    End Sub

    <Fact>
    Public Sub StartsStageOneFromInit()
        Func = FUNC_INIT
        Frame(0)
        Assert.Equal(FUNC_TITLE, Func)
        Frame(0)
        Assert.Equal(FUNC_TITLE, Func)
        Frame(DX.PAD_INPUT_10)
        Frame(0)
        Frame(0)
        Assert.Equal(FUNC_MAIN, Func)
        Assert.Equal(1, vStage)
        Assert.Equal(0, vScore)
        Assert.Equal(10, Count(1))
        Assert.Equal(1, Count(2))
        Assert.NotEqual(1, aMap(6, 7))
        Assert.Equal(304, oNeko.X)
        Assert.Equal(224, oNeko.Y)
        Assert.Equal(32, oNeko.Width)
    End Sub

    <Fact>
    Public Sub PressMovesOneCellAsBoundAndHeldKeyOnce()
        StartStage()
        vMoveKey(KEY_UP) = KEY_LEFT
        vMoveKey(KEY_LEFT) = KEY_UP
        ' Left now moves up, and the piece is two cells above the start cell (6,7), so it is
        ' reached only if the held second frame does not move and the fresh press does.
        aMap(6, 5) = 2
        Frame(DX.PAD_INPUT_LEFT)
        Frame(DX.PAD_INPUT_LEFT)
        Assert.Equal(0, vGets)
        Frame(0)
        Frame(DX.PAD_INPUT_LEFT)
        Assert.Equal(1, vGets)
    End Sub

    <Fact>
    Public Sub BumpStaysAndReshufflesKeys()
        StartStage()
        aMap(7, 8) = 1
        aMap(6, 8) = 2
        aMap(7, 7) = 2
        AssertBumpsShuffle(KEY_DOWN, KEY_RIGHT)
        Assert.Equal(0, vGets)
        AssertBumpsShuffle(KEY_UP)
        AssertBumpsShuffle(KEY_LEFT)
    End Sub

    Private Sub AssertBumpsShuffle(ParamArray pDirs() As Integer)
        Dim changed As Boolean = False
        ' The bindings must stay a permutation of 0 to 3 after each bump, and at least one of the
        ' 20 bumps must change them.
        For i = 1 To 20
            Dim before = vMoveKey.ToArray()
            Press(pDirs)
            changed = changed Or Not before.SequenceEqual(vMoveKey)
            Assert.Equal({0, 1, 2, 3}, vMoveKey.OrderBy(Function(k) k))
        Next
        Assert.True(changed)
    End Sub

    <Fact>
    Public Sub PickUpScoresAndPutsNewPieceOnEmptyCell()
        StartStage()
        For y = 0 To 14
            For x = 0 To 12
                aMap(x, y) = 1
            Next
        Next
        aMap(0, 0) = 0
        aMap(6, 7) = 0
        aMap(6, 6) = 2
        vScore = 100
        vHisc = 120
        vTime = 150
        ' 159 is 150 plus 10 from the pickup, less the one PlayMain takes; the new piece can land
        ' only on (0,0), the last empty cell, so the walls stay at 192.
        Frame(vKey(KEY_UP))
        Assert.Equal(250, vScore)
        Assert.Equal(250, vHisc)
        Assert.Equal(159, vTime)
        Assert.Equal(1, vGets)
        Assert.Equal(192, Count(1))
        Assert.Equal(1, Count(2))
    End Sub

    <Fact>
    Public Sub TenthPieceClearsAndStartKeyBuildsNextStage()
        StartStage()
        aMap(6, 6) = 2
        vGets = 9
        Frame(vKey(KEY_UP))
        Assert.Equal(FUNC_CLEAR, Func)
        Frame(DX.PAD_INPUT_10)
        Frame(0)
        Assert.Equal(FUNC_MAIN, Func)
        Assert.Equal(2, vStage)
        Assert.Equal(0, vGets)
        Assert.Equal(12, Count(1))
        ' The map is random, so the check repeats; ClearMain adds one to the 5 set here, so each
        ' pass builds stage 6.
        For i = 1 To 100
            vStage = 5
            Func = FUNC_CLEAR
            Frame(0)
            Frame(DX.PAD_INPUT_10)
            Frame(0)
            Assert.Equal(18, Count(1))
            Assert.NotEqual(1, aMap(6, 7))
        Next
    End Sub

    <Fact>
    Public Sub TimeOutEndsGameAndStartKeyGoesBackToTitle()
        StartStage()
        vScore = 500
        vHisc = 500
        vTime = 1
        Frame(0)
        Assert.Equal(FUNC_GAMEOVER, Func)
        Frame(DX.PAD_INPUT_10)
        ' The held start key leaves GameOverMain but counts as no new press on the title, so Func
        ' stays FUNC_TITLE.
        Frame(DX.PAD_INPUT_10)
        Assert.Equal(FUNC_TITLE, Func)
        Frame(0)
        Frame(DX.PAD_INPUT_10)
        Frame(0)
        Assert.Equal(FUNC_STAGEINIT, Func)
        Assert.Equal(0, vScore)
        Assert.Equal(1, vStage)
        Assert.Equal(500, vHisc)
    End Sub

    <Fact>
    Public Sub EscQuits()
        StartStage()
        Frame(DX.PAD_INPUT_9)
        Assert.Equal(FUNC_QUIT, Func)
    End Sub

    <Fact>
    Public Sub SpriteMoveStopsAtEdgesOnlyWithRevise()
        GameInit()
        Dim s As New Sprite With {.Handle = hBlock, .X = 120, .Y = 10, .Revise = DTRUE}
        ' With Revise set, moves past the edges stop at the asserted limits and Out stays 0;
        ' without it, passing the left edge sets Out to 1.
        s.Move(-20, -20)
        Assert.Equal({112.0, 0.0}, {s.X, s.Y})
        s.Move(1000, 1000)
        Assert.Equal({496.0, 448.0}, {s.X, s.Y})
        Assert.Equal(0, s.Out)
        s = New Sprite With {.Handle = hBlock, .X = 120}
        s.Move(-20, 0)
        Assert.Equal(1, s.Out)
    End Sub

End Class
