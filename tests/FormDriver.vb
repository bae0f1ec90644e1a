Imports System.Reflection
Imports System.Windows.Forms

' Answers the modal forms a job opens, as a user would: a WinForms timer looks at the form opened last and hands
' it to the step registered for its class name, with the number of times it was handed before (a form that stays
' open after an answer, e.g. a login form after a refused password, is handed again a second later); message
' boxes are recorded and closed (or, where Answer gives a button for the text, answered with it).
Public Class FormDriver
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As Func(Of String, DialogResult)
    Private ReadOnly m_Steps As New Dictionary(Of String, Action(Of Form, Integer))
    Private ReadOnly m_Tries As New Dictionary(Of Form, Integer)
    Private ReadOnly m_Last As New Dictionary(Of Form, Date)
    Private ReadOnly m_Timer As New Timer With {.Interval = 200}

    Public Sub New()
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    Public Sub [On](ByVal FormClassName As String, ByVal Stp As Action(Of Form, Integer))
        m_Steps(FormClassName) = Stp
    End Sub

    Public Shared Sub SetText(ByVal f As Form, ByVal ControlName As String, ByVal Text As String)
        f.Controls.Find(ControlName, True)(0).Text = Text
    End Sub

    Public Shared Sub Click(ByVal f As Form, ByVal ButtonName As String)
        Dim b = CType(f.Controls.Find(ButtonName, True)(0), Button)
        f.BeginInvoke(New MethodInvoker(Sub() b.PerformClick()))
    End Sub

    ' Hands a key message (WM_KEYDOWN &H100, WM_CHAR &H102) to the control that has the focus in c, as the message
    ' loop hands it: its preview and dialog-key processing first, then the control itself.
    Public Shared Sub Key(ByVal c As Control, ByVal Msg As Integer, ByVal Code As Integer)
        Dim f = FocusedIn(c), m = Message.Create(f.Handle, Msg, New IntPtr(Code), IntPtr.Zero)
        If f.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {m})
    End Sub

    Public Shared Function FocusedIn(ByVal c As Control) As Control
        If c.Focused Then Return c
        Return c.Controls.Cast(Of Control)().Select(Function(x) FocusedIn(x)).FirstOrDefault(Function(x) x IsNot Nothing)
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
        Dim box = open.FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
        If box IsNot Nothing Then
            Dim fi = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim text = If(fi IsNot Nothing, CStr(fi.GetValue(box)), box.Text)
            Messages.Add(text)
            Dim r = If(Answer IsNot Nothing, Answer(text), DialogResult.None)
            If r <> DialogResult.None Then box.DialogResult = r Else box.Close()
            Return
        End If
        Dim f = open.LastOrDefault()
        If f Is Nothing OrElse Not m_Steps.ContainsKey(f.GetType().Name) Then Return
        If m_Last.ContainsKey(f) AndAlso (Now - m_Last(f)).TotalSeconds < 1 Then Return
        Dim n As Integer = If(m_Tries.ContainsKey(f), m_Tries(f), 0)
        m_Tries(f) = n + 1
        m_Last(f) = Now
        m_Steps(f.GetType().Name)(f, n)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
    End Sub
End Class
