'モーダルのダイアログ（MsgBox を含む）に、順にテストの代わりに答える
Public Class Dialogs
    Implements IDisposable

    ''' <summary>
    ''' Polls every 100 ms; the timer still fires while ShowDialog or MsgBox blocks the calling
    ''' code, because their modal loop keeps dispatching messages.
    ''' </summary>
    Private WithEvents m_Timer As New Timer With {.Interval = 100, .Enabled = True}
    ''' <summary>
    ''' Steps run in order; each returns True when it handled the given form.
    ''' </summary>
    Private ReadOnly m_Steps As New Queue(Of Func(Of Form, Boolean))
    Public ReadOnly Messages As New List(Of String)    '答えたメッセージボックスの本文

    Public Sub New(ByVal ParamArray steps() As Func(Of Form, Boolean))
        For Each s As Func(Of Form, Boolean) In steps
            m_Steps.Enqueue(s)
        Next
    End Sub

    ''' <summary>
    ''' True once every step has been used.
    ''' </summary>
    Public ReadOnly Property Done As Boolean
        Get
            Return m_Steps.Count = 0
        End Get
    End Property

    'メッセージボックスを result で閉じる
    Public Shared Function Answer(ByVal result As DialogResult) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Message boxes are matched by type name; setting DialogResult closes the modal
                   ' form.
                   If f.GetType().Name <> "MessageBoxForm" Then Return False
                   f.DialogResult = result
                   Return True
               End Function
    End Function

    '型 T のダイアログで action を行う
    Public Shared Function OnForm(Of T As Form)(ByVal action As Action(Of T)) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not TypeOf f Is T Then Return False
                   action(CType(f, T))
                   Return True
               End Function
    End Function

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        If m_Steps.Count = 0 Then Return
        ' OpenForms is copied first because a step may close a form while the list is enumerated.
        Dim forms As New List(Of Form)
        For Each f As Form In Application.OpenForms
            forms.Add(f)
        Next
        For Each f As Form In forms
            If f.Visible AndAlso f.Modal Then
                ' The private msgbox_text field is read before the step runs, since the step may
                ' close the form; other forms give Nothing.
                Dim text As Object = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
                ' Only the head step is tried, and at most one step is used per tick; if no
                ' visible modal form accepts it, it waits for the next tick.
                If m_Steps.Peek()(f) Then
                    m_Steps.Dequeue()
                    If Not text Is Nothing Then Messages.Add(CStr(text))
                    Return
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub
End Class
