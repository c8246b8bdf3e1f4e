' A ProgressBar subclass that paints its own sliding block instead of a normal fill level. A
' Windows Forms timer ticks every MarqueeAnimationSpeed ms. Each tick moves marqueeLeft right by
' MarqueeAnimationStep pixels, wraps it back to minus the block width once it reaches the right
' edge, and invalidates the control so OnPaint redraws. OnPaint draws with ProgressBarRenderer
' when UseVisualStyle is on and visual styles are active. Otherwise it uses the cached brushes and
' pen, which the color setters rebuild and Dispose releases along with the timer.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' マーキー表示ができるプログレスバーコントロール
''' </summary>
Public Class Zenvavex_ProgressBarMarquee
    Inherits ProgressBar

    ''' <summary>マーキー部の幅の初期値</summary>
    Private Const defaultMarqueeWidth As Integer = 50

    ''' <summary>マーキー部の移動アニメーション速度の初期値</summary>
    Private Const defaultMarqueeAnimationSpeed As Integer = 100

    ''' <summary>マーキー部の移動アニメーションステップの初期値</summary>
    Private Const defaultMarqueeAnimationStep As Integer = 6

    ''' <summary>マーキー部の色の初期値</summary>
    Private Const defaultForeColorString As String = "Highlight"

    ''' <summary>マーキー部以外の部分の色の初期値</summary>
    Private Const defaultBackColorString As String = "ControlLight"

    ''' <summary>枠線の色の初期値</summary>
    Private Const defaultFrameColorString As String = "ActiveBorder"

    ''' <summary>VisualStyle を使用するか否か</summary>
    Private Const defaultUseVisualStyle As Boolean = True

    ''' <summary>マーキー表示をするためのタイマー</summary>
    Private marqueeTimer As Timer = Nothing

    ''' <summary>マーキー部左位置</summary>
    Private marqueeLeft As Integer = 0

    ''' <summary>マーキー部幅</summary>
    Private _marqueeWidth As Integer

    ''' <summary>マーキー移動速度(ms)</summary>
    Private _marqueeAnimationSpeed As Integer

    ''' <summary>マーキー移動ステップ(px)</summary>
    Private _marqueeAnimationStep As Integer

    ''' <summary>マーキーの色</summary>
    Private foreColorBrush As Brush = Nothing

    ''' <summary>マーキー以外の部分の色</summary>
    Private backColorBrush As Brush = Nothing

    ''' <summary>枠線色設定</summary>
    Private _frameColor As Color

    ''' <summary>枠線色描画用ペン</summary>
    Private frameColorPen As Pen = Nothing

    ''' <summary>VisualStyle を使用するか否か</summary>
    Private _useVisualStyle As Boolean

    ''' <summary>マーキー部幅</summary>
    <DefaultValue(defaultMarqueeWidth)>
    Public Property MarqueeWidth As Integer
        Get
            Return _marqueeWidth
        End Get
        Set(value As Integer)
            ' The new width shows on the next paint, and it also sets the hidden start position
            ' (minus the width) the next time the block wraps.
            _marqueeWidth = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>マーキー移動速度(ms)</summary>
    <DefaultValue(defaultMarqueeAnimationSpeed)>
    Public Property MarqueeAnimationSpeed As Integer
        Get
            Return _marqueeAnimationSpeed
        End Get
        Set
            ' The value becomes the timer interval, so it must be at least 1 ms.
            If (Value < 1) Then
                Throw New ArgumentOutOfRangeException("1以上の整数を指定してください")
            End If
            _marqueeAnimationSpeed = Value
            ' The timer is Nothing only while the constructor runs before StartMarquee. In that
            ' case the value is just stored, and StartMarquee applies it.
            If (marqueeTimer IsNot Nothing) Then
                marqueeTimer.Interval = _marqueeAnimationSpeed
            End If
        End Set
    End Property

    ''' <summary>マーキー移動ステップ(px)</summary>
    <DefaultValue(defaultMarqueeAnimationStep)>
    Public Property MarqueeAnimationStep As Integer
        Get
            Return _marqueeAnimationStep
        End Get
        Set
            ' A step of at least 1 pixel makes the block always reach the right edge and wrap
            ' instead of standing still.
            If (Value < 1) Then
                Throw New ArgumentOutOfRangeException("1以上の整数を指定してください")
            End If
            _marqueeAnimationStep = Value
        End Set
    End Property

    ''' <summary>マーキーの色</summary>
    <DefaultValue(GetType(Color), defaultForeColorString)>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set
            MyBase.ForeColor = Value
            ' The old brush is released before a new one replaces it. On the first call, from the
            ' constructor, there is none yet.
            If (foreColorBrush IsNot Nothing) Then
                foreColorBrush.Dispose()
            End If
            ' Only the fallback paint path, without visual styles, uses this brush.
            foreColorBrush = New SolidBrush(MyBase.ForeColor)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>マーキー以外の部分の色</summary>
    <DefaultValue(GetType(Color), defaultBackColorString)>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set
            MyBase.BackColor = Value
            If (backColorBrush IsNot Nothing) Then
                backColorBrush.Dispose()
            End If
            backColorBrush = New SolidBrush(MyBase.BackColor)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>枠線色</summary>
    <DefaultValue(GetType(Color), defaultFrameColorString)>
    Public Property FrameColor As Color
        Get
            Return _frameColor
        End Get
        Set(value As Color)
            ' Color.Empty is ignored, so the previous color and pen stay in place. The constructor
            ' passes a named system color first, so the pen exists before any paint.
            If (Not value.IsEmpty) Then
                _frameColor = value
                If (frameColorPen IsNot Nothing) Then
                    frameColorPen.Dispose()
                End If
                frameColorPen = New Pen(Me.FrameColor)
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>VisualStyle を使用するか否か</summary>
    <DefaultValue(defaultUseVisualStyle)>
    Public Property UseVisualStyle As Boolean
        Get
            Return _useVisualStyle
        End Get
        Set(value As Boolean)
            ' No Invalidate is needed while the marquee runs, because every tick repaints and
            ' picks up the new setting.
            _useVisualStyle = value
        End Set
    End Property

    ''' <summary>
    ''' 初期化
    ''' </summary>
    Public Sub New()
        ' コントロール内のスタイル設定
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)

        ' デフォルト値の設定
        Me.MarqueeAnimationSpeed = defaultMarqueeAnimationSpeed
        ' Defaults go through the properties, not the fields, so the setters create the brushes
        ' and pen that OnPaint depends on.
        Me.MarqueeAnimationStep = defaultMarqueeAnimationStep
        Me.MarqueeWidth = defaultMarqueeWidth
        Me.ForeColor = Color.FromName(defaultForeColorString)
        Me.BackColor = Color.FromName(defaultBackColorString)
        Me.FrameColor = Color.FromName(defaultFrameColorString)
        Me.UseVisualStyle = defaultUseVisualStyle

        ' The animation runs from construction onward without any call by the user.
        Me.StartMarquee()
    End Sub

    ''' <summary>
    ''' マーキー表示を開始する
    ''' </summary>
    Public Sub StartMarquee()
        ' Every start resets the block to its hidden left position, even after a stop partway
        ' through a sweep.
        Me.SetStartMarqueeLeft()
        ' One timer is created and reused across stops and starts, so the Tick handler is attached
        ' only once.
        If (Me.marqueeTimer Is Nothing) Then
            Me.marqueeTimer = New Timer()
            AddHandler Me.marqueeTimer.Tick, AddressOf Me.marqueeTimer_Tick
        End If
        Me.marqueeTimer.Interval = Me.MarqueeAnimationSpeed
        Me.marqueeTimer.Start()
    End Sub

    ''' <summary>
    ''' マーキー表示を停止する
    ''' </summary>
    Public Sub StopMarquee()
        If (Me.marqueeTimer IsNot Nothing) Then
            ' The position is left as it is here; StartMarquee resets it.
            Me.marqueeTimer.Stop()
        End If
    End Sub

    ''' <summary>
    ''' マーキー部左座標を初期化する
    ''' </summary>
    Private Sub SetStartMarqueeLeft()
        ' The left edge sits one full width to the left of the client area, so the block slides in
        ' from fully hidden.
        Me.marqueeLeft = -Me.MarqueeWidth
    End Sub

    ''' <summary>
    ''' マーキー部左座標を進める
    ''' </summary>
    Private Sub SetNextMarqueeLeft()
        ' Example with width 50, step 6 and client width 200: the left edge goes -50, -44, …, 196,
        ' 202. The 42nd tick reaches 202 and resets it to -50, so one sweep takes 4.2 s at 100 ms.
        Me.marqueeLeft += Me.MarqueeAnimationStep

        ' マーキー部分がコントロール右端を超えたら、開始位置に戻す
        If (Me.ClientRectangle.Width <= marqueeLeft) Then
            ' The current client width is read on each tick, so a resize during a sweep changes
            ' the wrap point at once.
            Me.SetStartMarqueeLeft()
        End If
    End Sub

    ''' <summary>
    ''' タイマーコントロールのイベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント引数</param>
    Private Sub marqueeTimer_Tick(sender As Object, e As EventArgs)
        Me.SetNextMarqueeLeft()
        ' Invalidate only queues a repaint; the drawing itself happens in OnPaint.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' 再描画処理
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' The system renderer is used only if the property allows it and the application is
        ' actually rendering with visual styles.
        If (Me.UseVisualStyle AndAlso Application.RenderWithVisualStyles) Then
            ' Visual Style が利用可能な場合
            ProgressBarRenderer.DrawHorizontalBar(e.Graphics, Me.ClientRectangle)

            ' 先にClipしないとプログレスチャンクが枠からはみ出る
            e.Graphics.SetClip(New Rectangle(1, 1, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2))
            ' The block may extend past either side; the clip set just above trims it to the
            ' inside of the frame.
            Dim marqueeRect As Rectangle = New Rectangle(Me.marqueeLeft, 0, Me.MarqueeWidth, Me.ClientSize.Height)
            ProgressBarRenderer.DrawHorizontalChunks(e.Graphics, marqueeRect)
        Else
            ' Visual Style が利用不可能な場合
            Dim marqueeRect As Rectangle

            ' マーキー以外の部分
            e.Graphics.FillRectangle(Me.backColorBrush, Me.ClientRectangle)

            ' マーキー部分
            marqueeRect = New Rectangle(Me.marqueeLeft, 0, Me.MarqueeWidth, Me.ClientSize.Height)
            ' Order matters: the background first, then the block over it, then the frame last so
            ' the block never covers it.
            e.Graphics.FillRectangle(Me.foreColorBrush, marqueeRect)

            ' 外枠
            Dim frameRect As Rectangle = New Rectangle(0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
            ' The size is reduced by 1 because DrawRectangle includes the right and bottom edge
            ' pixels, which would otherwise fall outside the client area.
            e.Graphics.DrawRectangle(Me.frameColorPen, frameRect)
        End If
    End Sub

    ''' <summary>
    ''' 解放処理
    ''' </summary>
    ''' <param name="disposing">Disposeリクエストの場合 True</param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If (Me.marqueeTimer IsNot Nothing) Then
                ' The handler is detached before disposing so a pending tick cannot reach this
                ' disposed control.
                RemoveHandler Me.marqueeTimer.Tick, AddressOf Me.marqueeTimer_Tick
                Me.marqueeTimer.Dispose()
                ' Fields are set to Nothing so a repeated Dispose skips them.
                Me.marqueeTimer = Nothing
            End If
            If (Me.foreColorBrush IsNot Nothing) Then
                Me.foreColorBrush.Dispose()
                Me.foreColorBrush = Nothing
            End If
            If (Me.backColorBrush IsNot Nothing) Then
                Me.backColorBrush.Dispose()
                Me.backColorBrush = Nothing
            End If
            If (Me.frameColorPen IsNot Nothing) Then
                Me.frameColorPen.Dispose()
                Me.frameColorPen = Nothing
            End If
        End If
        ' The base class is always disposed, whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub
End Class
