Imports System.Linq
Imports System.Reflection

''' <summary>
''' Test helper: plays the user at the modal windows a run opens. A WinForms timer on the test's thread
''' ticks inside every modal loop; it records each message box's text and answers it, and posts any
''' other new form to the action registered for its type name (or its title), on the form's own message
''' loop, so that the timer goes on answering the boxes the action opens. A failing action closes its form,
''' and Dispose then throws what failed.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As Func(Of String, DialogResult) = Function(text) DialogResult.OK
    Private ReadOnly actions As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly seen As New HashSet(Of Form)
    Private failure As Exception
    Private WithEvents timer As New Timer With {.Interval = 100}

    Public Sub New()
        timer.Start()
    End Sub

    ''' <summary>Runs action once on each form whose type name or title is name, when it shows.</summary>
    Public Sub OnForm(ByVal name As String, ByVal action As Action(Of Form))
        actions(name) = action
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Messages.Add(text)
                seen.Add(f)
                f.DialogResult = Answer(text)
            ElseIf actions.ContainsKey(f.GetType().Name) OrElse actions.ContainsKey(f.Text) Then
                seen.Add(f)
                Dim action As Action(Of Form) = If(actions.ContainsKey(f.GetType().Name), actions(f.GetType().Name), actions(f.Text))
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 action(f)
                                             Catch ex As Exception
                                                 failure = ex
                                                 If Not f.IsDisposed Then f.Close()
                                             End Try
                                         End Sub))
            End If
        Next
    End Sub

    ''' <summary>Keeps the message loop running until done is true or the time is up.</summary>
    Public Shared Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception("A step on a form failed", failure)
    End Sub
End Class

''' <summary>Test helper: the user's steps on a form's controls.</summary>
Public Module FormSteps
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Calls a control's protected On... method, as WinForms does when the user acts.</summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>The mouse over a cell of the view (row -1: the column's header); with click, pressed there with the button.</summary>
    Public Function MouseAt(ByVal view As DataGridView, ByVal row As Integer, ByVal col As Integer, ByVal click As Boolean, Optional ByVal button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Dim r = If(row < 0, view.GetCellDisplayRectangle(col, -1, False), view.GetCellDisplayRectangle(col, row, False))
        Dim e As New MouseEventArgs(button, 1, r.X + 4, r.Y + 4, 0)
        Cursor.Position = view.PointToScreen(e.Location)
        If click Then
            For Each method In {"OnMouseDown", "OnMouseClick", "OnMouseUp"}
                Raise(view, method, e)
                Application.DoEvents()
            Next
        End If
        Return e
    End Function
End Module
