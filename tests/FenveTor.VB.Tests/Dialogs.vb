Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs and message boxes the code under test opens, as a user would: a timer on
''' the test's thread finds each open form and hands it to the answer registered for its type (message boxes
''' are answered with the button named, and their text is kept).
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer With {.Interval = 50}
    Private ReadOnly answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly seen As New HashSet(Of Form)

    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>The button message boxes are answered with (OK, Yes, No, ...).</summary>
    Public Property MessageAnswer As String = "OK"

    Public Sub New()
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    Public Sub Answer(Of T As Form)(ByVal action As Action(Of T))
        answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) action(CType(f, T))))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If seen.Contains(f) OrElse Not f.Visible Then Continue For
            seen.Add(f)
            Dim handler = answers.FirstOrDefault(Function(a) a.Key(f))
            If handler.Value IsNot Nothing Then
                handler.Value.Invoke(f)
            ElseIf f.GetType().Name.Contains("MessageBox") Then
                Messages.Add(String.Join(" ", All(f).OfType(Of Label)().Select(Function(l) l.Text).Concat({f.Text, MessageText(f)})))
                Dim button = All(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = MessageAnswer)
                If button IsNot Nothing Then button.PerformClick() Else f.Close()
            End If
        Next
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ''' <summary>The control and all controls inside it.</summary>
    Public Shared Iterator Function All(ByVal c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each inner In All(child)
                Yield inner
            Next
        Next
    End Function

    ''' <summary>The control of the form or page by its name.</summary>
    Public Shared Function Find(Of T As Control)(ByVal c As Control, ByVal name As String) As T
        Return CType(c.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Raises a control's protected On... event method, as the user's action does.</summary>
    Public Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub

End Class
