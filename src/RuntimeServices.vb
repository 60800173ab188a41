''' <summary>
''' Run-time helpers, e.g., navigation event bus.
''' </summary>
Public Module RuntimeServices

    ''' <summary>  
    ''' Raised whenever a script requests a screen switch.  
    ''' </summary>  
    Public Event NavigateRequested(screenName As String)
    Public Event PopupRequested(screenName As String)

    ''' <summary>  
    ''' Fire the event safely.  
    ''' </summary>  
    Public Sub RequestNavigation(screenName As String)
        If String.IsNullOrWhiteSpace(screenName) Then Return
        RaiseEvent NavigateRequested(screenName)
    End Sub
    Public Sub RequestPopup(screenName As String)
        If String.IsNullOrWhiteSpace(screenName) Then Return
        RaiseEvent PopupRequested(screenName)
    End Sub

End Module
