''' <summary>
''' Shows a notification window that slides in from one edge of the screen's working area,
''' optionally waits, and slides back out, drawing a background picture that may be animated.
''' Show_NoActive picks either the per-call TempSetting_ fields or the global g_AppSettings values.
''' It then calls Init to load the picture and place a 1-pixel strip at the chosen edge, raises the
''' window to topmost without activating it, and starts Timer1. Each tick runs SlideStep, which
''' turns elapsed time into a visible thickness m_Index from 0 to m_Max and moves through the SHOW,
''' WAIT and HIDE phases held in m_Flag. A click on the picture sets g_MainForm.NotifyClicked and
''' hides the window at once.
''' </summary>
Public Class frmNotify
    Inherits System.Windows.Forms.Form


    Public Declare Unicode Function ShowWindow Lib "user32" (ByVal hwnd As Long, ByVal nCmdShow As Long) As Long
    Private Const SW_SHOWNOACTIVATE As Integer = 4
    Public Declare Unicode Function SetWindowPos Lib "user32" ( _
                ByVal hwnd As Integer, _
                ByVal hWndInsertAfter As Integer, _
                ByVal x As Integer, _
                ByVal y As Integer, _
                ByVal cx As Integer, _
                ByVal cy As Integer, _
                ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' Bit flags for the wFlags argument of SetWindowPos, combined with Or; SWP_DRAWFRAME and
    ''' SWP_NOREPOSITION are aliases of existing bits, not new ones.
    ''' </summary>
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOZORDER As Integer = &H4
    Private Const SWP_NOREDRAW As Integer = &H8
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_FRAMECHANGED As Integer = &H20
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const SWP_HIDEWINDOW As Integer = &H80
    Private Const SWP_NOCOPYBITS As Integer = &H100
    Private Const SWP_NOOWNERZORDER As Integer = &H200
    Private Const SWP_DRAWFRAME As Integer = SWP_FRAMECHANGED
    Private Const SWP_NOREPOSITION As Integer = SWP_NOOWNERZORDER
    ''' <summary>
    ''' Values for the hWndInsertAfter argument; HWND_TOPMOST (-1) puts the window above all
    ''' non-topmost windows, and Show_NoActive uses it.
    ''' </summary>
    Private Const HWND_TOP As Integer = 0
    Private Const HWND_BOTTOM As Integer = 1
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2


    ''' <summary>
    ''' Edge the window slides from; PropSnapScreen converts the stored setting into this enum, so
    ''' setting value 3 means BOTTOM.
    ''' </summary>
    Private Enum ENUM_SCREEN_SNAP
        LEFT = 0
        TOP = 1
        RIGHT = 2
        BOTTOM = 3
    End Enum

    ''' <summary>
    ''' Phase of the slide: SHOW grows the window, WAIT is set when full size is reached and is
    ''' handled in the same SlideStep call, HIDE shrinks it.
    ''' </summary>
    Private Enum ENUM_NOTIFY_FLAG
        SHOW = 0
        WAIT = 1
        HIDE = 2
    End Enum

#Region " Хранение данных "

    ''' <summary>
    ''' Fixed edge the strip grows from, captured at the end of Init: m_Left is the anchor for
    ''' RIGHT, and m_Top is the anchor for BOTTOM.
    ''' </summary>
    Private m_Left As Integer   'окончательная позиция
    Private m_Top As Integer    ' вторая позиция
    ''' <summary>
    ''' Visible thickness in pixels along the slide direction, kept between 0 and m_Max by
    ''' SlideStep.
    ''' </summary>
    Private m_Index As Integer  ' текущий индекс
    ''' <summary>
    ''' Full thickness: the picture height for TOP/BOTTOM or its width for LEFT/RIGHT, clipped to
    ''' the working area.
    ''' </summary>
    Private m_Max As Integer    ' общая длина
    Private m_Flag As ENUM_NOTIFY_FLAG


    ''' <summary>
    ''' Environment.TickCount at the start of the current phase; SlideStep measures one second of
    ''' sliding from it.
    ''' </summary>
    Private m_OldTick As Long   ' начальное время
    ''' <summary>
    ''' Makes sure m_OldTick is reset only on the first HIDE tick, so the hide second is counted
    ''' from that moment.
    ''' </summary>
    Private m_HideFlag As Boolean   ' переменная в hide


    Public TempSetting_BackgroundImage As String     ' Фоновый рисунок уведомлява
    Public TempSetting_SnapScreen As Integer            ' Где появляется уведомление
    Public TempSetting_UseAutoHideen As Boolean         ' автозакрытие
    Public TempSetting_WaitTime As Integer              ' Время ожидания
    Public TempSetting_Used As Boolean
    Public TempSetting_ShowEffect As CAppSettings.ENUM_NOTIFY_SHOW_EFFECT      ' Эщфект открытия попаап-окна
    Public TempSetting_UseTranspanrecyColor As Boolean  ' Использовать прозрачный цвет
    Public TempSetting_TranspanrecyColor As Integer     ' цвет
    Public TempSetting_BorderStyle As Integer   ' Стиль рамки
#End Region

    ''' <summary>
    ''' Bitmap registered with ImageAnimator and drawn by the Paint handler, kept apart from
    ''' PictureBox1.Image.
    ''' </summary>
    Dim m_AnimatedImage As Bitmap

    Private Sub frmNotify_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

#Region " Свойства "

    ''' <summary>
    ''' Each Prop property returns the TempSetting_ field when TempSetting_Used is True, and the
    ''' matching g_AppSettings value otherwise; Show_NoActive sets that switch before Init reads
    ''' them.
    ''' </summary>
    Private ReadOnly Property PropBackgroundImage() As String
        Get
            If TempSetting_Used = True Then
                Return TempSetting_BackgroundImage
            Else
                Return g_AppSettings.NotifyWindow_BackgroundImage
            End If
        End Get
    End Property

    Private ReadOnly Property PropSnapScreen() As ENUM_SCREEN_SNAP
        Get
            If TempSetting_Used = True Then
                Return TempSetting_SnapScreen
            Else
                Return g_AppSettings.NotifyWindow_SnapScreen
            End If
        End Get
    End Property

    Private ReadOnly Property PropUseAutoHideen() As Boolean
        Get
            If TempSetting_Used = True Then
                Return TempSetting_UseAutoHideen
            Else
                Return g_AppSettings.NotifyWindow_UseAutoHideen
            End If
        End Get
    End Property


    Private ReadOnly Property PropWaitTime() As Integer
        Get
            If TempSetting_Used = True Then
                Return TempSetting_WaitTime
            Else
                Return g_AppSettings.NotifyWindow_WaitTime
            End If
        End Get
    End Property

    Private ReadOnly Property PropShowEffect() As CAppSettings.ENUM_NOTIFY_SHOW_EFFECT
        Get
            If TempSetting_Used = True Then
                Return TempSetting_ShowEffect
            Else
                Return g_AppSettings.NotifyWindow_ShowEffect
            End If
        End Get
    End Property

    Private ReadOnly Property PropUseTransparencyColor() As Boolean
        Get
            If TempSetting_Used = True Then
                Return TempSetting_UseTranspanrecyColor
            Else
                Return g_AppSettings.NotifyWindow_UseTransparencyColor
            End If
        End Get
    End Property

    Private ReadOnly Property PropTransparencyColor() As Integer
        Get
            If TempSetting_Used = True Then
                Return TempSetting_TranspanrecyColor
            Else
                Return g_AppSettings.NotifyWindow_TransparencyColor
            End If
        End Get
    End Property

    Private ReadOnly Property PropBorderStyle() As Integer
        Get
            If TempSetting_Used = True Then
                Return TempSetting_BorderStyle
            Else
                Return g_AppSettings.NotifyWindow_BorderStyle
            End If
        End Get
    End Property

#End Region
    ''' <summary>
    ''' ImageAnimator calls this when the bitmap's frame changes; the invalidation makes
    ''' PictureBox1_Paint draw the new frame.
    ''' </summary>
    Private Sub OnAnimateFrame(ByVal sender As Object, ByVal e As EventArgs)
        Me.PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Prepares one showing and returns False if any step throws, for example when the picture file
    ''' cannot be read; Show_NoActive then closes the form.
    ''' </summary>
    Public Function Init() As Boolean
        Dim ThisImg As Image

        Try

            ' The colour is stored as an ARGB integer; pixels of that colour in the form become
            ' see-through.
            If Me.PropUseTransparencyColor = True Then
                Me.TransparencyKey = Color.FromArgb(Me.PropTransparencyColor)
            Else
                Me.TransparencyKey = Nothing
            End If

            ' Mono keeps a created window at its old small size after its border changes, so the
            ' window is made again with the new border.
            If Me.FormBorderStyle <> Me.PropBorderStyle Then
                Me.FormBorderStyle = Me.PropBorderStyle
                Me.RecreateHandle()
            End If

            Me.PictureBox1.Image = Nothing
            ' Run image
            ' определяем размер экрана
            ' Read through File so that Mono maps the backslash path (Image.FromFile does not).
            ThisImg = Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(Me.PropBackgroundImage)))
            ' The picture is loaded here only to read its size; the bytes are read in full first,
            ' so the file is not held open by the image.
            Me.PictureBox1.Size = ThisImg.Size
            ' The top and left edges shift the picture while sliding; each show starts from 0.
            Me.PictureBox1.Location = New Point(0, 0)

            ' Working area of the screen containing point (0,0); Right and Bottom are edge
            ' coordinates, and Left/Top may be nonzero when a taskbar sits on those sides.
            Dim iScreenWidth As Integer = System.Windows.Forms.Screen.GetWorkingArea(New System.Drawing.Point(0, 0)).Right ' ширина доступной части экрана
            Dim iScreenHeight As Integer = System.Windows.Forms.Screen.GetWorkingArea(New System.Drawing.Point(0, 0)).Bottom ' высота доступной части экрана
            Dim iScreenTop As Integer = System.Windows.Forms.Screen.GetWorkingArea(New System.Drawing.Point(0, 0)).Top ' верхняя теоретическая граница доступной части экрана
            Dim iScreenLeft As Integer = System.Windows.Forms.Screen.GetWorkingArea(New System.Drawing.Point(0, 0)).Left ' левая теоретическая граница доступной части экрана
            Dim iAreaWidth As Integer = ThisImg.Size.Width ' ширина части консоли
            Dim iAreaHeight As Integer = ThisImg.Size.Height     ' высота части консоли
            ThisImg.Dispose()

            ' Clips the picture to the working area; for example, a 300-pixel-high picture on a
            ' working area from 0 to 250 gives an area height of 250.
            If iScreenWidth - iScreenLeft < iAreaWidth Then iAreaWidth = iScreenWidth - iScreenLeft
            If iScreenHeight - iScreenTop < iAreaHeight Then iAreaHeight = iScreenHeight - iScreenTop

            Select Case Me.PropSnapScreen
                ' BOTTOM: right-aligned, with a 1-pixel-high strip lying on the bottom edge;
                ' SlideStep grows it upward from m_Top.
                Case ENUM_SCREEN_SNAP.BOTTOM
                    Me.Left = iScreenWidth - iAreaWidth
                    Me.Top = iScreenHeight
                    Me.Width = iAreaWidth
                    Me.Height = 1

                ' TOP: right-aligned, with a 1-pixel strip at the top edge that grows downward.
                Case ENUM_SCREEN_SNAP.TOP
                    Me.Left = iScreenWidth - iAreaWidth
                    Me.Top = iScreenTop
                    Me.Width = iAreaWidth
                    Me.Height = 1

                ' LEFT: bottom-aligned, with a 1-pixel-wide strip at the left edge that grows
                ' rightward.
                Case ENUM_SCREEN_SNAP.LEFT
                    Me.Left = iScreenLeft
                    Me.Top = iScreenHeight - iAreaHeight
                    Me.Height = iAreaHeight
                    Me.Width = 1

                ' RIGHT: bottom-aligned, starting just past the right edge; SlideStep moves Left
                ' back by m_Index as it widens.
                Case ENUM_SCREEN_SNAP.RIGHT
                    Me.Left = iScreenWidth
                    Me.Top = iScreenHeight - iAreaHeight
                    Me.Height = iAreaHeight
                    Me.Width = 1
            End Select


            '
            ' Тут вся "интересная" часть
            ' Нам нужно определить конечный размер окна:
            Select Case Me.PropSnapScreen
                ' The cross-slide size comes from the picture box while the slide length m_Max
                ' uses the clipped area; with a 300x150 picture on a 1920x1040 working area
                ' snapped to BOTTOM, the strip is 300 wide and m_Max is 150.
                Case ENUM_SCREEN_SNAP.TOP, ENUM_SCREEN_SNAP.BOTTOM
                    'Го верхнего и нижнего правого угла
                    Me.Size = New Size(PictureBox1.Size.Width, 1)
                    m_Max = iAreaHeight
                Case ENUM_SCREEN_SNAP.LEFT, ENUM_SCREEN_SNAP.RIGHT
                    'Го левого и правого нижнего угла: 
                    Me.Size = New Size(1, PictureBox1.Size.Height)
                    m_Max = iAreaWidth
            End Select

            ' Recorded after placement, so the anchors are the edge coordinates chosen above.
            m_Left = Me.Left
            m_Top = Me.Top
            m_Index = 1
            m_Flag = ENUM_NOTIFY_FLAG.SHOW  'Показываем окно

            ' Эфект фейда
            Select Case Me.PropShowEffect
                ' POPUP is fully opaque, FADE leaves the opacity as it is, and FADEPOPUP starts
                ' invisible; SlideStep then raises it as m_Index grows.
                Case CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.POPUP
                    Me.Opacity = 1 ' полностью непрозрачный

                Case CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADE

                Case CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
                    Me.Opacity = 0 ' полностью прозрачный
            End Select

            ' A separate Bitmap is kept for ImageAnimator. PictureBox1.Image is cleared above, so
            ' the Paint handler draws the only picture.
            ' The picture of the last show is taken off the animator and freed first.
            If Not m_AnimatedImage Is Nothing Then
                ' A new delegate to the same method on the same instance compares equal, so this
                ' removes the earlier registration before the old bitmap is disposed.
                ImageAnimator.StopAnimate(m_AnimatedImage, New EventHandler(AddressOf Me.OnAnimateFrame))
                m_AnimatedImage.Dispose()
            End If
            m_AnimatedImage = New Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(Me.PropBackgroundImage)))
            ImageAnimator.Animate(m_AnimatedImage, New EventHandler(AddressOf Me.OnAnimateFrame))

            ' Starts the one-second show clock; m_HideFlag is cleared so the coming hide phase
            ' records its own start time.
            Me.m_OldTick = Environment.TickCount
            Me.m_HideFlag = False

            Return True
        Catch
            Return False
        End Try

    End Function

#Region " Внутренние процедуры "


    ''' <summary>
    ''' Starts the slide-in at 5 ms ticks; it relies on m_OldTick set by Init, so it is meant to
    ''' follow Init at once.
    ''' </summary>
    Public Sub Start()
        Me.m_Flag = ENUM_NOTIFY_FLAG.SHOW
        Me.Timer1.Interval = 5
        Me.Timer1.Enabled = True
    End Sub


    ''' <summary>
    ''' Stops sliding and hides immediately, whatever phase is current.
    ''' </summary>
    Public Sub Clicked()
        Me.Timer1.Stop()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Makes Show and TopMost display the form without taking focus from the active window.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' bPropSetting True makes Init use the TempSetting_ fields set by the caller beforehand; False
    ''' uses the global settings.
    ''' </summary>
    Public Sub Show_NoActive(Optional ByVal bPropSetting As Boolean = False)
        Me.TempSetting_Used = bPropSetting

        If Me.Init() = False Then
            Me.Close()
            Return
        End If

        'Показываем форму:
        SetWindowPos(Me.Handle.ToInt32, HWND_TOPMOST, 0, 0, 0, 0, _
                            SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)
        'Mono の窓は SetWindowPos では出ないので、フォーム自身で最前面に出す（ShowWithoutActivation でアクティブにしない）
        If Not Type.GetType("Mono.Runtime") Is Nothing Then
            Me.TopMost = True
            Me.Show()
        End If

        ' Отображаем
        Me.Start()
    End Sub

    ' Если там собираться делать ещё таймер то его Интервал лучше не менять при его ПОЯВЛЕНИИ
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' All slide logic is in SlideStep, which also restarts the timer.
        Me.SlideStep()
    End Sub

    ''' <summary>
    ''' The timer is stopped at entry and restarted only at the end, so an Interval changed here
    ''' (the wait time or 5 ms) counts from the end of this step.
    ''' </summary>
    Public Sub SlideStep()
        Me.Timer1.Stop()

        ' Работа флагом
        If m_Flag = ENUM_NOTIFY_FLAG.HIDE AndAlso m_HideFlag = False Then
            Me.m_HideFlag = True    'Контролирует только возможный повтор вызова при хайдинге
            Me.m_OldTick = Environment.TickCount 'фиксируем время, запоминаем
        End If

        Dim bShowFinished As Boolean   'Окно дисплейно появилось или исчезло?
        Dim iTick As Integer = Environment.TickCount

        If Me.m_Flag = ENUM_NOTIFY_FLAG.SHOW Then
            ' Show grows linearly over one second; with m_Max 150 and 250 ms elapsed, m_Index is
            ' 37.5 rounded to 38.
            Me.m_Index = CInt((CSng((iTick - Me.m_OldTick)) / 1000) * Me.m_Max)
            If Me.m_Max < Me.m_Index Then
                Me.m_Index = Me.m_Max
            End If

        ElseIf Me.m_Flag = ENUM_NOTIFY_FLAG.HIDE Then
            ' Hide shrinks over one second from the first HIDE tick; with m_Max 150 and 500 ms
            ' elapsed, m_Index is 75.
            Me.m_Index = CInt((1 - (CSng((iTick - Me.m_OldTick)) / 1000)) * Me.m_Max)
            If Me.m_Index < 0 Then
                ' After a full second of hiding, the thickness is held at 0 and the step is marked
                ' finished, so the window is hidden and the timer stopped at the end.
                Me.m_Index = 0
                bShowFinished = True
            End If

        End If

        ' Фрейхо эффект
        Select Case Me.PropShowEffect
            Case CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADE

            Case CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
                Try
                    ' Opacity follows the visible fraction, for example 75/150 gives 0.5; any
                    ' exception from this assignment is swallowed so the slide continues.
                    Me.Opacity = CSng(Me.m_Index) / CSng(Me.m_Max)
                Catch
                End Try
        End Select

        ' В зависимости от позиции, отвечаем
        Select Case Me.PropSnapScreen
            Case ENUM_SCREEN_SNAP.BOTTOM
                If m_Flag = ENUM_NOTIFY_FLAG.SHOW Then
                    ' Цикл появления окна
                    If Me.m_Index < Me.m_Max Then           ' Показываем
                        ' The strip grows upward with its bottom fixed on m_Top; with m_Top 1040
                        ' and m_Index 75, the window spans 965 to 1040.
                        Me.SetBounds(Me.Left, Me.m_Top - Me.m_Index, Me.Width, Me.m_Index)
                    Else
                        'Загрузка окончательная 
                        Me.m_Flag = ENUM_NOTIFY_FLAG.WAIT
                        Me.SetBounds(Me.Left, Me.m_Top - Me.m_Max, Me.Width, Me.m_Max)
                    End If
                ElseIf m_Flag = ENUM_NOTIFY_FLAG.HIDE Then
                    ' Цикл ухода
                    If Me.Timer1.Interval <> 5 Then Me.Timer1.Interval = 5 'Не надо дёргать
                    If Me.m_Index >= 0 Then 'Ещё не всё скрылось
                        ' Top is moved only when the form accepted the requested height, so the
                        ' bottom edge stays on m_Top.
                        Me.Height = Me.m_Index
                        If Me.Height = Me.m_Index Then  'проверка контрольная
                            Me.Top = Me.m_Top - Me.m_Index      'высота чтоб исчезло
                        End If
                    Else    ' всё
                        bShowFinished = True
                        Me.Hide()
                    End If
                End If

            Case ENUM_SCREEN_SNAP.TOP
                If m_Flag = ENUM_NOTIFY_FLAG.SHOW Then
                    If Me.m_Index < Me.m_Max Then
                        Me.Height = Me.m_Index
                        ' A negative offset shows the lower part of the picture in the strip, so
                        ' it appears to slide down; at 75 of 150, the picture top is -75.
                        Me.PictureBox1.Top = Me.m_Index - Me.m_Max
                    Else
                        ' Загрузка окончательная
                        Me.m_Flag = ENUM_NOTIFY_FLAG.WAIT
                        Me.Height = Me.m_Max
                        Me.PictureBox1.Top = 0
                    End If
                ElseIf m_Flag = ENUM_NOTIFY_FLAG.HIDE Then
                    ' Цикл ухода
                    If Me.Timer1.Interval <> 5 Then Me.Timer1.Interval = 5
                    If Me.m_Index >= 0 Then
                        Me.Height = Me.m_Index
                        Me.PictureBox1.Top = Me.m_Index - Me.m_Max
                    Else
                        ' Всё
                        bShowFinished = True
                        Me.Hide()
                    End If
                End If

            Case ENUM_SCREEN_SNAP.LEFT
                If Me.m_Flag = ENUM_NOTIFY_FLAG.SHOW Then
                    ' Цикл появления
                    If Me.m_Index < m_Max Then
                        Me.Width = Me.m_Index
                        ' Same as TOP but horizontal: the right part of the picture shows first,
                        ' so it appears to slide in from the left.
                        Me.PictureBox1.Left = Me.m_Index - Me.m_Max
                    Else
                        'Загрузка окончательная
                        Me.m_Flag = ENUM_NOTIFY_FLAG.WAIT
                        Me.Width = Me.m_Max
                        Me.PictureBox1.Left = 0
                    End If
                ElseIf Me.m_Flag = ENUM_NOTIFY_FLAG.HIDE Then
                    'Цикл ухода
                    If Me.Timer1.Interval <> 5 Then Me.Timer1.Interval = 5
                    If Me.m_Index >= 0 Then
                        Me.Width = Me.m_Index
                        Me.PictureBox1.Left = Me.m_Index - Me.m_Max
                    Else
                        ' всё
                        bShowFinished = True
                        Me.Hide()
                    End If
                End If

            Case ENUM_SCREEN_SNAP.RIGHT
                If Me.m_Flag = ENUM_NOTIFY_FLAG.SHOW Then
                    ' Цикл появления
                    If Me.m_Index < Me.m_Max Then
                        ' The right edge stays at m_Left while the left edge moves out, so the
                        ' window widens leftward with the picture fixed at 0.
                        Me.Left = Me.m_Left - Me.m_Index              'смещение окна
                        Me.Width = Me.m_Index
                    Else
                        ' Загрузка окончательная
                        Me.m_Flag = ENUM_NOTIFY_FLAG.WAIT
                        Me.Left = (Me.m_Left - Me.m_Max)
                        Me.Width = Me.m_Max
                    End If
                ElseIf Me.m_Flag = ENUM_NOTIFY_FLAG.HIDE Then
                    ' Цикл ухода
                    If Me.Timer1.Interval <> 5 Then Me.Timer1.Interval = 5
                    If Me.m_Index >= 0 Then
                        Me.Left = Me.m_Left - Me.m_Index
                        Me.Width = Me.m_Index
                    Else    'всё
                        bShowFinished = True
                        Me.Hide()
                    End If
                End If
        End Select

        ' Если в ожидании, то попробуйте
        If m_Flag = ENUM_NOTIFY_FLAG.WAIT Then
            If Me.PropUseAutoHideen = True Then
                ' Прячем таймер
                Me.Timer1.Interval = Me.PropWaitTime
                Me.m_Flag = ENUM_NOTIFY_FLAG.HIDE
            Else
                'остановка обработки
                bShowFinished = True
                Me.m_Flag = ENUM_NOTIFY_FLAG.HIDE
                Return
            End If
        End If

        If bShowFinished = False Then   ' Если процесс появления/исчезновения не окончен 
            Me.Timer1.Start()           '  таймер продолжает тикать
        Else
            Me.Hide()
            Me.Timer1.Stop()
        End If

    End Sub

#End Region

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click
        g_MainForm.NotifyClicked = True
        ' И прекращаем дальнейшие действия
        Me.Clicked()
    End Sub


    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Moves the bitmap to its current frame before drawing it at natural size; the slide
        ' offsets come from PictureBox1's own position.
        ImageAnimator.UpdateFrames(m_AnimatedImage)
        e.Graphics.DrawImage(m_AnimatedImage, 0, 0, m_AnimatedImage.Width, m_AnimatedImage.Height)
    End Sub
End Class
