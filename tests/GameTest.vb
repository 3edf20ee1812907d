Public Class GameTest

    '押しっぱなしのキーを設定して工程を1フレーム進める
    Private Sub Frame(pPad As Integer)
        DX.Pad = pPad
        GameMain()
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
        Assert.Equal(10, aMap.Cast(Of Integer).Count(Function(c) c = 1))
        Assert.Equal(1, aMap.Cast(Of Integer).Count(Function(c) c = 2))
        Assert.Equal(0, aMap(6, 7))
        Assert.Equal(304, oNeko.X)
        Assert.Equal(224, oNeko.Y)
        Assert.Equal(32, oNeko.Width)
    End Sub

End Class
