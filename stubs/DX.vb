'----------------------------------------------------------------------
'DxLib stand-in: DxLib is a Windows-only native game library that can't
'be had here. This class carries only the members hokori calls, drawn with
'Windows Forms and System.Drawing. No audio device is used.
'----------------------------------------------------------------------
Public Class DX

    Public Const DX_PLAYTYPE_BACK As Integer = 1
    Public Const DX_PLAYTYPE_LOOP As Integer = 3
    Public Const DX_SCREEN_BACK As Integer = -2
    Public Const DX_INPUT_KEY_PAD1 As Integer = 1
    Public Const PAD_INPUT_DOWN As Integer = 1
    Public Const PAD_INPUT_LEFT As Integer = 2
    Public Const PAD_INPUT_RIGHT As Integer = 4
    Public Const PAD_INPUT_UP As Integer = 8
    Public Const PAD_INPUT_9 As Integer = 256            'Esc
    Public Const PAD_INPUT_10 As Integer = 512           'Space

    'キー操作で書き換わるパッドの状態（テストからも設定できる）
    Public Shared Pad As Integer

    Private Shared fBack As New Bitmap(640, 480)
    Private Shared fGraph As New List(Of Bitmap)
    Private Shared fSounds As Integer
    Private Shared fTitle As String = ""
    Private Shared fForm As Form
    Private Shared fView As PictureBox
    Private Shared fClosed As Boolean
    Private Shared fLast As DateTime = DateTime.Now
    Private Shared fRand As New Random()
    Private Shared fFont As New Font(FontFamily.GenericSansSerif, 16, GraphicsUnit.Pixel)

    ''' <summary>
    ''' The flag is ignored here and nothing changes, whereas DxLib switches between windowed and
    ''' full-screen display with it.
    ''' </summary>
    Public Shared Function ChangeWindowMode(pFlag As Integer) As Integer
        Return 0
    End Function

    Public Shared Function SetMainWindowText(pText As String) As Integer
        fTitle = pText
        If fForm IsNot Nothing Then fForm.Text = pText
        Return 0
    End Function

    Public Shared Function DxLib_Init() As Integer
        fForm = New Form With {.Text = fTitle, .ClientSize = New Size(640, 480),
            .FormBorderStyle = FormBorderStyle.FixedSingle, .MaximizeBox = False, .KeyPreview = True}
        fView = New PictureBox With {.Dock = DockStyle.Fill, .Image = New Bitmap(640, 480)}
        fForm.Controls.Add(fView)
        AddHandler fForm.KeyDown, Sub(s, e) Pad = Pad Or PadBit(e.KeyCode)
        AddHandler fForm.KeyUp, Sub(s, e) Pad = Pad And Not PadBit(e.KeyCode)
        AddHandler fForm.FormClosed, Sub(s, e) fClosed = True
        fForm.Show()
        Return 0
    End Function

    Public Shared Function DxLib_End() As Integer
        If fForm IsNot Nothing AndAlso Not fClosed Then fForm.Close()
        Return 0
    End Function

    Private Shared Function PadBit(pKey As Keys) As Integer
        Select Case pKey
            Case Keys.Down : Return PAD_INPUT_DOWN
            Case Keys.Left : Return PAD_INPUT_LEFT
            Case Keys.Right : Return PAD_INPUT_RIGHT
            Case Keys.Up : Return PAD_INPUT_UP
            Case Keys.Escape : Return PAD_INPUT_9
            Case Keys.Space : Return PAD_INPUT_10
        End Select
        Return 0
    End Function

    Public Shared Function ProcessMessage() As Integer
        Application.DoEvents()
        Return If(fClosed, -1, 0)
    End Function

    ''' <summary>
    ''' The target is ignored and every draw goes to the back bitmap, whereas DxLib changes the
    ''' drawing target.
    ''' </summary>
    Public Shared Function SetDrawScreen(pScreen As Integer) As Integer
        Return 0
    End Function

    Public Shared Function ClearDrawScreen() As Integer
        Using g = Graphics.FromImage(fBack)
            g.Clear(Color.Black)
        End Using
        Return 0
    End Function

    '裏画面を表に写し、約60フレーム毎秒に合わせる
    Public Shared Function ScreenFlip() As Integer
        If fView IsNot Nothing AndAlso Not fClosed Then
            Using g = Graphics.FromImage(fView.Image)
                g.DrawImageUnscaled(fBack, 0, 0)
            End Using
            fView.Invalidate()
        End If
        Dim wait = 1000 \ 60 - CInt((DateTime.Now - fLast).TotalMilliseconds)
        If wait > 0 Then Threading.Thread.Sleep(wait)
        fLast = DateTime.Now
        Return 0
    End Function

    Public Shared Function LoadGraph(pFile As String) As Integer
        If Not IO.File.Exists(pFile) Then Return -1
        fGraph.Add(New Bitmap(pFile))
        Return fGraph.Count - 1
    End Function

    Public Shared Function GetGraphSize(pHandle As Integer, ByRef pW As Integer, ByRef pH As Integer) As Integer
        If pHandle < 0 OrElse pHandle >= fGraph.Count Then Return -1
        pW = fGraph(pHandle).Width
        pH = fGraph(pHandle).Height
        Return 0
    End Function

    Public Shared Function DrawGraph(pX As Integer, pY As Integer, pHandle As Integer, pTrans As Integer) As Integer
        If pHandle < 0 OrElse pHandle >= fGraph.Count Then Return -1
        Using g = Graphics.FromImage(fBack)
            '透過しないときはアルファを無視して上書きする
            g.CompositingMode = If(pTrans <> 0, Drawing2D.CompositingMode.SourceOver, Drawing2D.CompositingMode.SourceCopy)
            g.DrawImage(fGraph(pHandle), pX, pY, fGraph(pHandle).Width, fGraph(pHandle).Height)
        End Using
        Return 0
    End Function

    Public Shared Function GetColor(pR As Integer, pG As Integer, pB As Integer) As Integer
        Return Color.FromArgb(pR, pG, pB).ToArgb()
    End Function

    Public Shared Function DrawBox(pX1 As Integer, pY1 As Integer, pX2 As Integer, pY2 As Integer, pColor As Integer, pFill As Integer) As Integer
        Using g = Graphics.FromImage(fBack)
            If pFill <> 0 Then
                g.FillRectangle(New SolidBrush(Color.FromArgb(pColor)), pX1, pY1, pX2 - pX1, pY2 - pY1)
            Else
                g.DrawRectangle(New Pen(Color.FromArgb(pColor)), pX1, pY1, pX2 - pX1 - 1, pY2 - pY1 - 1)
            End If
        End Using
        Return 0
    End Function

    Public Shared Function DrawString(pX As Integer, pY As Integer, pText As String, pColor As Integer) As Integer
        Using g = Graphics.FromImage(fBack)
            g.DrawString(pText, fFont, New SolidBrush(Color.FromArgb(pColor)), pX, pY)
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' The input type is ignored here and the key-driven Pad bits always come back, whereas DxLib
    ''' reads the chosen device.
    ''' </summary>
    Public Shared Function GetJoypadInputState(pInputType As Integer) As Integer
        Return Pad
    End Function

    Public Shared Function GetRand(pMax As Integer) As Integer
        Return fRand.Next(pMax + 1)
    End Function

    Public Shared Function LoadSoundMem(pFile As String) As Integer
        If Not IO.File.Exists(pFile) Then Return -1
        fSounds += 1
        Return fSounds
    End Function

    ''' <summary>
    ''' Nothing is played here, unlike DxLib, which plays the loaded sound; LoadSoundMem likewise
    ''' only counts files that exist and loads no audio.
    ''' </summary>
    Public Shared Function PlaySoundMem(pHandle As Integer, pPlayType As Integer) As Integer
        Return 0
    End Function

    Public Shared Function StopSoundMem(pHandle As Integer) As Integer
        Return 0
    End Function

End Class
