Imports System.Reflection
Imports System.Threading

''' <summary>
''' Reaching the forms' private event handlers, pumping the message loop while an Async Sub
''' finishes, and answering the modal dialogs the handlers open.
''' </summary>
Public Module TestSupport
    Private Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, AnyMember).Invoke(target, args)
    End Function

    Public Function GetPrivate(target As Object, name As String) As Object
        Return target.GetType().GetField(name, AnyMember).GetValue(target)
    End Function

    Public Sub SetPrivate(target As Object, name As String, value As Object)
        target.GetType().GetField(name, AnyMember).SetValue(target, value)
    End Sub

    Public Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Double = 15) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Until disposed, every modal dialog opened on this thread is closed with the given result
    ''' (and counted), so a handler's MessageBox does not wait for a person.
    ''' </summary>
    Public Class DialogAnswerer
        Implements IDisposable
        Private WithEvents Ticker As New Windows.Forms.Timer With {.Interval = 50}
        Private ReadOnly answer As DialogResult
        Public Property Answered As Integer

        Public Sub New(result As DialogResult)
            answer = result
            Ticker.Start()
        End Sub

        Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                f.DialogResult = answer
                Answered += 1
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Ticker.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Presses a dialog's button and returns how many modal windows were answered OK while it
    ''' ran: none unless the press opened a message box.
    ''' </summary>
    Public Function MessagesOnPress(button As Control) As Integer
        Using answerer As New DialogAnswerer(DialogResult.OK)
            CallPrivate(button, "OnClick", EventArgs.Empty)
            Return answerer.Answered
        End Using
    End Function

    Public Function Click(x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>
    ''' A left click on a grid cell as the mouse sends it: button down and up at its centre.
    ''' </summary>
    Public Sub ClickCell(grid As DataGridView, column As String, row As Integer)
        Dim r = grid.GetCellDisplayRectangle(grid.Columns(column).Index, row, False)
        Dim at As New IntPtr(((r.Y + r.Height \ 2) << 16) Or (r.X + r.Width \ 2))
        CallPrivate(grid, "WndProc", Message.Create(grid.Handle, &H201, New IntPtr(1), at))
        CallPrivate(grid, "WndProc", Message.Create(grid.Handle, &H202, IntPtr.Zero, at))
    End Sub
End Module

''' <summary>
''' Until disposed, the first modal T opened on this thread gets the action, as a person would
''' fill it in and press its button; a T still open a moment later is cancelled.
''' </summary>
Public Class DialogDriver(Of T As Form)
    Implements IDisposable
    Private WithEvents Ticker As New Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly action As Action(Of T)
    Private handled As T
    Public Property StayedOpen As Boolean

    Public Sub New(fill As Action(Of T))
        action = fill
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Modal)
        If dlg Is Nothing Then Return
        If dlg Is handled Then
            StayedOpen = True
            dlg.DialogResult = DialogResult.Cancel
            Return
        End If
        handled = dlg
        action(dlg)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class
