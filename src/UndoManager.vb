Public Class UndoManager
    ' Define stacks to store states of the screen
    Private UndoStack As New Stack(Of String)
    Private RedoStack As New Stack(Of String)

    ' Method to push a new state onto the undo stack
    Public Sub Push(state As String)
        UndoStack.Push(state)
        ' Clear the redo stack whenever a new state is pushed
        RedoStack.Clear()
    End Sub

    ' Method to undo the last operation
    Public Function Undo() As String
        If UndoStack.Count > 1 Then
            ' Move the current state from the undo stack onto the redo stack
            RedoStack.Push(UndoStack.Pop())
            ' Return the previous state from the undo stack
            Return UndoStack.Peek()
        End If
        Return Nothing
    End Function

    ' Method to redo the last undone operation
    Public Function Redo() As String
        If RedoStack.Count > 0 Then
            ' Pop the state from the redo stack
            Dim redoState = RedoStack.Pop()
            ' Push the state onto the undo stack
            UndoStack.Push(redoState)
            ' Return the redone state
            Return redoState
        End If
        Return Nothing
    End Function
End Class
